' Implements the script's bit operators on the shared g_Variables table, the numeric-text parser
' they use, and the form's Edit, File, stepping, connection and settings handlers. The bit
' operators read their arguments in turn through GetArgument and look names up with Op_VarExist.
' They write results back as decimal strings in row 1 of g_Variables, whose row 0 holds the
' upper-cased names. Each operator holds tmr_Run through StopTimer and StartTimer, which do
' nothing while Step has set g_Stepp. Edit commands act on the control that g_ActiveTextbox
' records from the last click, and file commands keep g_Filename and g_saved in step with the
' script box. Settings are a text file with one value per line, written on close and read again on
' load.
Option Strict Off
Option Explicit On
Imports System.IO


Partial Public Class Frm_ScripGPIB
    Inherits System.Windows.Forms.Form


#Region "Operators Bit"

    ''' <summary>
    ''' Sets one bit of an existing integer variable. The first argument names the variable and the
    ''' second gives the bit number, 0 to 15. The bit is ORed in, so a bit that is already set stays
    ''' set. Example: a variable holding 5 with bit 3 gives 5 Or 8 = 13. Unlike AndB, OrB and XorB,
    ''' an unknown variable is reported as an error rather than created.
    ''' </summary>
    Public Sub Op_Setb(ByVal argstr As String)
        ' The run timer is held while the operator works. StartTimer is reached only on the
        ' success path, so each early return leaves the timer stopped.
        StopTimer()
        Dim vReg As Integer
        Dim vNumb As Integer
        Dim vVariable As String
        Dim vVariableIndex As Integer
        Dim argString As String

        ' Successive GetArgument calls on argstr yield the variable name first and then the bit
        ' number.
        argString = Trim(GetArgument(argstr))
        If argString.Length = 0 Then
            ErrorDisplay("No variable for BIT?")
            Return
        End If

        vVariable = Trim(GetArgument(argstr))
        ' The second argument is only checked for presence here; its value is checked after the
        ' variable lookup.
        If vVariable.Length = 0 Then
            ErrorDisplay("No bit number for BIT?")
            Return
        End If

        Try

            If Op_VarExist(argString, vVariableIndex) Then
                ' The stored text goes through getNumber, so a value kept as &H or &B text is
                ' accepted. Convert.ToInt32 throws for values outside the Int32 range, which ends
                ' in the Catch below.
                vReg = Convert.ToInt32(getNumber(g_Variables(1, vVariableIndex)))
            Else
                ErrorDisplay("Unknown variable for BIT?")
                Return
            End If

        Catch Ex As Exception
            ErrorDisplay("No variable for BIT?")
            Return
        End Try


        Try
            ' Convert.ToInt16 accepts only a plain decimal integer here, so text such as "&H3" or
            ' "2.5" throws and is reported as an invalid bit number.
            vNumb = Convert.ToInt16(vVariable)
        Catch Ex As Exception
            ErrorDisplay("Invalid bit number for BIT?")
            Return
        End Try

        If (vNumb < 0) Or (vNumb > 15) Then
            ErrorDisplay("Invalid bit number for BIT?")
            Return
        End If

        ' 2 ^ vNumb is a Double. With Option Strict Off it is converted back to an integer for the
        ' Or, which is exact for 0 to 15. For example, bit 15 gives 32768.
        vReg = vReg Or (2 ^ vNumb)
        ' The result is stored back as a decimal string, so a value that was read from &H text is
        ' rewritten in decimal form.
        g_Variables(1, vVariableIndex) = vReg.ToString
        StartTimer()

    End Sub

    ''' <summary>
    ''' Inverts the low eight bits of an existing variable by XOR with 255 and leaves the higher
    ''' bits unchanged. Example: 15 (00001111) becomes 240 (11110000), and 271 (0x10F) becomes 496
    ''' (0x1F0).
    ''' </summary>
    Public Sub Op_NotB8(ByVal argstr As String)
        StopTimer()
        Dim vReg As Integer
        Dim vVariableIndex As Integer
        Dim argString As String

        argString = Trim(GetArgument(argstr))
        If argString.Length = 0 Then
            ErrorDisplay("No variable for NotB8")
            Return
        End If

        Try

            If Op_VarExist(argString, vVariableIndex) Then
                vReg = Convert.ToInt32(getNumber(g_Variables(1, vVariableIndex)))
            Else
                ErrorDisplay("Unknown variable for NotB8")
                Return
            End If

        Catch Ex As Exception
            ErrorDisplay("No variable for NotB8")
            Return
        End Try

        vReg = vReg Xor 255
        g_Variables(1, vVariableIndex) = vReg.ToString
        StartTimer()
    End Sub

    ''' <summary>
    ''' Works like Op_NotB8 but over 16 bits: XOR with 65535 flips bits 0 to 15. Example: 1 becomes
    ''' 65534. Higher bits stay as they are, so -1 becomes -65536.
    ''' </summary>
    Private Sub Op_Not16(ByVal argstr As String)
        StopTimer()
        Dim vReg As Integer
        Dim vVariableIndex As Integer
        Dim argString As String

        argString = Trim(GetArgument(argstr))
        If argString.Length = 0 Then
            ErrorDisplay("No variable for NotB16")
            Return
        End If

        Try
            If Op_VarExist(argString, vVariableIndex) Then
                vReg = Convert.ToInt32(getNumber(g_Variables(1, vVariableIndex)))
            Else
                ErrorDisplay("Unknown variable for NotB16")
                Return
            End If

        Catch Ex As Exception
            ErrorDisplay("No variable for NotB16")
            Return
        End Try

        vReg = vReg Xor 65535
        g_Variables(1, vVariableIndex) = vReg.ToString
        StartTimer()
    End Sub

    Public Sub Op_AndB(ByVal argstr As String)
        Dim vVariable As String
        Dim vValue As String
        Dim varValue As Decimal
        Dim varIndex As Integer
        Dim compIndex As Integer
        Dim varNoExist As Boolean = False

        StopTimer()

        vVariable = Trim(GetArgument(argstr))
        If vVariable.Length = 0 Then
            ErrorDisplay("No variable for AndB")
            Return
        End If

        vValue = Trim(GetArgument(argstr))
        If vValue.Length = 0 Then
            ErrorDisplay("No value for AndB")
            Return
        End If

        Try

            ' A new variable takes the next free slot, g_VariableIndex. Its name is written to row
            ' 0 only after the result is stored, so the name appears only when the whole operation
            ' succeeds.
            If Op_VarExist(vVariable, varIndex) Then
                varValue = getNumber(g_Variables(1, varIndex))
            Else
                varValue = 0.0
                varIndex = g_VariableIndex
                g_VariableIndex += 1
                varNoExist = True
            End If

            ' A leading @ followed by at least one character marks the second argument as a
            ' variable name. That variable's stored text replaces vValue and is then parsed like a
            ' literal. A lone "@" is parsed as a literal.
            If vValue(0) = "@" And vValue.Length > 1 Then
                If Op_VarExist(vValue.Substring(1), compIndex) Then
                    vValue = g_Variables(1, compIndex)
                Else
                    ErrorDisplay("Undefined variable")
                    Return
                End If
            End If

            ' Both operands pass through Convert.ToInt64, which rounds a fractional Decimal to the
            ' nearest integer, with halves going to the even neighbour. So 2.5 becomes 2 and 3.5
            ' becomes 4. The 64-bit result is then held in a Decimal.
            varValue = Convert.ToInt64(varValue) And Convert.ToInt64(getNumber(vValue))
            ' An integral Decimal prints without a fraction, so the table keeps text such as "8".
            g_Variables(1, varIndex) = varValue.ToString
            If (varNoExist) Then
                g_Variables(0, varIndex) = vVariable.ToUpper
            End If
        Catch Ex As Exception
            ' Any parse or conversion failure in the block ends here, including getNumber's
            ' FormatException and a missing @ variable's index.
            ErrorDisplay("Numric value required for AndB")
            Return
        End Try

        StartTimer()
    End Sub

    ''' <summary>
    ''' Works like Op_AndB but with a bitwise OR, so a new variable simply receives the value.
    ''' Example: 12 Or &amp;H3 = 15.
    ''' </summary>
    Public Sub Op_OrB(ByVal argstr As String)
        Dim vVariable As String
        Dim vValue As String
        Dim varValue As Decimal
        Dim varIndex As Integer
        Dim compIndex As Integer
        Dim varNoExist As Boolean = False

        StopTimer()

        vVariable = Trim(GetArgument(argstr))
        If vVariable.Length = 0 Then
            ErrorDisplay("No variable for OrB")
            Return
        End If

        vValue = Trim(GetArgument(argstr))
        If vValue.Length = 0 Then
            ErrorDisplay("No value for OrB")
            Return
        End If

        Try

            If Op_VarExist(vVariable, varIndex) Then
                varValue = getNumber(g_Variables(1, varIndex))
            Else
                varValue = 0.0
                varIndex = g_VariableIndex
                g_VariableIndex += 1
                varNoExist = True
            End If

            If vValue(0) = "@" And vValue.Length > 1 Then
                If Op_VarExist(vValue.Substring(1), compIndex) Then
                    vValue = g_Variables(1, compIndex)
                Else
                    ErrorDisplay("Undefined variable")
                    Return
                End If
            End If

            varValue = Convert.ToInt64(varValue) Or Convert.ToInt64(getNumber(vValue))
            g_Variables(1, varIndex) = varValue.ToString
            If (varNoExist) Then
                g_Variables(0, varIndex) = vVariable.ToUpper
            End If
        Catch Ex As Exception
            ErrorDisplay("Numric value required for OrB")
            Return
        End Try

        StartTimer()
    End Sub

    ''' <summary>
    ''' Works like Op_AndB but with an exclusive OR. Applying the same value twice restores the
    ''' original. Example: 12 Xor 10 = 6, and 6 Xor 10 = 12.
    ''' </summary>
    Public Sub Op_XorB(ByVal argstr As String)
        Dim vVariable As String
        Dim vValue As String
        Dim varValue As Decimal
        Dim varIndex As Integer
        Dim compIndex As Integer
        Dim varNoExist As Boolean = False

        StopTimer()

        vVariable = Trim(GetArgument(argstr))
        If vVariable.Length = 0 Then
            ErrorDisplay("No variable for OrB")
            Return
        End If

        vValue = Trim(GetArgument(argstr))
        If vValue.Length = 0 Then
            ErrorDisplay("No value for OrB")
            Return
        End If

        Try

            If Op_VarExist(vVariable, varIndex) Then
                varValue = getNumber(g_Variables(1, varIndex))
            Else
                varValue = 0.0
                varIndex = g_VariableIndex
                g_VariableIndex += 1
                varNoExist = True
            End If

            If vValue(0) = "@" And vValue.Length > 1 Then
                If Op_VarExist(vValue.Substring(1), compIndex) Then
                    vValue = g_Variables(1, compIndex)
                Else
                    ErrorDisplay("Undefined variable")
                    Return
                End If
            End If

            varValue = Convert.ToInt64(varValue) Xor Convert.ToInt64(getNumber(vValue))
            g_Variables(1, varIndex) = varValue.ToString
            If (varNoExist) Then
                g_Variables(0, varIndex) = vVariable.ToUpper
            End If
        Catch Ex As Exception
            ErrorDisplay("Numric value required for OrB")
            Return
        End Try

        StartTimer()
    End Sub

#End Region

#Region "Convert numeric string"
    ''' <summary>
    ''' Parses script numbers. A prefix of &amp;B or &amp;b means binary, &amp;H or &amp;h means
    ''' hexadecimal, and any other text goes to Convert.ToDecimal. Examples: "&amp;B101" gives 5,
    ''' "&amp;HFF" gives 255, and "12.5" gives 12.5 under a culture that uses a period. Binary and
    ''' hex are read as Int32, so "&amp;HFFFFFFFF" gives -1 and longer digit strings fail.
    ''' </summary>
    Function getNumber(ByVal stringToConvert As String) As Decimal
        Dim numType As String
        ' Text of two characters or fewer cannot hold both a prefix and a digit. So "&H" on its
        ' own goes to Convert.ToDecimal and fails there.
        If stringToConvert.Length > 2 Then
            Try
                numType = stringToConvert.Substring(0, 2)
                If ((numType = "&B") Or (numType = "&b")) Then
                    ' Substring(2) drops the prefix. Convert.ToInt32 with base 2 or 16 accepts
                    ' only digits of that base, so "&B102" fails.
                    Return Convert.ToInt32(stringToConvert.Substring(2), 2)
                ElseIf ((numType = "&H") Or (numType = "&h")) Then
                    Return Convert.ToInt32(stringToConvert.Substring(2), 16)
                Else
                    ' Convert.ToDecimal follows the current culture's separators, the same ones
                    ' My_CheckCulturalDec inspects.
                    Return Convert.ToDecimal(stringToConvert)
                End If

            Catch ex As Exception
                ' Rethrows as a FormatException that carries only the message. Callers catch it
                ' and show their own error text.
                Throw New FormatException(ex.Message)
            End Try
        Else
            Try
                Return Convert.ToDecimal(stringToConvert)
            Catch ex As Exception
                Throw New FormatException(ex.Message)
            End Try
        End If
    End Function

    ''' <summary>
    ''' Parses through getNumber and then narrows to Int32. Convert.ToInt32 rounds a fraction to the
    ''' nearest integer, halves to even, so "2.5" gives 2 and "&amp;H10" gives 16. Any failure,
    ''' including overflow, comes out as a FormatException.
    ''' </summary>
    Function getNumberInt32(ByVal stringToConvert As String) As Integer
        Try
            Return Convert.ToInt32(getNumber(stringToConvert))
        Catch ex As Exception
            Throw New FormatException(ex.Message)
        End Try
    End Function

#End Region

#Region " Edit Menu "

    ''' <summary>
    ''' g_ActiveTextbox holds a code for the control last clicked: 1 script, 2 speed, 3 output, 4
    ''' VISA address combo, 5 timeout. Each Edit command dispatches on this code, and any other
    ''' value does nothing.
    ''' </summary>
    Private Sub SelectAllToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SelectAllToolStripMenuItem.Click
        If g_ActiveTextbox = 1 Then
            tb_Script.SelectAll()
        End If

        If g_ActiveTextbox = 2 Then
            tb_Speed.SelectAll()
        End If

        If g_ActiveTextbox = 3 Then
            tb_Output.SelectAll()
        End If

        If g_ActiveTextbox = 4 Then
            cb_VisaAdr.SelectAll()
        End If

        If g_ActiveTextbox = 5 Then
            tb_TimeOut.SelectAll()
        End If

    End Sub

    Private Sub RunToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RunToolStripMenuItem.Click
        Btn_Run_Click(sender, e)
    End Sub

    Private Sub StopToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles StopToolStripMenuItem.Click
        Btn_Stop_Click(sender, e)
    End Sub

    Private Sub PauseToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PauseToolStripMenuItem.Click
        Btn_Pause_Click(sender, e)
    End Sub

    Private Sub ContinueToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ContinueToolStripMenuItem.Click
        Btn_Cont_Click(sender, e)
    End Sub

    Private Sub StepToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles StepToolStripMenuItem.Click
        Btn_Step_Click(sender, e)
    End Sub

    Private Sub Tb_Script_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tb_Script.Click
        ' Clicking the script box marks the script unsaved even when nothing is typed. So the save
        ' prompts in New, Open and closing appear after any click in the box.
        g_ActiveTextbox = 1
        g_saved = False
    End Sub

    Private Sub Tb_Speed_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tb_Speed.Click
        g_ActiveTextbox = 2
    End Sub

    Private Sub Tb_Output_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tb_Output.Click
        g_ActiveTextbox = 3
    End Sub

    Private Sub CbVisaAdr_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cb_VisaAdr.Click
        g_ActiveTextbox = 4
    End Sub

    Private Sub Tb_TimeOut_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tb_TimeOut.Click
        g_ActiveTextbox = 5
    End Sub

    Private Sub CopyToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CopyToolStripMenuItem.Click
        If g_ActiveTextbox = 1 Then
            tb_Script.Copy()
        End If

        If g_ActiveTextbox = 2 Then
            tb_Speed.Copy()
        End If

        If g_ActiveTextbox = 3 Then
            tb_Output.Copy()
        End If

        If g_ActiveTextbox = 4 Then
            ' ComboBox has no Copy method, so the selected text is put on the clipboard directly.
            ' An empty selection leaves the clipboard untouched.
            If cb_VisaAdr.SelectedText.Length > 0 Then
                Clipboard.SetText(cb_VisaAdr.SelectedText())
            End If
        End If

        If g_ActiveTextbox = 5 Then
            tb_TimeOut.Copy()
        End If
    End Sub

    Private Sub PasteToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PasteToolStripMenuItem.Click
        If g_ActiveTextbox = 1 Then
            tb_Script.Paste()
        End If

        If g_ActiveTextbox = 2 Then
            tb_Speed.Paste()
        End If

        If g_ActiveTextbox = 3 Then
            tb_Output.Paste()
        End If

        If g_ActiveTextbox = 4 Then
            ' Clearing SelectedText first removes the selection and leaves SelectionStart where
            ' the selection began. The clipboard text is then inserted there, replacing the
            ' selection as a normal paste would.
            cb_VisaAdr.SelectedText = ""
            cb_VisaAdr.Text = cb_VisaAdr.Text.Insert(cb_VisaAdr.SelectionStart, Clipboard.GetText)
        End If

        If g_ActiveTextbox = 5 Then
            tb_TimeOut.Paste()
        End If
    End Sub

    ''' <summary>
    ''' Reports whether the current culture writes decimals with a period. 0.2 formats as "0.2" or,
    ''' for example, "0,2", and the character at index 1 is the separator.
    ''' </summary>
    Function My_CheckCulturalDec() As Boolean
        Dim MyDec As Decimal = 0.2

        If (MyDec.ToString()(1) <> ".") Then
            My_CheckCulturalDec = False
        Else
            My_CheckCulturalDec = True
        End If

    End Function
#End Region

#Region " File Menu "
    ''' <summary>
    ''' Asks for a file name, then overwrites that file with the script text. WriteLine ends the
    ''' file with one line break after the text. On Cancel nothing changes: g_Filename and g_saved
    ''' keep their values.
    ''' </summary>
    Private Sub SaveAs()
        Dim sfd As New SaveFileDialog

        sfd.Filter = "txt files (*.txt)|*.txt|All files (*.*)|*.*"
        sfd.FilterIndex = 1
        sfd.RestoreDirectory = True

        If sfd.ShowDialog = Windows.Forms.DialogResult.OK Then
            g_Filename = sfd.FileName
            Dim writer As New StreamWriter(g_Filename, False)
            writer.WriteLine(tb_Script.Text)
            writer.Close()
            g_saved = True
            Label1.Text = "Script - " + IO.Path.GetFileName(g_Filename)
        End If
    End Sub

    Private Sub SaveAsToolStripMenuItem1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SaveAsToolStripMenuItem1.Click
        SaveAs()
    End Sub

    Private Sub SaveToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SaveToolStripMenuItem.Click
        ' An empty g_Filename means the script was never saved or opened, so Save falls back to
        ' the dialog.
        If g_Filename.Length > 0 Then
            ' savefile
            Dim writer As New StreamWriter(g_Filename, False)
            writer.WriteLine(tb_Script.Text)
            writer.Close()
            g_saved = True
        Else
            SaveAs()
        End If
    End Sub

    ''' <summary>
    ''' Offers to save unsaved work, then clears the script and the log. The default button is No,
    ''' and answering No or cancelling the save dialog still discards the script. g_saved is then
    ''' set True, so an empty new script raises no prompt.
    ''' </summary>
    Private Sub NewScriptToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles NewScriptToolStripMenuItem.Click
        Dim msg As String
        Dim title As String
        Dim style As MsgBoxStyle
        Dim response As MsgBoxResult
        If Not g_saved Then         'if file not saved 
            msg = "Script is not saved. Do you want to save?"   ' Define message.
            title = "Save script"    ' Define title.
            style = MsgBoxStyle.DefaultButton2 Or MsgBoxStyle.YesNo ' Define buttons.
            ' Display message.
            response = MsgBox(msg, style, title)
            If response = MsgBoxResult.Yes Then    ' save script 
                SaveAs()
            End If
        End If

        tb_Script.Text = ""
        tb_Output.Text = ""
        g_saved = True
        Label1.Text = "Script - *untitled*"
        g_Filename = ""
    End Sub

    ''' <summary>
    ''' Shows the same save prompt as New. The chosen file is read whole into the script box, and
    ''' g_saved is set True because the box now matches the file. AddLineNumbers runs only after the
    ''' text is loaded. If the reader cannot be opened, the failure is shown in a message box and
    ''' the script box keeps its old text.
    ''' </summary>
    Private Sub OpenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenToolStripMenuItem.Click
        Dim msg As String
        Dim title As String
        Dim style As MsgBoxStyle
        Dim response As MsgBoxResult
        If Not g_saved Then         'if file not saved 
            msg = "Script is not saved. Do you want to save?"   ' Define message.
            title = "Save script"    ' Define title.
            style = MsgBoxStyle.DefaultButton2 Or MsgBoxStyle.YesNo ' Define buttons.
            ' Display message.
            response = MsgBox(msg, style, title)
            If response = MsgBoxResult.Yes Then    ' save script 
                SaveAs()
            End If
        End If

        Dim dlg As New OpenFileDialog
        dlg.Filter = "txt files (*.txt)|*.txt|All files (*.*)|*.*"
        dlg.FilterIndex = 1
        dlg.RestoreDirectory = True

        If dlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Dim reader As StreamReader = Nothing
            Try
                g_Filename = dlg.FileName
                reader = New StreamReader(g_Filename)

                tb_Script.Text = reader.ReadToEnd
                g_saved = True
                reader.Close()
                Label1.Text = "Script - " + IO.Path.GetFileName(g_Filename)
                AddLineNumbers()
            Catch excp As Exception
                MessageBox.Show("Cannot read file from disk. Original error: " & excp.Message)
            Finally
                ' The Finally closes the reader also when reading throws. On the normal path it
                ' was already closed, and closing it again has no further effect.
                If (Not (reader Is Nothing)) Then
                    reader.Close()
                End If
            End Try
        End If


    End Sub

    Private Sub PageSetupToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PageSetupToolStripMenuItem.Click
        ' Fresh page and printer settings are created each time, so choices made in an earlier
        ' page setup are not carried over.
        PageSetupDialog1.PageSettings = New System.Drawing.Printing.PageSettings
        PageSetupDialog1.PrinterSettings = New System.Drawing.Printing.PrinterSettings
        PageSetupDialog1.ShowNetwork = True
        PageSetupDialog1.ShowDialog()
    End Sub

    ' Add a member to the form to save a reference to the PrintDocument object.

    Private Sub PrintToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrintToolStripMenuItem.Click
        PrintDialog1.AllowSomePages = True
        PrintDialog1.ShowHelp = True
        ' PrintDialog1 is shared with Print Log. Assigning Document selects which PrintDocument
        ' the dialog configures and prints.
        PrintDialog1.Document = DocToPrint
        Dim result As DialogResult = PrintDialog1.ShowDialog()

        If result = Windows.Forms.DialogResult.OK Then
            DocToPrint.Print()
        End If
    End Sub

    ''' <summary>
    ''' Draws the whole script as one string at (10, 10). HasMorePages is never set, so the printout
    ''' is a single page.
    ''' </summary>
    Private Sub Document_PrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles DocToPrint.PrintPage
        Dim font0 As Font = New Font("Lucida Console", 10, FontStyle.Regular)

        e.Graphics.DrawString(tb_Script.Text, font0, Brushes.Black, 10, 10)
        font0.Dispose()
    End Sub

    Private Sub PrintLoggToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrintLoggToolStripMenuItem.Click
        PrintDialog1.AllowSomePages = True
        PrintDialog1.ShowHelp = True
        PrintDialog1.Document = LoggToPrint
        Dim result As DialogResult = PrintDialog1.ShowDialog()

        If result = Windows.Forms.DialogResult.OK Then
            LoggToPrint.Print()
        End If
    End Sub

    ''' <summary>
    ''' Uses the same single-page drawing as the script, but for the output log.
    ''' </summary>
    Private Sub Loggdocument_PrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles LoggToPrint.PrintPage
        Dim font0 As Font = New Font("Lucida Console", 10, FontStyle.Regular)

        e.Graphics.DrawString(tb_Output.Text, font0, Brushes.Black, 10, 10)
        font0.Dispose()
    End Sub

    ''' <summary>
    ''' Writes the log to a chosen file. Unlike the script, the log has no tracked file name or
    ''' saved flag.
    ''' </summary>
    Private Sub SaveLoggAsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveLoggAsToolStripMenuItem.Click

        Dim sfd As New SaveFileDialog

        sfd.Filter = "txt files (*.txt)|*.txt|All files (*.*)|*.*"
        sfd.FilterIndex = 1
        sfd.RestoreDirectory = True
        sfd.Title = "Save Log..."

        If sfd.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim writer As New StreamWriter(sfd.FileName, False)
            writer.WriteLine(tb_Output.Text)
            writer.Close()

        End If
    End Sub


    Private Sub ClearLoggToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearLoggToolStripMenuItem.Click
        tb_Output.Text = ""
    End Sub

    Private Sub AboutScriptVisaToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AboutScriptVisaToolStripMenuItem.Click

        AboutBox1.ShowDialog()

    End Sub

    Private Sub ViewHelpToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ViewHelpToolStripMenuItem.Click
        Help.ShowDialog()
    End Sub

    Private Sub CutToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CutToolStripMenuItem.Click
        If g_ActiveTextbox = 1 Then
            tb_Script.Cut()
        End If

        If g_ActiveTextbox = 2 Then
            tb_Speed.Cut()
        End If

        If g_ActiveTextbox = 3 Then
            tb_Output.Cut()
        End If
    End Sub

    Private Sub UndoToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UndoToolStripMenuItem.Click
        If g_ActiveTextbox = 1 Then
            tb_Script.Undo()
        End If

        If g_ActiveTextbox = 2 Then
            tb_Speed.Undo()
        End If

        If g_ActiveTextbox = 3 Then
            tb_Output.Undo()
        End If

    End Sub


    ''' <summary>
    ''' Offers to save the script, then writes the current options to last.txt, which
    ''' Frm_ScripGPIB_Load reads on the next start. The prompt has only Yes and No, so the close
    ''' always goes ahead.
    ''' </summary>
    Private Sub Frm_ScripGPIB_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim msg As String
        Dim title As String
        Dim style As MsgBoxStyle
        Dim response As MsgBoxResult

        If Not g_saved Then         'if file not saved 
            msg = "Script is not saved. Do you want to save?"   ' Define message.
            title = "Save script"    ' Define title.
            style = MsgBoxStyle.DefaultButton2 Or MsgBoxStyle.YesNo ' Define buttons.
            ' Display message.
            response = MsgBox(msg, style, title)
            If response = MsgBoxResult.Yes Then    ' save script 
                SaveAs()
            End If
        End If
        SaveSetting("last.txt")
        Dispose()
    End Sub


#End Region

    ''' <summary>
    ''' Runs one script row per click and marks that row with "-&gt; " in the script box. After the
    ''' last row it restores the script text, resets the controls and ends the run.
    ''' </summary>
    Private Sub Btn_Step_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_Step.Click
        Dim lines() As String
        Dim vSlot As Integer
        Dim vSelect As Integer


        ' The first Step click prepares the run: it clears variables, splits the script and sets
        ' the timeout. Later clicks only execute the next row while g_ScriptRun is True.
        ' g_Stepp stays True until Continue or Run, so StopTimer and StartTimer leave tmr_Run
        ' alone, also when Step follows Pause or a breakpoint in a run started with Run.
        g_Stepp = True
        If (Not g_ScriptRun) Then
            ' First time init.

            If (tb_Script.Text.Length < 1) Then Exit Sub

            g_Stop = False
            g_Pause = False
            g_CurrentRow = 0
            g_LoopRow = -1

            If (cb_ClearLogg.Checked) Then
                tb_Output.Text = ""
            End If


            If (cb_Execution.Checked) Then
                AddTimeStamp()
                tb_Output.Text = tb_Output.Text + " *** EXECUTION START *** " + ControlChars.NewLine
                scrollLogEnd()
            End If

            ' Slett alle definerte variabler
            For vSlot = 0 To 99
                ' Both rows of the 100-slot table are emptied and g_VariableIndex is reset to 0.
                ' So each stepped run starts with no variables, and new ones fill from slot 0.
                g_Variables(0, vSlot) = ""
                g_Variables(1, vSlot) = ""
            Next vSlot
            g_VariableIndex = 0

            ' Buttons and menu items switch to the running state, and Speed and cb_NoScript stay
            ' locked until the run ends below.
            btn_Run.Enabled = False
            btn_Pause.Enabled = True
            btn_Step.Enabled = False
            btn_Stop.Enabled = True
            tb_Speed.Enabled = False
            cb_NoScript.Enabled = False
            RunToolStripMenuItem.Enabled = False
            PauseToolStripMenuItem.Enabled = True
            ContinueToolStripMenuItem.Enabled = False
            StepToolStripMenuItem.Enabled = False
            StopToolStripMenuItem.Enabled = True

            ConvertScript()   ' Spliter scriptet fra tb_Script til GP-IB-kommando , Sek til sekunder

            SetTimeOut()   ' Set timeOut to VISA
            g_ScriptRun = True

            ' Inkluder Break i g_ScriptArray
            Op_Break("", False)

        End If

        ' Mark current line
        lines = tb_Script.Lines      ' Duplicate
        ' The row in g_CurrentStepRow gets back its text from g_ScriptArray, which removes any
        ' earlier marker, before the current row receives the prefix.
        lines(g_CurrentStepRow) = g_ScriptArray(g_CurrentStepRow)
        lines(g_CurrentRow) = "-> " + lines(g_CurrentRow)
        tb_Script.Lines = lines
        ' The caret goes to the start of the following line so that ScrollToCaret brings the
        ' marked row into view. GetFirstCharIndexFromLine returns -1 past the last line, hence the
        ' fallback to the current row.
        vSelect = tb_Script.GetFirstCharIndexFromLine(g_CurrentRow + 1)

        If (vSelect < 0) Then ' Skjer dersom vi er på siste linje
            vSelect = tb_Script.GetFirstCharIndexFromLine(g_CurrentRow)
        End If

        tb_Script.SelectionStart = vSelect
        tb_Script.ScrollToCaret()

        ' Execute Row
        ExecuteRow(g_CurrentRow)

        ' Sjekk om ut av range
        If (g_CurrentRow = g_ScriptSize) Then
            ' When g_CurrentRow equals g_ScriptSize after ExecuteRow, no rows remain. The script
            ' box gets back its unmarked text, and the caret moves to its final line.
            g_Stop = True
            tb_Script.Lines = g_ScriptArray
            tb_Script.SelectionStart = tb_Script.GetFirstCharIndexFromLine(g_ScriptSize - 1)
            tb_Script.ScrollToCaret()

            If (cb_Execution.Checked) Then
                tb_Output.Text = tb_Output.Text + ControlChars.NewLine + ControlChars.NewLine
                AddTimeStamp()
                tb_Output.Text = tb_Output.Text + " *** EXECUTION END *** " + ControlChars.NewLine
                scrollLogEnd()
            End If
            btn_Run.Enabled = True
            btn_Pause.Enabled = False
            btn_Cont.Enabled = False
            btn_Step.Enabled = True
            btn_Stop.Enabled = False
            tb_Speed.Enabled = True
            cb_NoScript.Enabled = True
            RunToolStripMenuItem.Enabled = True
            PauseToolStripMenuItem.Enabled = False
            ContinueToolStripMenuItem.Enabled = False
            StepToolStripMenuItem.Enabled = True
            StopToolStripMenuItem.Enabled = False
            ' Both timers stop and g_ScriptRun is cleared, so the next Step or Run starts a fresh
            ' run through the first-time setup above.
            tmr_Run.Stop()
            tmr_Wait.Stop()
            g_ScriptRun = False

            ' Add close VISA session if open
            If (Not g_Connected) Then
                ' A session the script opened is closed here only when the Connect button holds no
                ' connection. A connection made with Connect stays open across runs.
                If (g_OpenedVisaSession > 0) Then
                    myvisa.Mv_CloseVisa(g_OpenedVisaSession)
                    g_OpenedVisaSession = 0
                End If
            End If


        End If

    End Sub

    ''' <summary>
    ''' Starts a new log line. When cb_TimeStamp is checked, the line begins with the time, such as
    ''' "14:03:07.125 : ". Callers append their own text after it.
    ''' </summary>
    Private Sub AddTimeStamp()
        If (cb_TimeStamp.Checked) Then
            tb_Output.Text += ControlChars.NewLine + Date.Now.ToString("HH:mm:ss.fff") + " : "
        Else
            tb_Output.Text += ControlChars.NewLine

        End If
    End Sub
    ''' <summary>
    ''' While stepping, tmr_Run is left alone, so the Stop and Start calls in the operators cannot
    ''' restart it during a stepped session.
    ''' </summary>
    Private Sub StopTimer()
        If (Not g_Stepp) Then
            tmr_Run.Stop()
        End If
    End Sub

    Private Sub StartTimer()
        If (Not g_Stepp) Then
            tmr_Run.Start()
        End If
    End Sub

    Private Sub Cb_NoScript_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cb_NoScript.CheckedChanged
        If (cb_NoScript.Checked = False) Then
            ' The checkbox is stored as 0 or -1, the integer values VB uses for False and True.
            g_NoScript = 0
        Else
            g_NoScript = -1
        End If
    End Sub

    Private Sub Cb_BlackGreen_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cb_BlackGreen.CheckedChanged
        If (cb_BlackGreen.Checked = True) Then
            tb_Output.ForeColor = Color.LimeGreen
            tb_Output.BackColor = Color.Black
        Else
            tb_Output.ForeColor = Color.Black
            tb_Output.BackColor = Color.White
        End If
    End Sub

    Private Sub Bt_ConnExp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bt_ConnExp.Click
        Try
            ' Launches an external tool from a fixed install path. A missing program or a failed
            ' start is ignored without a message.
            Process.Start("C:\Program Files\Keysight\IO Libraries Suite\ConnectionExpert", "")
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Btm_ComExp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btm_ComExp.Click
        Try
            ' Works like Bt_ConnExp_Click, but for a second tool's shortcut path.
            Process.Start("C:\ProgramData\Microsoft\Windows\Start Menu\Programs\Keysight Command Expert\Keysight Command Expert", "")
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Connects to the address in cb_VisaAdr, with the Exclusive Lock checkbox as the lock. While
    ''' connected the button reads Disconnect, and a click closes the session again.
    ''' </summary>
    Private Sub Btn_Connect_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_Connect.Click
        ' A non-empty g_ConnectedVisa means a connection exists, so this click disconnects. The
        ' session closes, both connection values reset and Device Clear is disabled.
        If g_ConnectedVisa <> "" Then
            Mv_CloseVisa(g_OpenedVisaSession)
            g_OpenedVisaSession = 0
            g_Connected = False
            g_ConnectedVisa = ""
            btn_Connect.Text = "Connect"
            btn_DeviceClear.Enabled = False
            Exit Sub
        End If
        ' A session that a script left open is closed first.
        Mv_CloseVisa(g_OpenedVisaSession)
        ' Mv_OpenVisa returns the session through g_OpenedVisaSession. On failure the message
        ' shows g_VisaErrorStr, and the connected state is not set.
        If Mv_OpenVisa(cb_VisaAdr.Text, g_OpenedVisaSession, cb_ExclusiveLock.Checked) = False Then
            ErrorDisplayNoRow("Couldn't connect to " + cb_VisaAdr.Text + vbCrLf + vbCrLf + "Error: " & g_VisaErrorStr)
            Exit Sub
        End If
        g_Connected = True
        g_ConnectedVisa = cb_VisaAdr.Text
        ' Each successfully connected address is added once to the combo's list, so it can be
        ' picked again during this session. SaveSetting keeps only the current text.
        If Not cb_VisaAdr.Items.Contains(g_ConnectedVisa) Then
            cb_VisaAdr.Items.Add(g_ConnectedVisa)
        End If
        btn_Connect.Text = "Disconnect"
        btn_DeviceClear.Enabled = True
        SetTimeOut()
        If cb_GPIBWite.Checked Then
            AddTimeStamp()
            tb_Output.Text += " ***> " & g_ConnectedVisa
            scrollLogEnd()
        End If
    End Sub

    Private Sub Btn_DeviceClear_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_DeviceClear.Click
        ' Device Clear goes through the same script operator a script uses, called with no
        ' arguments.
        Op_DevClr("")
    End Sub

    Private Sub Cmb_EOL_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmb_EOL.SelectedIndexChanged
        ' SelectedIndex is -1 when nothing is selected. Otherwise it indexes EolNames, so the
        ' combo entries must follow the array's order.
        If cmb_EOL.SelectedIndex >= 0 Then
            Op_Eol(EolNames(cmb_EOL.SelectedIndex))
        End If
    End Sub

#Region " Settings "
    ''' <summary>
    ''' The names Op_Eol takes and their sequences, in the order of the cmb_EOL entries.
    ''' </summary>
    ReadOnly EolNames() As String = {"LF", "CR", "CRLF", "LFCR"}
    ''' <summary>
    ''' EolSequences(i) is the sequence for EolNames(i). SaveSetting looks up the active sequence's
    ''' position here to write its name; for example, vbCrLf is at 2, which gives "CRLF". Both
    ''' arrays must keep the same order and length.
    ''' </summary>
    ReadOnly EolSequences() As String = {vbLf, vbCr, vbCrLf, vbLf & vbCr}

    Private Sub Frm_ScripGPIB_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The combo shows the sequence in effect, CRLF until a setting says otherwise.
        Op_Eol("CRLF")
        ' LoadSetting reads last.txt, which FormClosing writes. When that file exists, its options
        ' replace the CRLF default set just above.
        LoadSetting("last.txt")
        tmr_LineNumber.Start()
    End Sub

    Private Function SettingBoxes() As CheckBox()
        ' This order fixes which file line belongs to which checkbox in both SaveSetting and
        ' LoadSetting. Inserting or reordering a box shifts every later line, so files written
        ' before the change are read wrongly.
        Return {cb_Execution, cb_TraceRow, cb_GPIBWite, cb_GPIBRead, cb_TimeStamp, cb_ClearLogg, cb_BlackGreen, cb_NoScript, cb_LessCheck, cb_ExclusiveLock}
    End Function

    ''' <summary>
    ''' Writes the run options to a plain text file, one setting a line: the checkboxes of
    ''' SettingBoxes, then Speed, Timeout, the EOL sequence and the VISA address.
    ''' </summary>
    Private Sub SaveSetting(ByVal fileName As String)
        Dim lines As New List(Of String)
        For Each box As CheckBox In SettingBoxes()
            lines.Add(box.Checked.ToString)
        Next
        lines.AddRange({tb_Speed.Text, tb_TimeOut.Text, EolNames(Array.IndexOf(EolSequences, _eolSequence)), cb_VisaAdr.Text})
        File.WriteAllLines(fileName, lines)
    End Sub

    ''' <summary>
    ''' Applies the settings that SaveSetting wrote. A missing file leaves the settings as they are.
    ''' </summary>
    Private Sub LoadSetting(ByVal fileName As String)
        ' The file is expected to hold all 14 lines in SaveSetting's order, with each checkbox
        ' line reading True or False for CBool. Setting Checked fires the CheckedChanged handlers,
        ' so the log colours and g_NoScript follow the loaded values.
        If Not File.Exists(fileName) Then Exit Sub
        Dim lines() As String = File.ReadAllLines(fileName)
        Dim boxes() As CheckBox = SettingBoxes()
        For i As Integer = 0 To boxes.Length - 1
            boxes(i).Checked = CBool(lines(i))
        Next
        tb_Speed.Text = lines(boxes.Length)
        tb_TimeOut.Text = lines(boxes.Length + 1)
        ' The EOL line is passed back to Op_Eol by name, the same call the combo makes.
        Op_Eol(lines(boxes.Length + 2))
        cb_VisaAdr.Text = lines(boxes.Length + 3)
    End Sub

    Private Sub LoadSettingsToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LoadSettingsToolStripMenuItem.Click
        Dim dlg As New OpenFileDialog
        dlg.Filter = "txt files (*.txt)|*.txt|All files (*.*)|*.*"
        If dlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
            LoadSetting(dlg.FileName)
        End If
    End Sub

    Private Sub SaveSettingsToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SaveSettingsToolStripMenuItem.Click
        Dim dlg As New SaveFileDialog
        dlg.Filter = "txt files (*.txt)|*.txt|All files (*.*)|*.*"
        If dlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
            SaveSetting(dlg.FileName)
        End If
    End Sub

    Private Sub SaveDefaultsToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SaveDefaultsToolStripMenuItem.Click
        ' default.txt and last.txt share one format. Both are relative names, so they resolve
        ' against the current working directory.
        SaveSetting("default.txt")
    End Sub

    Private Sub DefaultSettingsToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DefaultSettingsToolStripMenuItem.Click
        LoadSetting("default.txt")
    End Sub
#End Region

End Class

' Runs the script commands for the form: splitting and joining arguments, a table of named
' variables, message and binary displays, the log, instrument connect, write and read through one
' VISA session, LOOP/NEXT, WAIT, and ADD/SUB arithmetic. GetArgument takes one token off the front
' of a string, and MakeArgument joins the tokens after putting a variable's value in place of each
' @name. Most commands call StopTimer on entry and StartTimer on a normal exit, so the script's
' step timer stays paused while a command runs. An error goes through ErrorDisplay, which halts
' the script and does not restart the timer. Shared state is the name/value table g_Variables with
' its next free slot g_VariableIndex, one open session in g_OpenedVisaSession, and one active loop
' in g_LoopRow, g_LoopVar and g_LoopLimit.
Partial Public Class Frm_ScripGPIB
    Inherits System.Windows.Forms.Form

    Private Function MakeArgument(ByRef argstr As String) As String
        'this function combines all varaible insertion into a complete argument
        'input = string!
        'return = combined string
        Dim argres As String = ""
        Try

            While argstr.Length > 0
                Dim argpart As String = GetArgument(argstr)
                argstr = Trim(argstr)
                ' An empty token such as "" has no first character, so indexing it throws; the
                ' Catch reports Invalid Argument and returns what was joined before that token.
                If argpart(0) = "@" Then
                    argpart = Op_Get(argpart.Substring(1))
                End If
                ' Tokens are joined with nothing between them, so spaces must be quoted. Example:
                ' "V=" @X " V" with X holding 5 gives V=5 V.
                argres += argpart
            End While
        Catch ex As Exception
            ' ErrorDisplay halts the script, and the partly built string is still returned to the
            ' calling command, which goes on with it.
            ErrorDisplay("Invalid Argument")
            Return argres
        End Try
        Return argres
    End Function

    ''' <summary>
    ''' Removes one token from the front of argstr (ByRef) and leaves the trimmed rest there, so
    ''' repeated calls walk through a command's arguments. Only the space character separates
    ''' tokens, and a quote inside an unquoted token is kept as text.
    ''' </summary>
    Private Function GetArgument(ByRef argstr As String) As String
        'this funtion reads from a string and will separate the next argument.
        'If the argument is in quotations it will be returned without the quotations.
        Dim i As Integer = 0
        Dim restr As String = ""
        Dim workstr As String

        argstr = Trim(argstr)
        'setup for quotations or no quotations
        If argstr.Length = 0 Then
            argstr = ""
            Return ""
        End If

        ' A closing quote is added to the copy so the scan always stops: an unclosed quoted token
        ' runs to the end of the string instead of indexing past it.
        If argstr(0) = """" Then
            'if arguments enclosed by quotations
            workstr = argstr & """"
            i = 1
            While i <= workstr.Length
                If workstr(i) <> """" Then
                    restr = restr & (workstr(i))
                    i = i + 1
                Else
                    Exit While
                End If
            End While
            ' The added quote is removed again. When the scan stopped at or past this length, the
            ' token used the whole string and nothing is left; otherwise the closing quote at i is
            ' skipped. Example: "V=" @X stops at i = 3 and leaves @X.
            workstr = workstr.Substring(0, workstr.Length - 1)
            If i >= workstr.Length Then
                argstr = ""
            Else
                argstr = Trim(workstr.Substring(i + 1))
            End If
        Else
            'if no qoutations
            workstr = argstr & " "
            i = 0
            ' The added trailing space ends the scan in the same way, so i never passes the last
            ' real character. Example: abc def stops at i = 3 and leaves def in argstr.
            While i <= workstr.Length
                If workstr(i) <> " " Then
                    restr = restr & workstr(i)
                    i = i + 1
                Else
                    Exit While
                End If
            End While
            argstr = Trim(workstr.Substring(i))
        End If
        Return restr
    End Function


    ''' <summary>
    ''' Stops both the step timer and the WAIT timer and clears g_ScriptRun, so no later row runs.
    ''' Then it shows the message with the 1-based script row, and RestoreRunControls puts the
    ''' buttons back in their idle state.
    ''' </summary>
    Private Sub ErrorDisplay(ByVal errorstr)
        'Display an error message and stops a script execution
        StopTimer()
        tmr_Wait.Stop()
        g_ScriptRun = False

        'show error
        MsgBox("Error on Row: " + (g_CurrentRow + 1).ToString + vbCrLf + vbCrLf + errorstr, MsgBoxStyle.Critical, "Script Error")
        'stop script
        If cb_Execution.Checked And g_CurrentRow <> (g_ScriptSize - 1) Then
            ' Op_Stop is called only when Execution logging is on and the failing row is not the
            ' last row. Otherwise only the controls are reset below.
            tb_Output.Text += vbCrLf
            AddTimeStamp()
            Op_Stop("")
        End If
        'restore debug features
        RestoreRunControls()
    End Sub



    ''' <summary>
    ''' Same halt sequence as ErrorDisplay, but the message box has no row number and uses a general
    ''' title, for errors not tied to a script row.
    ''' </summary>
    Private Sub ErrorDisplayNoRow(ByVal errorstr)
        'Display an error message and stops a script execution
        StopTimer()
        tmr_Wait.Stop()
        g_ScriptRun = False
        'show error
        MsgBox(errorstr, MsgBoxStyle.Critical, "Error")
        'stop script
        If cb_Execution.Checked And g_CurrentRow <> (g_ScriptSize - 1) Then
            tb_Output.Text += vbCrLf
            AddTimeStamp()
            Op_Stop("")
        End If
        'restore debug features
        RestoreRunControls()
    End Sub

    ''' <summary>
    ''' Puts the run controls back to their idle state after an error has halted the script, so a
    ''' new run can start also when Execution logging is off and Op_Stop was not called.
    ''' </summary>
    Private Sub RestoreRunControls()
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
    End Sub

    Private Sub Op_Nop(ByVal arg As String)
        'no operation
    End Sub

    ''' <summary>
    ''' Shows the joined argument in a message window and adds it to the log when row tracing is on.
    ''' A blank argument shows nothing, and the timer is still restarted.
    ''' </summary>
    Private Sub Op_Disp(ByVal arg As String)
        Dim dispstr As String
        StopTimer()
        If Trim(arg).Length > 0 Then
            dispstr = MakeArgument(arg)
            DispMessage.ShowMessage(dispstr)
            If cb_TraceRow.Checked Then
                AddTimeStamp()
                tb_Output.Text = tb_Output.Text + " -> " & dispstr
                scrollLogEnd()
            End If
        End If
        StartTimer()
    End Sub

    ''' <summary>
    ''' Shows a binary block reply as a header and one decimal value per byte. The block must start
    ''' with #, then one digit giving how many count digits follow, then the count, then the data
    ''' bytes.
    ''' </summary>
    Private Sub Op_DispBin8(ByVal arg As String)
        Dim dispstr As String
        Dim bytestr As String
        Dim Headstr As String = "Header: "

        StopTimer()
        ' An argument of two characters or fewer after trimming does nothing, and the script
        ' simply continues.
        If Trim(arg).Length > 2 Then
            'make the argument string
            dispstr = MakeArgument(arg)
            'reading binary
            If dispstr.Length > 2 And Microsoft.VisualBasic.Left(dispstr, 1) = "#" Then
                'read number of bytes from header.
                Dim headerl As Integer = Asc(Mid(dispstr, 2, 1)) - AscW("0")
                ' Example: #15ABCDE gives headerl = 1, so one count digit, 5, is read as numbytes.
                Dim numbytes As Integer = Convert.ToInt32(getNumber(Mid(dispstr, 3, headerl)))
                ' The header text is # plus the length digit plus the count digits, #15 in the
                ' example above.
                Headstr += Microsoft.VisualBasic.Left(dispstr, headerl + 2)
                Headstr += vbCrLf & vbCrLf & "Number of bytes: " + numbytes.ToString
                'header worst block byte by byte
                bytestr = BinaryToByte(dispstr, True)
                ' An empty result means the data ran out before numbytes bytes were read. A count
                ' of 0 also yields an empty string and is shown the same way.
                If bytestr.Length = 0 Then
                    Dispbinary.DispMessage("Read buffer to smal", False, "8", dispstr)
                    StartTimer()
                    Exit Sub
                End If
                'display the result
                Dispbinary.DispMessage(Headstr + vbCrLf & vbCrLf + "Bytes:" & vbCrLf & bytestr, True, "8", dispstr)
            Else
                Dispbinary.DispMessage("Not a binary block", False, "8", dispstr)
            End If
            If cb_TraceRow.Checked Then
                AddTimeStamp()
                tb_Output.Text = tb_Output.Text + " -> " & dispstr
                scrollLogEnd()
            End If
        End If    'if no length is supplied the last read input will be used.
        StartTimer()
    End Sub


    ''' <summary>
    ''' Reads the same #-header as the display commands and returns each of the numbytes characters
    ''' after it as its character code. With commaOrtab True the values are separated by " , ",
    ''' otherwise by tabs. Example: #15ABCDE gives 65 , 66 , 67 , 68 , 69.
    ''' </summary>
    Public Function BinaryToByte(bufferstr As String, ByRef commaOrtab As Boolean) As String
        Dim ihead As Integer
        Dim bytestr As String = ""
        Dim i As Integer

        ihead = Asc(Mid(bufferstr, 2, 1)) - AscW("0")
        ' The count here is read with Convert.ToInt32, while the display commands use getNumber
        ' for the same digits.
        Dim numbytes As Integer = Convert.ToInt32(Mid(bufferstr, 3, ihead))
        ' The data starts after the #, the length digit and the ihead count digits, hence position
        ' ihead + 3.
        bufferstr = Mid(bufferstr, ihead + 3)
        For i = 1 To numbytes
            Try
                If commaOrtab Then
                    ' When the buffer is shorter than the count, Left returns an empty string and
                    ' Asc of it throws; the Catch turns this into an empty result, which callers
                    ' read as a too-small buffer.
                    bytestr = bytestr + Asc(Microsoft.VisualBasic.Left(bufferstr, 1)).ToString + " , "
                    bufferstr = Mid(bufferstr, 2)
                Else
                    bytestr = bytestr + Asc(Microsoft.VisualBasic.Left(bufferstr, 1)).ToString + ControlChars.Tab
                    bufferstr = Mid(bufferstr, 2)
                End If
            Catch ex As Exception
                Return ""
            End Try
        Next i
        'clean up last comma
        If commaOrtab Then
            ' Removes the last separator, three characters for " , " or one for a tab. Math.Max
            ' keeps the length from going below zero when nothing was added.
            bytestr = Microsoft.VisualBasic.Left(bytestr, Math.Max(bytestr.Length - 3, 0))
        Else
            bytestr = Microsoft.VisualBasic.Left(bytestr, Math.Max(bytestr.Length - 1, 0))
        End If
        Return bytestr
    End Function

    ''' <summary>
    ''' Word version of Op_DispBin8: same header checks and messages, but the data is shown as
    ''' 16-bit values built by BinaryToWords.
    ''' </summary>
    Private Sub Op_DispBin16(ByVal arg As String)
        Dim dispstr As String
        Dim wordstr As String = "Words:"
        Dim Headstr = "Header: "
        Dim numbytes As Integer
        StopTimer()
        If Trim(arg).Length > 2 Then
            'make the argument string
            dispstr = MakeArgument(arg)
            'reading binary
            If dispstr.Length > 2 And Microsoft.VisualBasic.Left(dispstr, 1) = "#" Then
                Dim headerl As Integer = Asc(Mid(dispstr, 2, 1)) - AscW("0")
                numbytes = Convert.ToInt32(getNumber(Mid(dispstr, 3, headerl)))
                Headstr += Microsoft.VisualBasic.Left(dispstr, headerl + 2)
                ' The word count is the byte count divided with integer division, so a block of 7
                ' bytes shows 3 words.
                Headstr += vbCrLf & vbCrLf + "Number of words: " + (numbytes \ 2).ToString
                wordstr = BinaryToWords(dispstr, True)
                If wordstr.Length = 0 Then
                    Dispbinary.DispMessage("Read buffer to smal", False, "16", dispstr)
                    StartTimer()
                    Exit Sub
                End If
                'display the result
                Dispbinary.DispMessage(Headstr + vbCrLf & vbCrLf & wordstr, True, "16", dispstr)
            Else
                Dispbinary.DispMessage("Not a binary block", False, "16", dispstr)
            End If
            If cb_TraceRow.Checked Then
                AddTimeStamp()
                tb_Output.Text = tb_Output.Text + " -> " & dispstr
                scrollLogEnd()
            End If
        End If    'if no length is supplied the last read input will be used.
        StartTimer()
    End Sub

    ''' <summary>
    ''' Reads pairs of characters with the low byte first. Example: 0x34 followed by 0x12 gives 4660
    ''' (0x1234). The word count is half the byte count given in the header, without an odd last byte.
    ''' </summary>
    Public Function BinaryToWords(bufferstr As String, ByRef commaOrtab As Boolean) As String
        Dim ihead As Integer
        Dim bytestr As String = ""
        Dim i As Integer
        Dim numbytes As Integer

        ihead = Asc(Mid(bufferstr, 2, 1)) - AscW("0")
        numbytes = Convert.ToInt32(Mid(bufferstr, 3, ihead))
        bufferstr = Mid(bufferstr, ihead + 3)
        For i = 1 To numbytes \ 2
            Try
                If commaOrtab Then
                    ' If only one byte is left for a word, Mid returns an empty string and Asc
                    ' throws, so the whole result becomes empty as with the byte version.
                    bytestr = bytestr + (Asc(Microsoft.VisualBasic.Left(bufferstr, 1)) + Asc(Mid(bufferstr, 2, 1)) * 256).ToString + " , "
                    bufferstr = Mid(bufferstr, 3)
                Else
                    bytestr = bytestr + (Asc(Microsoft.VisualBasic.Left(bufferstr, 1)) + Asc(Mid(bufferstr, 2, 1)) * 256).ToString + ControlChars.Tab
                    bufferstr = Mid(bufferstr, 3)
                End If
            Catch ex As Exception
                Return ""
            End Try
        Next i
        'clean up last comma
        If commaOrtab Then
            bytestr = Microsoft.VisualBasic.Left(bytestr, Math.Max(bytestr.Length - 3, 0))
        Else
            bytestr = Microsoft.VisualBasic.Left(bytestr, Math.Max(bytestr.Length - 1, 0))
        End If
        Return bytestr
    End Function


    ''' <summary>
    ''' Writes the joined argument to the log with a time stamp whatever the trace settings are, and
    ''' ends the line with a line break.
    ''' </summary>
    Private Sub Op_Logg(ByVal arg As String)
        Dim dispstr As String
        StopTimer()
        If Trim(arg).Length > 0 Then
            dispstr = MakeArgument(arg)
            AddTimeStamp()
            tb_Output.Text = tb_Output.Text + " -> " & dispstr + vbCrLf
            scrollLogEnd()
        End If
        StartTimer()
    End Sub

    ''' <summary>
    ''' Moves the caret to the end of the text and scrolls to it, so the newest log line is visible.
    ''' </summary>
    Sub scrollLogEnd()
        tb_Output.Select(tb_Output.TextLength, 0)
        tb_Output.ScrollToCaret()
    End Sub

    Public Sub Op_Set(ByVal arg As String)
        StopTimer()
        Dim varname As String
        Dim value As String
        Dim index As Integer

        varname = Trim(GetArgument(arg)).ToUpper
        value = MakeArgument(arg)
        If Op_VarExist(varname, index) Then
            g_Variables(1, index) = value
        Else
            g_Variables(0, g_VariableIndex) = varname
            g_Variables(1, g_VariableIndex) = value
            g_VariableIndex = g_VariableIndex + 1
        End If
        StartTimer()
    End Sub

    ''' <summary>
    ''' Searches the 100 name slots, 0 to 99, for the upper-cased name and returns the first match's
    ''' slot through index. The parameters have no declared type, so varname is late bound.
    ''' </summary>
    Public Function Op_VarExist(ByVal varname, ByRef index) As Boolean
        Dim i As Integer = 0
        Do
            If g_Variables(0, i) = varname.ToUpper Then
                index = i
                Return True
            End If
            i = i + 1
        Loop While i <= 99
        Return False
    End Function

    Public Function Op_Get(ByVal varname As String) As String
        Dim i As Integer = 0

        Do
            If g_Variables(0, i) = varname.ToUpper Then
                Return g_Variables(1, i)
            End If
            i = i + 1
        Loop While i <= 99
        Return ""
    End Function

    ''' <summary>
    ''' Asks the user the joined question and stores the answer in the named variable, with the same
    ''' overwrite-or-append rule as Op_Set.
    ''' </summary>
    Public Sub Op_Ask(ByVal arg As String)
        Dim varname As String
        Dim questionstr As String
        Dim answerstr As String
        Dim index As Integer
        StopTimer()
        varname = Trim(GetArgument(arg)).ToUpper
        ' A missing name or question ends the command without asking anything and without an
        ' error, and the script goes on.
        If varname.Length = 0 Or Trim(arg).Length = 0 Then
            StartTimer()
            Exit Sub
        End If
        questionstr = MakeArgument(arg)
        answerstr = AskInput.AskQuestion(questionstr)
        If Op_VarExist(varname, index) Then
            g_Variables(1, index) = answerstr
        Else
            g_Variables(0, g_VariableIndex) = varname
            g_Variables(1, g_VariableIndex) = answerstr
            g_VariableIndex = g_VariableIndex + 1
        End If
        If cb_TraceRow.Checked Then
            AddTimeStamp()
            tb_Output.Text += " -> " + questionstr + " <- " & answerstr
            scrollLogEnd()
        End If
        StartTimer()
    End Sub

    Public Sub Op_GPIB(ByVal arg As String)
        Dim visaSessionStr As String = "GPIB"
        Dim argstr As String
        StopTimer()
        argstr = GetArgument(arg)
        If argstr.Length = 0 Then
            ErrorDisplay("No GPIB Buss specified")
            Exit Sub
        End If
        If argstr(0) = "@" Then
            argstr = Trim(Op_Get(argstr.Substring(1)))
        End If
        visaSessionStr += argstr + "::"
        argstr = GetArgument(arg)
        If argstr.Length = 0 Then
            ErrorDisplay("No GPIB address specified")
            Exit Sub
        End If
        If argstr(0) = "@" Then
            argstr = Trim(Op_Get(argstr.Substring(1)))
        End If
        visaSessionStr += argstr + "::INSTR"

        'close visa session
        If g_OpenedVisaSession > 0 Then
            ' Only one session is kept, so any open session is closed before the new one is
            ' opened. A value above zero in g_OpenedVisaSession means a session is open.
            Mv_CloseVisa(g_OpenedVisaSession)
            g_OpenedVisaSession = 0
        End If

        ' On failure the error halts the script and g_Connected is left as it was; it is set True
        ' only after a successful open.
        If Mv_OpenVisa(visaSessionStr, g_OpenedVisaSession, g_Exclusive) = False Then
            ErrorDisplay("Couldn't connect to GPIB" + visaSessionStr + vbCrLf + vbCrLf + "Error: " & g_VisaErrorStr)
            Exit Sub
        End If
        If cb_GPIBWite.Checked Then
            AddTimeStamp()
            tb_Output.Text += vbCrLf + " ***> " & visaSessionStr
            scrollLogEnd()
        End If
        g_Connected = True
        StartTimer()
    End Sub

    Sub Op_TCPIP(argstr As String)
        Dim visaSessionStr As String = "TCPIP0::"
        Dim iostr As String = ""

        StopTimer()
        iostr = GetArgument(argstr)
        If iostr.Length = 0 Then
            ErrorDisplay("No IP-address specified")
            Exit Sub
        End If
        visaSessionStr += iostr + "::inst0::INSTR"

        'close visa session
        If g_OpenedVisaSession > 0 Then
            Mv_CloseVisa(g_OpenedVisaSession)
            g_OpenedVisaSession = 0
        End If

        If Mv_OpenVisa(visaSessionStr, g_OpenedVisaSession, g_Exclusive) = False Then
            ErrorDisplay("Couldn't connect to TCPIP" + visaSessionStr + vbCrLf + vbCrLf + "Error: " & g_VisaErrorStr)
            Exit Sub
        End If
        If cb_GPIBWite.Checked Then
            AddTimeStamp()
            tb_Output.Text += vbCrLf + " ***> " & visaSessionStr
            scrollLogEnd()
        End If
        g_Connected = True
        StartTimer()
    End Sub

    ''' <summary>
    ''' Opens USB0::&lt;id&gt;::0::INSTR, with the id token used as written and the same
    ''' close-then-open and error steps as the other connect commands.
    ''' </summary>
    Sub Op_USB(argstr As String)
        Dim visaSessionStr As String = "USB0::"
        Dim iostr As String = ""

        StopTimer()
        iostr = GetArgument(argstr)
        If iostr.Length = 0 Then
            ErrorDisplay("No USB-address specified")
            Exit Sub
        End If
        visaSessionStr += iostr + "::0::INSTR"

        'close visa session
        If g_OpenedVisaSession > 0 Then
            Mv_CloseVisa(g_OpenedVisaSession)
            g_OpenedVisaSession = 0
        End If

        If Mv_OpenVisa(visaSessionStr, g_OpenedVisaSession, g_Exclusive) = False Then
            ErrorDisplay("Couldn't connect to USB" + visaSessionStr + vbCrLf + vbCrLf + "Error: " & g_VisaErrorStr)
            Exit Sub
        End If
        If cb_GPIBWite.Checked Then
            AddTimeStamp()
            tb_Output.Text += vbCrLf + " ***> " & visaSessionStr
            scrollLogEnd()
        End If
        g_Connected = True
        StartTimer()
    End Sub

    ''' <summary>
    ''' Opens the token as a full VISA resource string, for resource forms that the GPIB, TCPIP and
    ''' USB commands do not build.
    ''' </summary>
    Sub Op_Visa(argstr As String)
        Dim iostr As String = ""

        StopTimer()
        iostr = GetArgument(argstr)
        If iostr.Length = 0 Then
            ErrorDisplay("No visa-address specified")
            Exit Sub
        End If
        'close visa session
        If g_OpenedVisaSession > 0 Then
            Mv_CloseVisa(g_OpenedVisaSession)
            g_OpenedVisaSession = 0
        End If
        If Mv_OpenVisa(iostr, g_OpenedVisaSession, g_Exclusive) = False Then
            ErrorDisplay("Couldn't connect to " + iostr + vbCrLf + vbCrLf + "Error: " & g_VisaErrorStr)
            Exit Sub
        End If
        If cb_GPIBWite.Checked Then
            AddTimeStamp()
            tb_Output.Text += vbCrLf + " ***> " & iostr
            scrollLogEnd()
        End If
        g_Connected = True
        StartTimer()
    End Sub

    ''' <summary>
    ''' Sets g_Exclusive to False only for the exact token 0; no token or any other token sets it
    ''' True. The connect commands pass it to Mv_OpenVisa, so it applies to sessions opened after
    ''' this command.
    ''' </summary>
    Sub Op_Exclusive(argstr As String)
        Dim arg As String
        arg = GetArgument(argstr)
        If arg.Length = 0 Then
            g_Exclusive = True
        ElseIf arg = "0" Then
            g_Exclusive = False
        Else
            g_Exclusive = True
        End If
    End Sub

    ''' <summary>
    ''' StopTimer is called here and again in StringToOpenVisa; the matching StartTimer is done
    ''' there.
    ''' </summary>
    Public Sub Op_Out(ByVal argstr As String)
        StopTimer()
        StringToOpenVisa(MakeArgument(argstr))
    End Sub

    ''' <summary>
    ''' Sends outstr as it stands to the open session. DoCommand sends a line that is no script
    ''' command this way, and OUT sends its joined argument.
    ''' </summary>
    Private Sub StringToOpenVisa(ByVal outstr As String)
        StopTimer()
        If g_OpenedVisaSession > 0 Then
            ' The end-of-line sequence in _eolSequence is added to every string sent, so script
            ' lines do not need to include it.
            Mv_SendVISA(outstr & _eolSequence, g_OpenedVisaSession)
            ' With the less-checking box ticked, a negative g_VisaError is ignored and the script
            ' continues after a failed write.
            If cb_LessCheck.Checked = False Then
                If g_VisaError < 0 Then
                    ErrorDisplay(g_VisaErrorStr)
                    Exit Sub
                End If
            End If
            If cb_GPIBWite.Checked Then
                AddTimeStamp()
                tb_Output.Text += " ---> " & outstr
                scrollLogEnd()
            End If
        Else
            ErrorDisplay("No instrument connected")
            Exit Sub
        End If
        StartTimer()
    End Sub

    ''' <summary>
    ''' Applies the Timeout (ms) box to the open session, or c_Timeout when the box holds no number.
    ''' </summary>
    Private Sub SetTimeOut()
        If g_OpenedVisaSession > 0 Then
            ' IsNumeric accepts decimal text, and CInt then rounds it, so 1500 gives 1500 ms and
            ' 1500.4 gives 1500.
            If IsNumeric(tb_TimeOut.Text) Then
                Mv_SetTimeOut(g_OpenedVisaSession, CInt(tb_TimeOut.Text))
            Else
                Mv_SetTimeOut(g_OpenedVisaSession, c_Timeout)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reads one reply from the open session into the named variable using the same
    ''' overwrite-or-append rule as Op_Set. A missing name makes the command do nothing.
    ''' </summary>
    Public Sub Op_In(ByVal argstr As String)
        Dim varname As String
        Dim readbuff As String
        Dim index As Integer

        StopTimer()
        varname = Trim(GetArgument(argstr)).ToUpper
        If varname.Length = 0 Then
            StartTimer()
            Exit Sub
        End If

        ' With no open session, nothing is read, the variable is left unchanged and no error is
        ' raised; the script continues.
        If g_OpenedVisaSession > 0 Then
            readbuff = Mv_ReadVISA(g_OpenedVisaSession, g_BufferSize)
            If cb_LessCheck.Checked = False Then
                If g_VisaError < 0 Then
                    ErrorDisplay(g_VisaErrorStr)
                    Exit Sub
                End If
            End If
            If readbuff.Length > 0 Then
                ' One trailing line feed is removed from the reply. A carriage return before it stays.
                If Microsoft.VisualBasic.Right(readbuff, 1) = vbLf Then
                    readbuff = Microsoft.VisualBasic.Left(readbuff, readbuff.Length - 1)
                End If
            End If
            If Op_VarExist(varname, index) Then
                g_Variables(1, index) = readbuff
            Else
                g_Variables(0, g_VariableIndex) = varname.ToUpper
                g_Variables(1, g_VariableIndex) = readbuff
                g_VariableIndex = g_VariableIndex + 1
            End If
            If cb_GPIBRead.Checked Then
                AddTimeStamp()
                tb_Output.Text = tb_Output.Text + " <--- " & readbuff
                scrollLogEnd()
            End If
        End If
        StartTimer()
    End Sub

    ''' <summary>
    ''' Sets g_BufferSize, which Op_In passes to Mv_ReadVISA. No token gives 9000. Only a
    ''' FormatException is turned into a script error, and this command does not stop or start the
    ''' step timer.
    ''' </summary>
    Public Sub Op_BuffSize(ByVal argstr As String)
        Dim arg As String
        arg = Trim(GetArgument(argstr))
        If arg.Length = 0 Then
            arg = "9000"
        End If
        Try
            g_BufferSize = getNumberInt32(arg)
        Catch ex As FormatException
            ErrorDisplay("Argument or variable is not a Number")
        End Try
    End Sub

    ''' <summary>
    ''' Starts the single active loop. It records the LOOP row, the upper-cased counter name and the
    ''' limit, and sets the counter to 1. A second LOOP before NEXT replaces the first, because only
    ''' one set of loop globals exists.
    ''' </summary>
    Public Sub Op_Loop(ByVal argstr As String)
        StopTimer()
        Dim varname As String
        Dim limitstr As String
        Dim index As Integer
        varname = Trim(GetArgument(argstr))
        If varname.Length = 0 Then
            ErrorDisplay("No variable supplied for LOOP")
            Exit Sub
        End If
        'variable
        limitstr = Trim(GetArgument(argstr))
        If limitstr.Length = 0 Then
            ErrorDisplay("No Limit supplied for for LOOP")
            Exit Sub
        End If
        'limit
        Try
            ' The limit must be a literal number: an @name token is not looked up and fails to
            ' parse, which raises the error below.
            g_LoopLimit = Convert.ToDecimal(limitstr)
        Catch ex As FormatException
            ErrorDisplay("Argument or variable is not a Number")
            Exit Sub
        End Try
        'insert new variable
        g_LoopRow = g_CurrentRow
        g_LoopVar = varname.ToUpper
        If Op_VarExist(varname, index) Then
            g_Variables(0, index) = varname.ToUpper
            ' The counter text 1 with a trailing space still parses as a number in Op_Next.
            g_Variables(1, index) = "1 "
        Else
            g_Variables(0, g_VariableIndex) = varname.ToUpper
            g_Variables(1, g_VariableIndex) = "1 "
            g_VariableIndex = g_VariableIndex + 1
        End If
        StartTimer()
    End Sub

    ''' <summary>
    ''' Adds one to the counter and jumps back while the counter stays within the limit. Example:
    ''' LOOP I 3 runs the body with I = 1, 2 and 3; at the third NEXT, 4 &gt; 3, so the script goes
    ''' on after NEXT. The check is made only at NEXT, so a limit below 1 still runs the body once.
    ''' </summary>
    Public Sub Op_Next(ByVal argstr As String)
        Dim varvalue As Int32
        Dim index As Integer
        StopTimer()
        ' Run and Step set g_LoopRow to -1, which marks no active loop.
        If g_LoopRow = -1 Then
            ErrorDisplay("NEXT without LOOP")
            Exit Sub
        End If
        ' The counter is parsed as Decimal and stored in an Int32, so a fractional value set by
        ' ADD or SET is rounded before the compare.
        varvalue = Convert.ToDecimal(Op_Get(g_LoopVar)) + 1
        If varvalue <= g_LoopLimit Then
            If Op_VarExist(g_LoopVar, index) Then
                g_Variables(1, index) = varvalue.ToString
                g_CurrentStepRow = g_CurrentRow
                ' The next row becomes the one after LOOP, so the LOOP row is not run again and
                ' the counter is not reset to 1.
                g_CurrentRow = g_LoopRow + 1
            Else
                ErrorDisplay("LOOP Variable does not exist")
                Exit Sub
            End If
        Else
            ' On exit this command moves the row past NEXT itself and clears g_SpecialCmd; the
            ' loop-back branch does not clear g_SpecialCmd.
            g_CurrentStepRow = g_CurrentRow
            g_CurrentRow = g_CurrentRow + 1
            g_SpecialCmd = 0
        End If
        StartTimer()
    End Sub

    ''' <summary>
    ''' Pauses the script for the given number of milliseconds, 1000 when no token is given. It does
    ''' not call StartTimer itself: the step timer stays stopped until tmr_Wait ticks.
    ''' </summary>
    Public Sub Op_Wait(ByVal argstr As String)
        Dim arg As String
        StopTimer()
        arg = Trim(GetArgument(argstr))
        If arg.Length = 0 Then
            arg = "1000"
        End If
        Try
            ' The timer takes no interval below 1 ms, so 0 and less wait 1 ms, as Run does with speed.
            tmr_Wait.Interval = Math.Max(getNumberInt32(arg), 1)
        Catch ex As FormatException
            ErrorDisplay("Argument or variable is not a Number")
            Exit Sub
        End Try
        ' Starting tmr_Wait is the last step, so the pause runs from here.
        tmr_Wait.Start()
    End Sub

    ''' <summary>
    ''' Acts as a one-shot timer: it stops at the first tick and restarts the step timer, so the
    ''' script continues after exactly one interval.
    ''' </summary>
    Private Sub Tmr_Wait_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmr_Wait.Tick
        tmr_Wait.Stop()
        StartTimer()
    End Sub

    ''' <summary>
    ''' Adds a number to a variable and stores the sum as text. A variable that does not exist yet
    ''' starts at 0 in the next free slot. Example: X = 2.5 and ADD X 4 give 6.5.
    ''' </summary>
    Public Sub Op_Add(ByVal argstr As String)
        Dim varname As String
        Dim varvalue As String
        Dim varnumb As Decimal
        Dim varindex As Integer
        Dim valueindex As Integer
        Dim newvar As Boolean = False

        StopTimer()
        varname = Trim(GetArgument(argstr))
        If varname.Length = 0 Then
            ErrorDisplay("No variable for ADD")
            Exit Sub
        End If
        varvalue = Trim(GetArgument(argstr))
        If varvalue.Length = 0 Then
            ErrorDisplay("No value for ADD")
            Exit Sub
        End If
        Try
            If Op_VarExist(varname, varindex) = True Then
                varnumb = getNumber(g_Variables(1, varindex))
            Else
                varnumb = 0
                ' The slot is taken before the value is parsed, and the name is written only after
                ' the sum is stored, so a failed parse leaves that slot without a name.
                varindex = g_VariableIndex
                g_VariableIndex += 1
                newvar = True
            End If
            ' A lone @ is not a reference; it is parsed as a number and fails. An @name must
            ' already exist, unlike in joined text where an unknown name becomes empty.
            If varvalue(0) = "@" And varvalue.Length > 1 Then
                If Op_VarExist(varvalue.Substring(1), valueindex) = True Then
                    varvalue = g_Variables(1, valueindex)
                Else
                    ErrorDisplay("Undefined variable")
                    Exit Sub
                End If
            End If

            ' Any exception from getNumber, for a target or value that is not numeric, goes to the
            ' Catch below and halts the script.
            varnumb = varnumb + getNumber(varvalue)
            'insert the variable in to the variable list.    
            g_Variables(1, varindex) = varnumb.ToString
            'insert new variables in the list.
            If newvar Then
                g_Variables(0, varindex) = varname.ToUpper
            End If

        Catch ex As System.Exception
            ErrorDisplay("Numric value required for ADD")
            Exit Sub
        End Try
        StartTimer()
    End Sub

    Public Sub Op_Sub(ByVal argstr As String)
        Dim varname As String
        Dim varvalue As String
        Dim varnumb As Decimal
        Dim varindex As Integer
        Dim valueindex As Integer
        Dim newvar As Boolean = False

        StopTimer()
        varname = Trim(GetArgument(argstr))
        If varname.Length = 0 Then
            ErrorDisplay("No variable for SUB")
            Exit Sub
        End If
        varvalue = Trim(GetArgument(argstr))
        If varvalue.Length = 0 Then
            ErrorDisplay("No value for SUB")
            Exit Sub
        End If
        Try
            If Op_VarExist(varname, varindex) = True Then
                varnumb = getNumber(g_Variables(1, varindex))
            Else
                varnumb = 0
                varindex = g_VariableIndex
                g_VariableIndex += 1
                newvar = True
            End If
            If varvalue(0) = "@" And varvalue.Length > 1 Then
                If Op_VarExist(varvalue.Substring(1), valueindex) = True Then
                    varvalue = g_Variables(1, valueindex)
                Else
                    ErrorDisplay("Undefined variable")
                    Exit Sub
                End If
            End If

            varnumb = varnumb - getNumber(varvalue)
            'insert the variable in to the variable list.    
            g_Variables(1, varindex) = varnumb.ToString
            'insert new variables in the list.
            If newvar Then
                g_Variables(0, varindex) = varname.ToUpper
            End If

        Catch ex As System.Exception
            ErrorDisplay("Numric value required for SUB")
            Exit Sub
        End Try
        StartTimer()
    End Sub


End Class

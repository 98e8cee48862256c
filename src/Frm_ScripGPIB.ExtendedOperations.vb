' Script commands for a form that runs instrument scripts: each routine takes its arguments one at
' a time from argstr through GetArgument, does one job, and writes its result either to the shared
' variable table or to the g_LastComparsion flag. The variable table g_Variables keeps names in
' row 0 and values (as text) in row 1, and g_VariableIndex is the next free slot, so a new name is
' appended there and an existing one is overwritten in place. Statistics routines share
' g_StatBuffer, its capacity g_StatSize and its fill count g_StatIndex. VISA routines use
' g_OpenedVisaSession and read g_VisaError after a call. Many routines call StopTimer before their
' work and StartTimer after it, and several echo traffic into the tb_Output log.
Partial Public Class Frm_ScripGPIB
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Finds the median of the values collected so far in g_StatBuffer and stores it as text in the
    ''' named variable, creating the variable if needed.
    ''' </summary>
    Sub Op_Median(ByVal argstr As String)
        Dim i As Integer
        Dim medianValue As Decimal
        Dim l_str As String
        Dim varIndex As Integer
        ' Sized like g_StatBuffer (indices 0 to g_StatSize), so copying index g_StatIndex stays in
        ' range while g_StatIndex does not exceed g_StatSize.
        Dim sortList(g_StatSize) As Object

        l_str = Trim(GetArgument(argstr)).ToUpper
        If l_str.Length = 0 Then
            ErrorDisplay("No variable specified")
            Exit Sub
        End If

        If g_StatIndex = 0 Then
            ErrorDisplay("No statistic values added")
            Exit Sub
        End If

        ' Sorting a copy leaves g_StatBuffer in insertion order, which Op_GetStat relies on when
        ' it fetches a value by position.
        For i = 0 To g_StatIndex
            sortList(i) = g_StatBuffer(i)
        Next

        ' Only the first g_StatIndex entries are sorted, so the extra slot copied at index
        ' g_StatIndex takes no part in the result.
        Array.Sort(sortList, 0, g_StatIndex)

        ' Int floors the half: 5 values give index 2, the true middle; 4 values give index 2 as
        ' well, the upper of the two middle values, with no averaging.
        medianValue = sortList(Int(g_StatIndex / 2))
        ' Op_VarExist fills varIndex with the slot of a matching name; otherwise the name and
        ' value go into the next free slot and the counter moves on.
        If Op_VarExist(l_str, varIndex) Then
            g_Variables(1, varIndex) = medianValue.ToString
        Else
            g_Variables(0, g_VariableIndex) = l_str
            g_Variables(1, g_VariableIndex) = medianValue.ToString
            g_VariableIndex = g_VariableIndex + 1
        End If

    End Sub


    ''' <summary>
    ''' Computes the sample standard deviation of the collected statistics and stores it as text in
    ''' the named variable.
    ''' </summary>
    Sub Op_StdDev(ByVal argstr As String)
        Dim l_str As String
        Dim varIndex As Integer
        Dim standardDev As Decimal
        Dim standardAvg As Decimal
        standardAvg = 0
        standardDev = 0
        Dim i As Integer

        l_str = Trim(GetArgument(argstr)).ToUpper
        If l_str.Length = 0 Then
            ErrorDisplay("No variable specified")
            Exit Sub
        End If

        If g_StatIndex = 0 Then
            ErrorDisplay("No statistic values added")
            Exit Sub
        End If

        ' Zero values were handled above, so this rejects exactly one value, for which the n - 1
        ' divisor below would be zero.
        If g_StatIndex < 2 Then
            ErrorDisplay("To few statistical values to calculte standard deviation")
            Exit Sub
        End If

        For i = 0 To g_StatIndex - 1
            standardAvg = standardAvg + g_StatBuffer(i)
        Next

        ' Mean of the first g_StatIndex entries; only filled slots are summed.
        standardAvg = standardAvg / g_StatIndex

        ' calculate variances

        standardDev = 0

        For i = 0 To g_StatIndex - 1
            ' Math.Pow works in Double, so each squared deviation is converted from Decimal and
            ' back when added to the Decimal total.
            standardDev = standardDev + Math.Pow((standardAvg - g_StatBuffer(i)), 2)
        Next

        ' Divides by n - 1 (sample form) and takes the square root via a 0.5 power; for
        ' 2,4,4,4,5,5,7,9 the mean is 5, squares sum to 32, 32 / 7 ≈ 4.571, root ≈ 2.138.
        standardDev = Math.Pow((standardDev / (g_StatIndex - 1)), 0.5)


        If Op_VarExist(l_str, varIndex) Then
            g_Variables(1, varIndex) = standardDev.ToString
        Else
            g_Variables(0, g_VariableIndex) = l_str
            g_Variables(1, g_VariableIndex) = standardDev.ToString
            g_VariableIndex = g_VariableIndex + 1

        End If

    End Sub

    Sub Op_GetStat(ByVal argstr As String)
        Dim l_str As String
        Dim lindex As String
        Dim varIndex As Integer
        Dim arrayIndex As Integer

        l_str = Trim(GetArgument(argstr)).ToUpper
        If l_str.Length = 0 Then
            ErrorDisplay("No variable")
            Exit Sub
        End If

        lindex = Trim(GetArgument(argstr)).ToUpper
        If lindex.Length = 0 Then
            ErrorDisplay("No index")
            Exit Sub
        End If

        ' A leading "@" means the rest of the argument names a variable whose stored value is the
        ' index.
        If lindex(0) = "@" Then
            If Op_VarExist(lindex.Substring(1), varIndex) Then
                lindex = g_Variables(1, varIndex)
            Else
                ErrorDisplay("Unknown variable")
                Exit Sub
            End If
        End If

        Try
            arrayIndex = getNumberInt32(lindex)
        Catch ex As FormatException
            ErrorDisplay("Not a numric value")
            Exit Sub
        End Try

        ' Positions run from 1 to g_StatIndex; position 1 maps to g_StatBuffer(0), so with 3
        ' values collected, 0 and 4 are rejected.
        If ((arrayIndex - 1 < 0) Or (arrayIndex - 1 >= g_StatIndex)) Then
            ErrorDisplay("Index out of bounds")
            Exit Sub
        End If

        If Op_VarExist(l_str, varIndex) Then
            g_Variables(1, varIndex) = g_StatBuffer(arrayIndex - 1).ToString
        Else
            g_Variables(0, g_VariableIndex) = l_str
            g_Variables(1, g_VariableIndex) = g_StatBuffer(arrayIndex - 1).ToString
            g_VariableIndex = g_VariableIndex + 1

        End If

    End Sub

    ''' <summary>
    ''' Reallocates the statistics buffer to the requested capacity (2000 when no argument is given)
    ''' and resets the fill count.
    ''' </summary>
    Sub Op_StatBuffer(ByVal argstr As String)
        Dim l_str As String

        l_str = Trim(GetArgument(argstr))
        If l_str.Length = 0 Then
            l_str = "2000"
        End If

        Try
            g_StatSize = Convert.ToInt32(getNumber(l_str))
            ' ReDim without Preserve discards every earlier value; the array has g_StatSize + 1
            ' slots. Because conversion comes first, a FormatException leaves the old buffer and
            ' count untouched.
            ReDim g_StatBuffer(g_StatSize)
            g_StatIndex = 0

        Catch ex As FormatException
            ErrorDisplay("Argument or variable is not a Number")
            Exit Sub
        End Try
    End Sub


    ''' <summary>
    ''' Rewrites a variable's value so that it parses as a number in the current culture, changing
    ''' it in place.
    ''' </summary>
    Sub Op_iconv(ByVal argstr As String)
        Dim varIndex As Integer
        Dim l_str As String
        Dim l_conv As String = ""
        Dim l_value As Double
        Dim i As Integer

        l_str = Trim(GetArgument(argstr)).ToUpper
        If l_str.Length = 0 Then
            ErrorDisplay("No variable supplied")
            Exit Sub
        End If

        If Op_VarExist(l_str, varIndex) Then
            ' When My_CheckCulturalDec returns False, every "." becomes "," before parsing, so
            ' "3.25" becomes "3,25".
            If My_CheckCulturalDec() = False Then
                For i = 0 To g_Variables(1, varIndex).Length - 1
                    If g_Variables(1, varIndex)(i) = "." Then
                        l_conv = l_conv + ","
                    Else
                        l_conv = l_conv + g_Variables(1, varIndex)(i)
                    End If
                Next
            Else
                l_conv = g_Variables(1, varIndex)
            End If

            ' A successful parse reformats the number with the culture's own formatting; a failed
            ' parse still stores the character-converted text rather than the original.
            If Double.TryParse(l_conv, l_value) Then
                l_conv = l_value.ToString
            End If

            g_Variables(1, varIndex) = l_conv
        Else
            ErrorDisplay("Variable doesn't exist")

        End If
    End Sub


    ''' <summary>
    ''' Reads one reply from the open VISA session into a variable, converting the decimal separator
    ''' and number format the same way as Op_iconv.
    ''' </summary>
    Sub Op_innum(ByVal argstr As String)
        Dim l_full As String
        Dim l_raw As String
        Dim l_str As String
        Dim l_str2 As String
        Dim l_value As Double
        Dim varIndex As Integer
        Dim i As Integer

        l_str2 = ""
        ' The timer is stopped for the read and restarted at the end; with no variable name the
        ' routine just restarts it and returns.
        StopTimer()

        l_str = Trim(GetArgument(argstr)).ToUpper
        If l_str.Length = 0 Then
            StartTimer()
            Exit Sub
        End If

        ' With no open session (handle not above zero) nothing is read or stored, and the variable
        ' is left as it was.
        If g_OpenedVisaSession > 0 Then
            l_full = Mv_ReadVISA(g_OpenedVisaSession, g_BufferSize)

            ' Mv_ReadVISA reports failure through g_VisaError; a negative value shows
            ' g_VisaErrorStr instead of storing the reply.
            If g_VisaError < 0 Then
                ErrorDisplay(g_VisaErrorStr)
                Exit Sub

            End If

            ' The unconverted reply is kept so the log shows exactly what the instrument sent.
            l_raw = l_full
            If My_CheckCulturalDec() = False Then
                For i = 0 To l_full.Length - 1
                    If l_full(i) = "." Then
                        l_str2 = l_str2 + ","
                    Else
                        l_str2 = l_str2 + l_full(i)
                    End If
                Next
                l_full = l_str2
            End If


            If Double.TryParse(l_full, l_value) Then
                l_full = l_value.ToString
            End If

            If Op_VarExist(l_str, varIndex) Then
                g_Variables(1, varIndex) = l_full
            Else
                g_Variables(0, g_VariableIndex) = l_str.ToUpper
                g_Variables(1, g_VariableIndex) = l_full
                g_VariableIndex = g_VariableIndex + 1
            End If


            ' The echo is written only while the read-logging checkbox is ticked.
            If cb_GPIBRead.Checked Then
                tb_Output.Text = tb_Output.Text + vbNewLine + " <--- " + l_raw

            End If
        End If
        StartTimer()
    End Sub

    ''' <summary>
    ''' Asks the user to pick an existing file and stores the chosen path in the named variable;
    ''' cancelling stores an empty string.
    ''' </summary>
    Sub Op_OpenFileName(ByVal argstr As String)
        Dim varIndex As Integer
        Dim l_str As String
        Dim l_tmpstr As String
        Dim openFileDialog1 As New OpenFileDialog()


        StopTimer()

        l_tmpstr = Trim(GetArgument(argstr)).ToUpper
        If l_tmpstr.Length = 0 Then
            ErrorDisplay("No variable supplied")
            Exit Sub
        End If

        openFileDialog1.Filter = "txt files (*.txt)|*.txt|All files (*.*)|*.*"
        ' FilterIndex is 1-based, so 2 preselects "All files (*.*)".
        openFileDialog1.FilterIndex = 2
        openFileDialog1.RestoreDirectory = True

        If openFileDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            l_str = openFileDialog1.FileName
            ' g_LastComparsion records whether the user confirmed the dialog, so a script can test
            ' for a cancel.
            g_LastComparsion = True

        Else
            l_str = ""
            g_LastComparsion = False
        End If

        If Op_VarExist(l_tmpstr, varIndex) Then
            g_Variables(1, varIndex) = l_str
        Else
            g_Variables(0, g_VariableIndex) = l_tmpstr
            g_Variables(1, g_VariableIndex) = l_str
            g_VariableIndex = g_VariableIndex + 1
        End If

        StartTimer()
    End Sub

    ''' <summary>
    ''' Same flow as Op_OpenFileName but with a save dialog, storing the chosen target path or an
    ''' empty string on cancel.
    ''' </summary>
    Sub Op_SaveFilename(ByVal argstr As String)
        Dim varIndex As Integer
        Dim l_str As String
        Dim l_tmpstr As String
        Dim saveFileDialog1 As New SaveFileDialog()


        StopTimer()

        l_tmpstr = Trim(GetArgument(argstr)).ToUpper
        If l_tmpstr.Length = 0 Then
            ErrorDisplay("No variable supplied")
            Exit Sub
        End If

        saveFileDialog1.Filter = "txt files (*.txt)|*.txt|All files (*.*)|*.*"
        saveFileDialog1.FilterIndex = 2
        saveFileDialog1.RestoreDirectory = True

        If saveFileDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            l_str = saveFileDialog1.FileName
            g_LastComparsion = True

        Else
            l_str = ""
            g_LastComparsion = False
        End If

        If Op_VarExist(l_tmpstr, varIndex) Then
            g_Variables(1, varIndex) = l_str
        Else
            g_Variables(0, g_VariableIndex) = l_tmpstr
            g_Variables(1, g_VariableIndex) = l_str
            g_VariableIndex = g_VariableIndex + 1
        End If

        StartTimer()
    End Sub

    Sub Op_Subnum(ByVal argstr As String)
        Dim varIndex As Integer
        Dim l_str As String
        Dim l_checkvar As String
        Dim l_count As Integer
        Dim i As Integer

        l_checkvar = Trim(GetArgument(argstr)).ToUpper
        If l_checkvar.Length = 0 Then
            ErrorDisplay("No variable")
            Exit Sub
        End If

        ' This second argument is not upper-cased, so literal text keeps its case; only commas
        ' matter to the count.
        l_str = Trim(GetArgument(argstr))
        If l_str.Length < 1 Then
            l_str = ""
        Else
            If (l_str(0) = "@") Then
                If Op_VarExist(l_str.Substring(1), varIndex) Then
                    l_str = g_Variables(1, varIndex)
                Else
                    ErrorDisplay("Variable doesn't exist")
                    Exit Sub
                End If
            End If
        End If

        If l_str.Length = 0 Then
            l_count = 0
        Else

            l_count = 1

            For i = 0 To l_str.Length - 1


                If l_str(i) = "," Then
                    l_count = l_count + 1
                End If
            Next
        End If

        If Op_VarExist(l_checkvar, varIndex) Then
            g_Variables(1, varIndex) = l_count.ToString
        Else
            g_Variables(0, g_VariableIndex) = l_checkvar
            g_Variables(1, g_VariableIndex) = l_count.ToString
            g_VariableIndex = g_VariableIndex + 1
        End If
    End Sub

    Sub Op_Subvalue(ByVal argstr As String)
        Dim l_tmpstr As String


        l_tmpstr = Trim(GetArgument(argstr)).ToUpper


    End Sub

    Private Sub Op_SaveLogg(ByRef argstr As String)
        Dim varIndex As Integer
        Dim l_str As String
        Dim l_writeFile As IO.StreamWriter

        l_str = Trim(GetArgument(argstr))
        If l_str.Length >= 1 Then
            If (l_str(0) = "@") Then
                If Op_VarExist(l_str.Substring(1), varIndex) Then
                    l_str = g_Variables(1, varIndex)
                Else
                    ErrorDisplay("Variable doesn't exist")
                    Exit Sub
                End If
            End If
            If l_str <> "" Then

                ' This StreamWriter constructor overwrites an existing file rather than appending.
                l_writeFile = New IO.StreamWriter(l_str)
                l_writeFile.Write(tb_Output.Text)

                l_writeFile.Close()
            End If
        End If


    End Sub

    ''' <summary>
    ''' Sends a device clear on the current session and, when write logging is on, notes it in the
    ''' log.
    ''' </summary>
    Private Sub Op_DevClr(ByRef argstr As String)

        Mv_DevClr(g_OpenedVisaSession)
        If cb_GPIBWite.Checked Then
            tb_Output.Text = tb_Output.Text + vbNewLine + " ---> <Device Clear>"
            scrollLogEnd()
        End If
    End Sub

    ''' <summary>
    ''' Sets g_LastComparsion to whether the last VISA call ended in a timeout; g_VisaError itself
    ''' is not changed.
    ''' </summary>
    Private Sub Op_TimeOut(ByRef argstr As String)
        If g_VisaError = VI_ERROR_TMO Then
            g_LastComparsion = True
        Else
            g_LastComparsion = False
        End If

    End Sub

    ''' <summary>
    ''' Stores the last VISA status code as text in the named variable, upper-casing the name only
    ''' when it is created.
    ''' </summary>
    Private Sub Op_VisaError(ByRef argstr As String)
        Dim l_str As String
        Dim varIndex As Integer

        StopTimer()
        l_str = Trim(GetArgument(argstr))

        If l_str.Length = 0 Then
            ErrorDisplay("No variable specifed for VISARND")
            Exit Sub
        End If

        If Op_VarExist(l_str, varIndex) Then
            g_Variables(1, varIndex) = g_VisaError.ToString
        Else
            g_Variables(0, g_VariableIndex) = l_str.ToUpper
            g_Variables(1, g_VariableIndex) = g_VisaError.ToString
            g_VariableIndex = g_VariableIndex + 1
        End If
        StartTimer()

    End Sub

    ''' <summary>
    ''' Sets the VISA timeout on the current session from the argument, else from the timeout text
    ''' box, else 2000.
    ''' </summary>
    Private Sub Op_TimeOutSet(ByRef argstr As String)
        Dim l_str As String
        Dim l_numb As Integer

        StopTimer()

        l_str = Trim(GetArgument(argstr))

        If l_str.Length = 0 Then
            If tb_TimeOut.Text.Length = 0 Then
                l_str = "2000"
            Else
                l_str = tb_TimeOut.Text

            End If
        End If

        Try
            l_numb = getNumberInt32(l_str)
            Mv_SetTimeOut(g_OpenedVisaSession, l_numb)

        Catch ex As FormatException
            ErrorDisplay("Argument or variable is not a Number")
            Exit Sub
        End Try
        StartTimer()
    End Sub

    Private Sub Op_ClrLogg(ByRef argstr As String)
        tb_Output.Clear()
    End Sub

    ''' <summary>
    ''' Reads the declared byte count from the header of a binary block held in a variable and
    ''' stores that count in another variable; the block argument is a plain variable name, with no
    ''' "@".
    ''' </summary>
    Sub Op_NumBytes(ByVal argstr As String)
        Dim l_str As String
        Dim l_block As String
        Dim l_buffer As String
        Dim varIndex As Integer
        Dim l_numBytes As Integer
        Dim l_countDigits As Integer
        Dim varIndex2 As Integer

        StopTimer()
        l_str = Trim(GetArgument(argstr))

        If l_str.Length = 0 Then
            ErrorDisplay("No variable for #BYTES")
            Exit Sub
        End If

        l_block = Trim(GetArgument(argstr))

        If l_block.Length = 0 Then
            ErrorDisplay("No binary buffer for #BYTES")
            Exit Sub
        End If

        If Op_VarExist(l_block, varIndex) Then
            l_buffer = g_Variables(1, varIndex)
        Else
            ErrorDisplay("No binary buffer")
            Exit Sub
        End If

        ' The header is '#', then one digit saying how many digits follow, then those digits as
        ' the byte count. "#3100..." means 3 count digits and 100 data bytes.
        If (Strings.Left(l_buffer, 1) = "#") Then
            Try
                ' Turns the digit after "#" into a number by subtracting the code of "0": "3"
                ' gives 3. A zero count yields an empty substring and a negative one makes Mid
                ' throw; both land in the Catch.
                l_countDigits = Asc(Mid(l_buffer, 2, 1)) - AscW("0")
                ' For "#3100..." this reads the 3 characters "100", so the count is 100.
                l_numBytes = Convert.ToInt32(Mid(l_buffer, 3, l_countDigits))
            Catch ex As Exception
                ErrorDisplay("Not a binary buffer")
                Exit Sub
            End Try
        Else
            ErrorDisplay("Not a binary buffer")
            Exit Sub
        End If

        If Op_VarExist(l_str, varIndex2) Then
            g_Variables(1, varIndex2) = l_numBytes.ToString

        Else
            ' The free slot is reserved before it is filled; the name is stored upper-cased.
            varIndex2 = g_VariableIndex
            g_VariableIndex = g_VariableIndex + 1
            g_Variables(0, varIndex2) = l_str.ToUpper
            g_Variables(1, varIndex2) = l_numBytes.ToString
        End If

        StartTimer()

    End Sub

    ''' <summary>
    ''' Same header parsing as Op_NumBytes, but stores the count of whole 16-bit words instead of
    ''' bytes.
    ''' </summary>
    Sub Op_NumWords(ByVal argstr As String)
        Dim l_str As String
        Dim l_block As String
        Dim l_buffer As String
        Dim varIndex As Integer
        Dim l_numWords As Integer
        Dim l_countDigits As Integer
        Dim varIndex2 As Integer

        StopTimer()
        l_str = Trim(GetArgument(argstr))

        If l_str.Length = 0 Then
            ErrorDisplay("No variable for #BYTES")
            Exit Sub
        End If

        l_block = Trim(GetArgument(argstr))

        If l_block.Length = 0 Then
            ErrorDisplay("No binary buffer for #BYTES")
            Exit Sub
        End If

        If Op_VarExist(l_block, varIndex) Then
            l_buffer = g_Variables(1, varIndex)
        Else
            ErrorDisplay("No binary buffer")
            Exit Sub
        End If

        If (Strings.Left(l_buffer, 1) = "#") Then
            Try
                l_countDigits = Asc(Mid(l_buffer, 2, 1)) - AscW("0")
                ' Whole words only: 7 bytes gives 3 words, 5 bytes gives 2.
                l_numWords = Convert.ToInt32(Mid(l_buffer, 3, l_countDigits)) \ 2
            Catch ex As Exception
                ErrorDisplay("Not a binary buffer")
                Exit Sub
            End Try
        Else
            ErrorDisplay("Not a binary buffer")
            Exit Sub
        End If

        If Op_VarExist(l_str, varIndex2) Then
            g_Variables(1, varIndex2) = l_numWords.ToString

        Else
            varIndex2 = g_VariableIndex
            g_VariableIndex = g_VariableIndex + 1
            g_Variables(0, varIndex2) = l_str.ToUpper
            g_Variables(1, varIndex2) = l_numWords.ToString
        End If

        StartTimer()

    End Sub


    ''' <summary>
    ''' Sets g_LastComparsion to True when the block held in a variable has fewer data characters
    ''' after its header than the header declares.
    ''' </summary>
    Sub Op_Overflow(ByVal argstr As String)
        Dim l_str As String
        Dim l_block As String
        Dim varIndex As Integer
        Dim l_numBytes As Integer
        Dim l_countDigits As Integer

        l_str = Trim(GetArgument(argstr))

        If l_str.Length = 0 Then
            ErrorDisplay("No variable for OVERFLOW")
            Exit Sub
        End If

        If Op_VarExist(l_str, varIndex) Then
            l_block = g_Variables(1, varIndex)
        Else
            ErrorDisplay("No binary buffer")
            Exit Sub
        End If

        If (Strings.Left(l_block, 1) = "#") Then
            Try
                l_countDigits = Asc(Mid(l_block, 2, 1)) - AscW("0")
                l_numBytes = Convert.ToInt32(Mid(l_block, 3, l_countDigits))
            Catch ex As Exception
                ErrorDisplay("Not a binary buffer")
                Exit Sub
            End Try
        Else
            ErrorDisplay("Not a binary buffer")
            Exit Sub
        End If

        ' Data length is the total minus "#" and the length digit and the count digits: "#15abc"
        ' has 6 - 1 - 2 = 3 characters against a declared 5, so the result is True. Any characters
        ' after the data, such as a line ending, count toward the length.
        If (l_block.Length - l_countDigits - 2) < l_numBytes Then
            g_LastComparsion = True
        Else
            g_LastComparsion = False
        End If

    End Sub


    ''' <summary>
    ''' Writes a binary block to a file as CSV, TSV or raw bytes; arguments are data, filename, type
    ''' and an optional sample width that defaults to "8".
    ''' </summary>
    Sub Op_SaveBuffer(ByVal argstr As String)
        Dim l_str As String
        Dim varIndex As Integer
        Dim l_filename As String
        Dim l_filetype As String
        Dim l_args As String

        ' Literal data is upper-cased along with every other argument; a value fetched through
        ' "@NAME" keeps its case, and only the file type is upper-cased again after lookup.
        l_str = Trim(GetArgument(argstr)).ToUpper

        If l_str.Length = 0 Then
            ErrorDisplay("No variable for SAVE")
            Exit Sub
        End If

        l_filename = Trim(GetArgument(argstr)).ToUpper
        If l_filename.Length = 0 Then
            ErrorDisplay("No filename specified")
            Exit Sub
        End If

        l_filetype = Trim(GetArgument(argstr)).ToUpper
        If l_filetype.Length = 0 Then
            ErrorDisplay("No filetype specified")
            Exit Sub
        End If

        l_args = Trim(GetArgument(argstr)).ToUpper
        If l_args.Length = 0 Then
            l_args = "8"
        End If

        If l_str(0) = "@" Then
            If Op_VarExist(l_str.Substring(1), varIndex) Then
                l_str = g_Variables(1, varIndex)
            Else
                ErrorDisplay("Unknown variable")
                Exit Sub
            End If
        End If
        If l_filename(0) = "@" Then
            If Op_VarExist(l_filename.Substring(1), varIndex) Then
                l_filename = g_Variables(1, varIndex)
            Else
                ErrorDisplay("Unknown variable")
                Exit Sub
            End If
        End If
        If l_filetype(0) = "@" Then
            If Op_VarExist(l_filetype.Substring(1), varIndex) Then
                l_filetype = g_Variables(1, varIndex).ToUpper
            Else
                ErrorDisplay("Unknown variable")
                Exit Sub
            End If


        End If


        Select Case l_filetype
            Case "CSV"
                ' "16" selects conversion to 16-bit words, and any other width falls back to
                ' bytes; CSV passes True and TSV passes False to the same converters.
                If l_args = "16" Then
                    l_str = BinaryToWords(l_str, True)
                    ' Append is False, so an existing file is replaced.
                    My.Computer.FileSystem.WriteAllText(l_filename, l_str, False)

                Else
                    l_str = BinaryToByte(l_str, True)
                    My.Computer.FileSystem.WriteAllText(l_filename, l_str, False)

                End If

            Case "TSV"
                If l_args = "16" Then
                    l_str = BinaryToWords(l_str, False)
                    My.Computer.FileSystem.WriteAllText(l_filename, l_str, False)

                Else
                    l_str = BinaryToByte(l_str, False)
                    My.Computer.FileSystem.WriteAllText(l_filename, l_str, False)

                End If
            ' Each character goes back to the byte that the read made it from. False overwrites any
            ' existing file.
            Case "BIN"
                My.Computer.FileSystem.WriteAllBytes(l_filename, Array.ConvertAll(l_str.ToCharArray(), Function(c) CByte(Asc(c))), False)
            Case Else
                ErrorDisplay("Unknow filetype")
        End Select

    End Sub

    ''' <summary>
    ''' Pauses the script at the current row: sets the buttons and menu items to the paused state,
    ''' marks the row, scrolls it into view and stops the run timer.
    ''' </summary>
    Sub Op_Break(ByVal argstr As String, ByRef truebp As Boolean)
        Dim l_Rows() As String
        Dim l_linep As Integer

        btn_Run.Enabled = False
        btn_Pause.Enabled = False
        btn_Step.Enabled = True
        btn_Stop.Enabled = True
        btn_Cont.Enabled = True
        tb_Speed.Enabled = False

        RunToolStripMenuItem.Enabled = False
        PauseToolStripMenuItem.Enabled = False
        ContinueToolStripMenuItem.Enabled = True
        StepToolStripMenuItem.Enabled = True
        StopToolStripMenuItem.Enabled = True

        l_Rows = tb_Script.Lines
        ' The "-> " marker is written into the script text itself, so it stays in the script until
        ' edited out.
        l_Rows(g_CurrentRow) = "-> " + l_Rows(g_CurrentRow)
        tb_Script.Lines = l_Rows

        ' GetFirstCharIndexFromLine returns -1 past the last line, so on the final row the caret
        ' falls back to the start of that row.
        l_linep = tb_Script.GetFirstCharIndexFromLine(g_CurrentRow + 1)
        If l_linep < 0 Then
            l_linep = tb_Script.GetFirstCharIndexFromLine(g_CurrentRow)
        End If

        tb_Script.SelectionStart = l_linep
        tb_Script.ScrollToCaret()

        If truebp = True Then
            tb_Output.Text = tb_Output.Text + vbNewLine + "*** BREAKPOINT Line " + (g_CurrentRow + 1).ToString + vbNewLine
            scrollLogEnd()
        End If
        ' Remembering the row lets stepping and continuing resume from here.
        g_CurrentStepRow = g_CurrentRow
        tmr_Run.Stop()
    End Sub

    ''' <summary>
    ''' Sets the end-of-line sequence and keeps the EOL combo box in step with it.
    ''' </summary>
    Sub Op_Eol(ByVal argstr As String)
        Dim tmpstr As String

        ' The raw argument is compared, without GetArgument or trimming, so surrounding text or
        ' spaces match no case and leave both settings unchanged.
        tmpstr = argstr.ToUpper

        Select Case tmpstr
            Case "CR"
                _eolSequence = vbCr
                cmb_EOL.SelectedIndex = 1
            Case "LF"
                _eolSequence = vbLf
                cmb_EOL.SelectedIndex = 0
            Case "CRLF"
                _eolSequence = vbCrLf
                cmb_EOL.SelectedIndex = 2
            Case "LFCR"
                _eolSequence = vbLf & vbCr
                cmb_EOL.SelectedIndex = 3
        End Select
    End Sub

    ''' <summary>
    ''' Logs the low 8 bits of a variable's value, or of a literal number, as binary.
    ''' </summary>
    Sub Op_Logb8(ByVal argstr As String)
        Dim checkstr As String
        Dim useVal As Integer
        Dim binVal As String
        Dim varIndex As Integer

        StopTimer()
        checkstr = Trim(GetArgument(argstr))
        If checkstr.Length = 0 Then
            ErrorDisplay("No variable for LOGB8")
            Exit Sub
        End If
        Try
            If Op_VarExist(checkstr, varIndex) Then
                useVal = Convert.ToInt32(getNumber(g_Variables(1, varIndex)))
            Else
                useVal = Convert.ToInt32(getNumber(checkstr))
            End If

        Catch ex As Exception
            ErrorDisplay("Not 8 bit number for LOGB8")
            Exit Sub
        End Try


        ' Masking keeps the low byte: 300 becomes 44, logged as "00101100", and -1 becomes 255,
        ' "11111111".
        useVal = useVal And 255
        binVal = Convert.ToString(useVal, 2).PadLeft(8, "0"c)

        tb_Output.Text = tb_Output.Text + vbNewLine + "Bin(8): " + binVal
        scrollLogEnd()
        StartTimer()
    End Sub

    ''' <summary>
    ''' Logs the low 16 bits of a variable's value or a literal number as binary.
    ''' </summary>
    Sub Op_Logb16(ByVal argstr As String)
        Dim checkstr As String
        Dim useVal As Integer
        Dim binVal As String
        Dim varIndex As Integer

        StopTimer()
        checkstr = Trim(GetArgument(argstr))
        If checkstr.Length = 0 Then
            ErrorDisplay("No variable for LOGB16")
            Exit Sub
        End If
        Try
            If Op_VarExist(checkstr, varIndex) Then
                useVal = Convert.ToInt32(getNumber(g_Variables(1, varIndex)))
            Else
                useVal = Convert.ToInt32(getNumber(checkstr))
            End If

        Catch ex As Exception
            ErrorDisplay("Not 16 bit number for LOGB16")
            Exit Sub
        End Try


        ' 70000 And 65535 gives 4464, padded to "0001000101110000".
        useVal = useVal And 65535
        binVal = Convert.ToString(useVal, 2).PadLeft(16, "0"c)

        tb_Output.Text = tb_Output.Text + vbNewLine + "Bin(16): " + binVal
        scrollLogEnd()
        StartTimer()
    End Sub

    ''' <summary>
    ''' Sets g_LastComparsion to whether a chosen bit (0 to 15) is set in a variable's value; the
    ''' first argument must name an existing variable.
    ''' </summary>
    Sub Op_BitSet(ByVal argstr As String)
        Dim checkstr As String
        Dim checkstr2 As String
        Dim useVal As Integer
        Dim bitNumber As Integer
        Dim varIndex As Integer

        StopTimer()
        checkstr = Trim(GetArgument(argstr))
        If checkstr.Length = 0 Then
            ErrorDisplay("No variable for BIT?")
            Exit Sub
        End If

        checkstr2 = Trim(GetArgument(argstr))
        If checkstr2.Length = 0 Then
            ErrorDisplay("No bit number for BIT?")
            Exit Sub
        End If

        Try
            If Op_VarExist(checkstr, varIndex) Then
                useVal = Convert.ToInt32(getNumber(g_Variables(1, varIndex)))
            Else
                ErrorDisplay("Unknown variable for BIT?")
                Exit Sub
            End If
        Catch ex As Exception
            ErrorDisplay("No variable for BIT?")
            Exit Sub
        End Try

        Try
            bitNumber = Convert.ToInt16(checkstr2)
        Catch ex As Exception
            ErrorDisplay("Invalid bit number for BIT?")
            Exit Sub
        End Try

        If (bitNumber < 0) Or (bitNumber > 15) Then
            ErrorDisplay("Invalid bit number for BIT?")
            Exit Sub
        End If

        ' 2 ^ n picks out bit n: value 10 (binary 1010) with bit 1 gives True, with bit 2 gives
        ' False.
        If (useVal And (2 ^ bitNumber)) = 0 Then
            g_LastComparsion = False
        Else
            g_LastComparsion = True
        End If

        StartTimer()
    End Sub



End Class

' Implements the script opcodes as handlers that each pull their arguments one at a time from the
' argument string with GetArgument. Script variables live in g_Variables, with the upper-cased
' name in row 0 and the value as a string in row 1, and g_VariableIndex is the next free column
' that new variables take. An argument written as "@name" is replaced by that variable's value.
' The comparison opcodes set g_LastComparsion, which the conditional jumps and GetComp later read,
' while the jumps move g_CurrentRow and the Stat opcodes collect numbers in g_StatBuffer up to
' g_StatSize. Many handlers stop the run timer on entry and restart it only on success, and the
' trace opcodes just toggle the logging checkboxes.
Partial Public Class Frm_ScripGPIB
    Inherits System.Windows.Forms.Form

    '-----------------------------
    'OP-Code operations
    '-----------------------------
    Public Sub Op_Mul(ByVal argstr As String)
        Dim arg As String
        Dim operand As String
        Dim result As Decimal
        Dim varIndex As Integer
        Dim index As Integer
        Dim newvariable As Boolean

        ' Stays False unless the target has to be created, so the name is written into row 0 only
        ' for a new slot and only after its value has been computed.
        newvariable = False

        StopTimer()
        arg = Trim(GetArgument(argstr))
        If arg.Length = 0 Then
            ErrorDisplay("No variable for MUL")
            Exit Sub
        End If
        operand = Trim(GetArgument(argstr))
        If operand.Length = 0 Then
            ErrorDisplay("No value for MUL")
            Exit Sub
        End If

        Try
            ' An unknown target takes the next free slot and starts from 0, so MUL on a new
            ' variable always yields 0.
            If Op_VarExist(arg, varIndex) Then
                result = getNumber(g_Variables(1, varIndex))
            Else
                result = 0
                varIndex = g_VariableIndex
                g_VariableIndex += 1
                newvariable = True
            End If

            ' Only an operand longer than "@" is dereferenced, e.g. "@Y" with Y holding "7"
            ' becomes "7". A lone "@" is passed to getNumber as it is.
            If operand(0) = "@" And operand.Length > 1 Then
                If Op_VarExist(operand.Substring(1), index) Then
                    operand = g_Variables(1, index)
                Else
                    ErrorDisplay("Undefined variable")
                    Exit Sub
                End If
            End If

            ' Example: X holds "6" and the operand is "@Y" with Y holding "7", so X becomes "42".
            ' A non-numeric operand throws here and is reported by the catch below.
            result *= getNumber(operand)
            g_Variables(1, varIndex) = result.ToString
            If newvariable Then g_Variables(0, varIndex) = arg.ToUpper

        Catch ex As Exception
            ErrorDisplay("Numric value required for MUL")
            Exit Sub
        End Try
        StartTimer()
    End Sub
    Public Sub Op_Div(ByVal argstr As String)
        Dim arg As String
        Dim operand As String
        Dim result As Decimal
        Dim value As Decimal
        Dim varIndex As Integer
        Dim index As Integer
        Dim newvariable As Boolean

        newvariable = False

        StopTimer()
        arg = Trim(GetArgument(argstr))
        If arg.Length = 0 Then
            ErrorDisplay("No variable for DIV")
            Exit Sub
        End If
        operand = Trim(GetArgument(argstr))
        If operand.Length = 0 Then
            ErrorDisplay("No value for DIV")
            Exit Sub
        End If

        Try
            ' The same lookup-or-create step as MUL, so a new variable divided by anything nonzero
            ' stays 0.
            If Op_VarExist(arg, varIndex) Then
                result = getNumber(g_Variables(1, varIndex))
            Else
                result = 0
                varIndex = g_VariableIndex
                g_VariableIndex = g_VariableIndex + 1
                newvariable = True
            End If

            If operand(0) = "@" And operand.Length > 1 Then
                If Op_VarExist(operand.Substring(1), index) Then
                    operand = g_Variables(1, index)
                Else
                    ErrorDisplay("Undefined variable")
                    Exit Sub
                End If
            End If

            value = getNumber(operand)
            ' A zero divisor is rejected before the division, so the Decimal division below never
            ' sees zero from this path.
            If value = 0 Then
                ErrorDisplay("Divide by Zero")
                Exit Sub
            End If
            ' This is Decimal division, so the result keeps fractions, e.g. 10 / 4 stores "2.5".
            result /= value
            g_Variables(1, varIndex) = result.ToString
            If newvariable Then g_Variables(0, varIndex) = arg.ToUpper

        Catch ex As Exception
            ErrorDisplay("Numric value required for DIV")
            Exit Sub
        End Try
        StartTimer()
    End Sub
    Public Sub Op_Mod(ByVal argstr As String)
        Dim arg As String
        Dim operand As String
        Dim result As Decimal
        Dim value As Decimal
        Dim varIndex As Integer
        Dim index As Integer
        Dim newvariable As Boolean

        newvariable = False

        StopTimer()

        arg = Trim(GetArgument(argstr))
        If arg.Length = 0 Then
            ErrorDisplay("No variable for MOD")
            Exit Sub
        End If
        operand = Trim(GetArgument(argstr))
        If operand.Length = 0 Then
            ErrorDisplay("No value for MOD")
            Exit Sub
        End If

        Try
            ' The same lookup-or-create step as MUL and DIV.
            If Op_VarExist(arg, varIndex) Then
                result = getNumber(g_Variables(1, varIndex))
            Else
                result = 0
                varIndex = g_VariableIndex
                g_VariableIndex += 1
                newvariable = True
            End If

            If operand(0) = "@" And operand.Length > 1 Then
                If Op_VarExist(operand.Substring(1), index) Then
                    operand = g_Variables(1, index)
                Else
                    ErrorDisplay("Undefined variable")
                    Exit Sub
                End If
            End If

            value = getNumber(operand)
            ' A zero modulus is checked first, because Decimal Mod by zero would throw.
            If value = 0 Then
                ErrorDisplay("Divide by Zero")
                Exit Sub
            End If
            ' Decimal Mod keeps fractions and takes the sign of the dividend, e.g. 7.5 Mod 2 = 1.5
            ' and -7 Mod 3 = -1.
            result = result Mod value
            g_Variables(1, varIndex) = result.ToString
            If newvariable Then g_Variables(0, varIndex) = arg.ToUpper

        Catch ex As Exception
            ErrorDisplay("Numric value required for MOD")
            Exit Sub
        End Try

        StartTimer()
    End Sub
    Public Sub Op_Percentage(ByVal argstr)
        Dim arg As String
        Dim operand As String
        Dim result As Decimal
        Dim value As Decimal
        Dim varIndex As Integer
        Dim index As Integer
        Dim newvariable As Boolean

        newvariable = False

        StopTimer()

        arg = Trim(GetArgument(argstr))
        If arg.Length = 0 Then
            ErrorDisplay("No variable for %")
            Exit Sub
        End If
        operand = Trim(GetArgument(argstr))
        If operand.Length = 0 Then
            ErrorDisplay("No value for %")
            Exit Sub
        End If

        Try
            ' The variable's current value is the base of the percentage, and a new variable's
            ' base is 0.
            If Op_VarExist(arg, varIndex) Then
                result = getNumber(g_Variables(1, varIndex))
            Else
                result = 0
                varIndex = g_VariableIndex
                g_VariableIndex += 1
                newvariable = True
            End If

            If operand(0) = "@" And operand.Length > 1 Then
                If Op_VarExist(operand.Substring(1), index) Then
                    operand = g_Variables(1, index)
                Else
                    ErrorDisplay("Undefined variable")
                    Exit Sub
                End If
            End If

            value = getNumber(operand)
            ' Only the operand is checked for zero here, while the division below divides by the
            ' variable's value.
            If value = 0 Then
                ErrorDisplay("Divide by Zero")
                Exit Sub
            End If

            ' The operand is expressed as a percentage of the variable, e.g. variable 50 and
            ' operand 10 give (10 / 50) * 100 = 20. A base of 0 makes the division throw, and the
            ' catch reports it as a numeric error.
            result = (value / result) * 100
            g_Variables(1, varIndex) = result.ToString
            If newvariable Then g_Variables(0, varIndex) = arg.ToUpper

        Catch ex As Exception
            ErrorDisplay("Numric value required for %")
            Exit Sub
        End Try

        StartTimer()
    End Sub
    Public Sub Op_Int(ByVal argstr As String)
        Dim arg As String
        Dim result As Integer
        Dim varIndex As Integer

        StopTimer()

        arg = Trim(GetArgument(argstr))
        If arg.Length = 0 Then
            ErrorDisplay("No variable specified")
            Exit Sub
        End If

        Try
            ' A missing variable is silently ignored and the timer is restarted. An existing one
            ' is rewritten with its value converted by getNumberInt32.
            If Op_VarExist(arg, varIndex) Then
                result = getNumberInt32(g_Variables(1, varIndex))
                g_Variables(1, varIndex) = result.ToString
            End If
        Catch ex As FormatException
            ErrorDisplay("No numric value in variable")
            Exit Sub
        End Try

        StartTimer()
    End Sub
    Public Sub Op_rnd(ByVal argstr As String)
        Dim arg As String
        Dim randomvalue As Decimal
        Dim varIndex As Integer

        StopTimer()

        arg = Trim(GetArgument(argstr))
        If arg.Length = 0 Then
            ErrorDisplay("No variable specifed for RND")
            Exit Sub
        End If

        ' Rnd returns a Single in the range from 0 up to but not including 1, which is widened to
        ' Decimal before being stored as text.
        randomvalue = Rnd()
        If Op_VarExist(arg, varIndex) Then
            g_Variables(1, varIndex) = randomvalue.ToString
        Else
            g_Variables(0, g_VariableIndex) = arg.ToUpper
            g_Variables(1, g_VariableIndex) = randomvalue.ToString
            g_VariableIndex += 1
        End If

        StartTimer()
    End Sub
    Public Sub Op_Randomize(ByVal argstr As String)
        Dim arg As String

        StopTimer()

        arg = Trim(GetArgument(argstr))
        ' With an argument, the generator is reseeded from its integer value, so the same seed
        ' repeats the RND sequence. With no argument, Randomize seeds from the system timer.
        If arg.Length > 0 Then
            Randomize(getNumberInt32(arg))
        Else
            Randomize()
        End If

        StartTimer()
    End Sub
    Public Sub Op_Concat(ByVal argstr)
        Dim arg As String
        Dim operand As String
        Dim varIndex As Integer

        StopTimer()

        arg = Trim(GetArgument(argstr))
        If arg.Length = 0 Then
            ErrorDisplay("No variable specified for &")
            Exit Sub
        End If

        ' Unlike the other handlers, the value comes from MakeArgument over the remaining argument
        ' string rather than from a single GetArgument token.
        operand = MakeArgument(argstr)
        If Op_VarExist(arg, varIndex) Then
            ' The value is appended to the existing text, with no numeric conversion, e.g. "AB" &
            ' "C" gives "ABC". A new variable simply starts with the operand.
            g_Variables(1, varIndex) &= operand
        Else
            g_Variables(0, g_VariableIndex) = arg.ToUpper
            g_Variables(1, g_VariableIndex) = operand
            g_VariableIndex += 1
        End If

        StartTimer()
    End Sub
    Public Sub Op_Jump(ByVal argstr As String)
        Dim offset As Integer
        Dim arg As String
        Dim varIndex As Integer

        StopTimer()

        arg = Trim(GetArgument(argstr))

        If arg.Length = 0 Then
            ErrorDisplay("Now row-offset")
            Exit Sub
        End If

        ' The AndAlso guard keeps a lone "@" from being looked up. That "@" then fails the Int32
        ' conversion below.
        If arg.Length > 1 AndAlso arg(0) = "@" Then
            If Op_VarExist(arg.Substring(1), varIndex) Then
                arg = g_Variables(1, varIndex)
            Else
                ErrorDisplay("Variable doesn't exist")
                Exit Sub
            End If
        End If

        Try
            ' Only a FormatException is caught, so a number outside the Int32 range is not handled
            ' by this block.
            offset = Convert.ToInt32(arg)
        Catch ex As FormatException
            ErrorDisplay("Only numbers allowed")
            Exit Sub
        End Try

        ' An offset of 0 leaves the current row unchanged and only resumes the timer.
        If offset = 0 Then
            StartTimer()
            Exit Sub
        ElseIf offset < 0 Then
            ' Negative offsets are moved one further back, so from row 10 an offset of -3 sets the
            ' row to 6, while +2 sets it to 12.
            offset -= 1
        End If

        g_CurrentRow += offset
        ' Only a row past g_ScriptSize is pulled back to the last row, and a row exactly equal to
        ' g_ScriptSize is left as it is.
        If g_CurrentRow > g_ScriptSize Then
            g_CurrentRow = g_ScriptSize - 1
        End If
        ' Any negative row is clamped to -1.
        If g_CurrentRow < 0 Then g_CurrentRow = -1

        StartTimer()
    End Sub
    Public Sub Op_Stop(ByVal argstr As String)
        g_Stop = True

        ' The end banner is written to the log only when execution tracing is on.
        If cb_Execution.Checked Then
            tb_Output.Text &= vbCrLf
            AddTimeStamp()
            tb_Output.Text &= " *** EXECUTION END *** " & vbCrLf
            scrollLogEnd()
        End If

        ' Run, Step, the speed box and cb_NoScript are re-enabled, and Pause, Continue and Stop
        ' are disabled, in both the buttons and the menu.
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

        ' Both timers are stopped directly rather than through StopTimer, and the run flag is
        ' cleared after them.
        tmr_Run.Stop()
        tmr_Wait.Stop()
        g_ScriptRun = False

        ' The VISA session is closed here only when no connection is marked as held and a session
        ' number above 0 is open, and the session number is then reset to 0.
        If g_Connected = False AndAlso g_OpenedVisaSession > 0 Then
            myvisa.Mv_CloseVisa(g_OpenedVisaSession)
            g_OpenedVisaSession = 0
        End If
    End Sub
    Public Sub Op_Speed(ByVal argstr)
        Dim arg As String
        Dim varIndex As Integer
        Dim value As Integer

        StopTimer()

        arg = Trim(GetArgument(argstr))
        ' An empty argument falls back to the c_Speed default, so the "@" check below always has a
        ' first character to read.
        If arg.Length = 0 Then arg = c_Speed.ToString

        If arg(0) = "@" Then
            If Op_VarExist(arg.Substring(1), varIndex) Then
                arg = g_Variables(1, varIndex)
            Else
                ErrorDisplay("Variable doesn't exist")
                Exit Sub
            End If
        End If

        Try
            ' Convert.ToUInt32 rounds a Decimal to the nearest whole number, e.g. "12.6" gives 13.
            ' A negative value throws and is reported as not numeric.
            value = Convert.ToUInt32(getNumber(arg))
        Catch ex As Exception
            ErrorDisplay("Speed not a numric value")
            Exit Sub
        End Try

        ' Timer.Interval rejects 0, so 0 is raised to 1 ms, as Run does.
        tmr_Run.Interval = Math.Max(value, 1)
        ' The speed box shows the resolved value, so "@S" displays S's value rather than the
        ' variable name.
        tb_Speed.Text = arg

        StartTimer()
    End Sub
    Public Sub Op_TraceExec(ByVal argstr As String)
        Dim arg As String
        ' The argument is upper-cased, so "on", "On" and "ON" all match. Anything else only
        ' reports an error and leaves the checkbox as it was.
        arg = Trim(GetArgument(argstr)).ToUpper
        If arg = "ON" Then
            cb_Execution.Checked = True
        ElseIf arg = "OFF" Then
            cb_Execution.Checked = False
        Else
            ErrorDisplay("Invalid argument")
        End If
    End Sub
    Public Sub Op_TraceVisaRead(ByVal argstr As String)
        Dim arg As String
        arg = Trim(GetArgument(argstr)).ToUpper
        If arg = "ON" Then
            cb_GPIBRead.Checked = True
        ElseIf arg = "OFF" Then
            cb_GPIBRead.Checked = False
        Else
            ErrorDisplay("Invalid argument")
        End If
    End Sub
    Public Sub Op_TraceVisaWrite(ByVal argstr As String)
        Dim arg As String
        arg = Trim(GetArgument(argstr)).ToUpper
        If arg = "ON" Then
            cb_GPIBWite.Checked = True
        ElseIf arg = "OFF" Then
            cb_GPIBWite.Checked = False
        Else
            ErrorDisplay("Invalid argument")
        End If
    End Sub
    Public Sub Op_TraceRow(ByVal argstr As String)
        Dim arg As String
        arg = Trim(GetArgument(argstr)).ToUpper
        If arg = "ON" Then
            cb_TraceRow.Checked = True
        ElseIf arg = "OFF" Then
            cb_TraceRow.Checked = False
        Else
            ErrorDisplay("Invalid argument")
        End If
    End Sub
    Public Sub Op_TraceAll(ByVal argstr As String)
        Dim arg As String
        arg = Trim(GetArgument(argstr)).ToUpper
        ' ON and OFF set all four trace checkboxes together, namely execution, VISA read, VISA
        ' write and row tracing.
        If arg = "ON" Then
            cb_Execution.Checked = True
            cb_GPIBRead.Checked = True
            cb_GPIBWite.Checked = True
            cb_TraceRow.Checked = True
        ElseIf arg = "OFF" Then
            cb_Execution.Checked = False
            cb_GPIBRead.Checked = False
            cb_GPIBWite.Checked = False
            cb_TraceRow.Checked = False
        Else
            ErrorDisplay("Invalid argument")
        End If
    End Sub
    Public Sub Op_Beep()
        Beep()
    End Sub
    Public Sub Op_Equal(ByVal argstr As String)
        Dim arg1 As String
        Dim arg2 As String
        Dim varIndex As Integer

        arg1 = Trim(GetArgument(argstr))
        If arg1.Length = 0 Then
            ErrorDisplay("To few arguments")
            Exit Sub
        End If
        ' "@name" is replaced through Op_Get only when the variable exists. An unknown "@name" is
        ' compared as literal text, and a lone "@" reports an error without stopping the
        ' comparison.
        If arg1(0) = "@" Then
            If arg1.Length > 1 Then
                If Op_VarExist(arg1.Substring(1), varIndex) Then
                    arg1 = Op_Get(arg1.Substring(1))
                End If
            Else
                ErrorDisplay("Unknown variable")
            End If
        End If
        arg2 = Trim(GetArgument(argstr))
        If arg2.Length = 0 Then
            ErrorDisplay("To few arguments")
            Exit Sub
        End If
        If arg2(0) = "@" Then
            If arg2.Length > 1 Then
                If Op_VarExist(arg2.Substring(1), varIndex) Then
                    arg2 = Op_Get(arg2.Substring(1))
                End If
            Else
                ErrorDisplay("Unknown variable")
            End If
        End If
        ' Both sides are compared as strings, so "5" and "5.0" are not equal.
        g_LastComparsion = (arg1 = arg2)
    End Sub
    Private Sub ExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem.Click
        ' The current settings are saved to last.txt before the form is closed.
        SaveSetting("last.txt")
        Close()
    End Sub
    Public Sub Op_Lessthan(ByVal argstr As String)
        Dim arg1 As String
        Dim arg2 As String
        Dim varIndex As Integer

        arg1 = Trim(GetArgument(argstr))
        If arg1.Length = 0 Then
            ErrorDisplay("To few arguments")
            Exit Sub
        End If
        If arg1(0) = "@" Then
            If arg1.Length > 1 Then
                If Op_VarExist(arg1.Substring(1), varIndex) Then
                    arg1 = Op_Get(arg1.Substring(1))
                End If
            Else
                ErrorDisplay("Unknown variable")
            End If
        End If
        arg2 = Trim(GetArgument(argstr))
        If arg2.Length = 0 Then
            ErrorDisplay("To few arguments")
            Exit Sub
        End If
        If arg2(0) = "@" Then
            If arg2.Length > 1 Then
                If Op_VarExist(arg2.Substring(1), varIndex) Then
                    arg2 = Op_Get(arg2.Substring(1))
                End If
            Else
                ErrorDisplay("Unknown variable")
            End If
        End If
        ' The comparison is on strings, not numbers, so "10" < "9" is True because "1" sorts
        ' before "9".
        g_LastComparsion = (arg1 < arg2)
    End Sub
    Public Sub Op_GetComp(ByVal argstr As String)
        Dim arg As String
        Dim value As String
        Dim varIndex As Integer

        value = "False"
        arg = Trim(GetArgument(argstr))
        If arg.Length < 1 Then
            ErrorDisplay("No variable specified")
            Exit Sub
        End If

        ' The flag is stored as the text "True" or "False", so a later comparison can test it
        ' against either word.
        If g_LastComparsion Then value = "True"
        ' The name is upper-cased before the lookup, and a missing variable is created in the next
        ' free slot.
        If Op_VarExist(arg.ToUpper, varIndex) Then
            g_Variables(1, varIndex) = value
        Else
            g_Variables(0, g_VariableIndex) = arg.ToUpper
            g_Variables(1, g_VariableIndex) = value
            g_VariableIndex += 1
        End If
    End Sub
    Public Sub Op_Morethan(ByVal argstr As String)
        Dim arg1 As String
        Dim arg2 As String
        Dim varIndex As Integer

        arg1 = Trim(GetArgument(argstr))
        If arg1.Length = 0 Then
            ErrorDisplay("To few arguments")
            Exit Sub
        End If
        If arg1(0) = "@" Then
            If arg1.Length > 1 Then
                If Op_VarExist(arg1.Substring(1), varIndex) Then
                    arg1 = Op_Get(arg1.Substring(1))
                End If
            Else
                ErrorDisplay("Unknown variable")
            End If
        End If
        arg2 = Trim(GetArgument(argstr))
        If arg2.Length = 0 Then
            ErrorDisplay("To few arguments")
            Exit Sub
        End If
        If arg2(0) = "@" Then
            If arg2.Length > 1 Then
                If Op_VarExist(arg2.Substring(1), varIndex) Then
                    arg2 = Op_Get(arg2.Substring(1))
                End If
            Else
                ErrorDisplay("Unknown variable")
            End If
        End If
        ' Like the less-than check, this compares text, so "9" > "10" is True.
        g_LastComparsion = (arg1 > arg2)
    End Sub
    Public Sub Op_NotEq(ByVal argstr As String)
        ' When Op_Equal exits early on a missing argument, the flag keeps its previous value and
        ' is still inverted here.
        Op_Equal(argstr)
        g_LastComparsion = Not g_LastComparsion
    End Sub
    Public Sub Op_IfTrue(ByVal argstr As String)
        ' The argument is passed unchanged to Op_Jump, so it follows the same offset rules,
        ' including "@name" offsets and the row clamping.
        If g_LastComparsion Then Op_Jump(argstr)
    End Sub
    Public Sub Op_IfNotTrue(ByVal argstr As String)
        ' A jump is taken only when the last comparison was False.
        If g_LastComparsion = False Then Op_Jump(argstr)
    End Sub
    Public Sub Op_StatInit(ByVal argstr As String)
        Dim i As Integer

        ' Resetting the count makes Stat+ fill from slot 0 again, and Mean, Min and Max report
        ' that no values exist.
        g_StatIndex = 0
        ' This clears the whole buffer, whatever size STATBUFFER gave it. g_StatSize separately
        ' limits how many values Stat+ accepts.
        For i = 0 To g_StatBuffer.GetUpperBound(0)
            g_StatBuffer(i) = 0
        Next
    End Sub
    Public Sub Op_StatAdd(ByVal argstr As String)
        Dim arg As String
        Dim varIndex As Integer
        Dim value As Decimal

        StopTimer()
        arg = Trim(GetArgument(argstr)).ToUpper
        If arg.Length = 0 Then
            ErrorDisplay("No value supplied for Stat+")
            Exit Sub
        End If
        If arg(0) = "@" Then
            If Op_VarExist(arg.Substring(1), varIndex) Then
                arg = g_Variables(1, varIndex)
            Else
                ErrorDisplay("Variable not found")
                Exit Sub
            End If
        End If
        Try
            value = getNumber(arg)
        Catch ex As FormatException
            ErrorDisplay("Argument or variable is not a Number")
            Exit Sub
        End Try
        ' The capacity check runs after parsing, so with g_StatSize 3 the fourth Stat+ is rejected
        ' and the earlier three values are kept.
        If g_StatIndex = g_StatSize Then
            ErrorDisplay("No more statistic values allowed")
            Exit Sub
        End If
        g_StatBuffer(g_StatIndex) = value
        g_StatIndex += 1
        StartTimer()
    End Sub
    Public Sub Op_Mean(ByVal argstr As String)
        Dim arg As String
        Dim value As Decimal
        Dim i As Integer
        Dim varIndex As Integer
        Dim result As Decimal

        value = 0
        arg = Trim(GetArgument(argstr)).ToUpper
        If arg.Length = 0 Then
            ErrorDisplay("No variable specified")
            Exit Sub
        End If
        If g_StatIndex = 0 Then
            ErrorDisplay("No statistic values added")
            Exit Sub
        End If
        ' Only the g_StatIndex filled slots are summed, so stale values beyond them are ignored,
        ' e.g. 2, 4 and 9 give 15 / 3 = 5.
        For i = 0 To g_StatIndex - 1
            value += g_StatBuffer(i)
        Next
        result = value / g_StatIndex
        ' The target name is already upper-cased, so it is stored in row 0 as it is.
        If Op_VarExist(arg, varIndex) Then
            g_Variables(1, varIndex) = result.ToString
        Else
            g_Variables(0, g_VariableIndex) = arg
            g_Variables(1, g_VariableIndex) = result.ToString
            g_VariableIndex += 1
        End If
    End Sub
    Public Sub Op_StatNum(ByVal argstr As String)
        Dim arg As String
        Dim varIndex As Integer

        arg = Trim(GetArgument(argstr)).ToUpper
        If arg.Length = 0 Then
            ErrorDisplay("No variable specified")
            Exit Sub
        End If

        If Op_VarExist(arg, varIndex) Then
            ' The stored value is the number of collected values, not the buffer capacity.
            g_Variables(1, varIndex) = g_StatIndex.ToString
        Else
            g_Variables(0, g_VariableIndex) = arg
            g_Variables(1, g_VariableIndex) = g_StatIndex.ToString
            g_VariableIndex += 1
        End If
    End Sub
    Public Sub Op_Statmin(ByVal argstr As String)
        Dim arg As String
        Dim varIndex As Integer
        Dim i As Integer
        Dim value As Decimal

        arg = Trim(GetArgument(argstr)).ToUpper
        If arg.Length = 0 Then
            ErrorDisplay("No variable specified")
            Exit Sub
        End If
        If g_StatIndex = 0 Then
            ErrorDisplay("No statistical values")
            Exit Sub
        End If
        ' Slot 0 is the starting candidate, so a single collected value is both the minimum and
        ' the maximum.
        value = g_StatBuffer(0)
        For i = 1 To g_StatIndex - 1
            If g_StatBuffer(i) < value Then
                value = g_StatBuffer(i)
            End If
        Next
        If Op_VarExist(arg, varIndex) Then
            g_Variables(1, varIndex) = value.ToString
        Else
            g_Variables(0, g_VariableIndex) = arg
            g_Variables(1, g_VariableIndex) = value.ToString
            g_VariableIndex += 1
        End If
    End Sub
    Public Sub Op_Statmax(ByVal argstr As String)
        Dim arg As String
        Dim varIndex As Integer
        Dim i As Integer
        Dim value As Decimal

        arg = Trim(GetArgument(argstr)).ToUpper
        If arg.Length = 0 Then
            ErrorDisplay("No variable specified")
            Exit Sub
        End If
        If g_StatIndex = 0 Then
            ErrorDisplay("No statistical values")
            Exit Sub
        End If
        ' The same scan as Min but keeping the larger value, e.g. 3, 8 and 5 give 8.
        value = g_StatBuffer(0)
        For i = 1 To g_StatIndex - 1
            If g_StatBuffer(i) > value Then
                value = g_StatBuffer(i)
            End If
        Next
        If Op_VarExist(arg, varIndex) Then
            g_Variables(1, varIndex) = value.ToString
        Else
            g_Variables(0, g_VariableIndex) = arg
            g_Variables(1, g_VariableIndex) = value.ToString
            g_VariableIndex += 1
        End If
    End Sub
    Public Sub Op_StatSort(ByVal argstr As String)
        Dim rev As New MyReverserClass
        Dim arg As String

        arg = Trim(GetArgument(argstr)).ToUpper
        If arg = "MAX" Then
            ' Only the first g_StatIndex entries are sorted. MAX sorts them ascending with the
            ' default Decimal comparer.
            Array.Sort(g_StatBuffer, 0, g_StatIndex)
        ElseIf arg = "MIN" Then
            ' MIN sorts the same range with the MyReverserClass comparer. Any other argument
            ' leaves the buffer unchanged and reports an error.
            Array.Sort(g_StatBuffer, 0, g_StatIndex, rev)
        Else
            ErrorDisplay("Unknow sorting argument")
        End If
    End Sub

End Class

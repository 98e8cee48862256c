' Turns one script line into an action. DoCommand splits the trimmed line at its first space into
' a command word and an argument string. It matches the word, ignoring case, against the script
' keywords and their aliases, and hands the argument string to the matching Op_ handler. The
' shared field g_SpecialCmd is set to 0 for null or empty input and before every dispatch, and
' only the NEXT branch leaves it at -1 afterwards. A word that matches no keyword is reported as
' an error when cb_NoScript is checked; otherwise the whole original line goes to
' StringToOpenVisa.
Partial Public Class Frm_ScripGPIB
    Inherits System.Windows.Forms.Form

#Region "Command analyzer"

    ''' <summary>
    ''' Parses and executes a single script line. Callers can inspect g_SpecialCmd after it returns,
    ''' except for a blank-only line, which returns before the field is touched.
    ''' </summary>
    Public Sub DoCommand(ByVal cmd_argstr As String)


        Dim command As String = ""
        Dim oneArgstring As String = ""

        ' A Nothing line counts as a no-op, but it still clears g_SpecialCmd so a -1 left by an
        ' earlier NEXT does not survive.
        If (cmd_argstr = Nothing) Then
            g_SpecialCmd = 0
            Exit Sub
        End If

        If (cmd_argstr.Length = 0) Then
            g_SpecialCmd = 0
            Exit Sub
        End If

        ' The appended space is a sentinel: it guarantees the word-scanning loop below meets a
        ' space and stops before index runs past the last character, even when the line is a
        ' single word such as "BEEP".
        Dim cmd_line As String = Trim(cmd_argstr) + " "
        Dim index As Integer


        ' Length 1 means the input was only blanks, leaving just the sentinel space. This exits
        ' without resetting g_SpecialCmd, so the field keeps whatever value it had before.
        If (cmd_line.Length = 1) Then Exit Sub

        index = 0

        ' The first character is copied unconditionally; it is never a space because the line was
        ' trimmed. For "set x 5" the line becomes "set x 5 ", the loop stops at index 3, and
        ' command is "set".
        Do
            command = command & cmd_line(index)
            index += 1
        Loop While (index <= cmd_line.Length And (cmd_line(index) <> " "))

        ' Substring starts at the separating space, and Trim strips it and any extra blanks. In
        ' the example, oneArgstring is "x 5"; for a bare word it is the empty string.
        oneArgstring = Trim(cmd_line.Substring(index))


        ' Cleared before dispatch so that every handler except NEXT reports an ordinary step.
        g_SpecialCmd = 0

        ' ToUpper makes keywords case-insensitive, so "disp", "Disp" and "DISP" all reach Op_Disp.
        ' Symbol aliases such as "+" or "<>" are unaffected.
        Select Case command.ToUpper()
            Case "NOP", "//"
                Op_Nop(oneArgstring)
            Case "DISP"
                Op_Disp(oneArgstring)
            Case "DISPBINARY8", "DISPB8"
                Op_DispBin8(oneArgstring)
            Case "DISPBINARY16", "DISPB16"
                Op_DispBin16(oneArgstring)
            Case "SET"
                Op_Set(oneArgstring)
            Case "ASK"
                Op_Ask(oneArgstring)
            Case "GPIB"
                Op_GPIB(oneArgstring)
            Case "TCPIP", "LAN"
                Op_TCPIP(oneArgstring)
            Case "USB"
                Op_USB(oneArgstring)
            Case "VISA"
                Op_Visa(oneArgstring)
            Case "EXCLUSIVE"
                Op_Exclusive(oneArgstring)
            Case "OUT"
                Op_Out(oneArgstring)
            Case "IN"
                Op_In(oneArgstring)
            Case "BUFFSIZE"
                Op_BuffSize(oneArgstring)
            Case "LOOP"
                Op_Loop(oneArgstring)
            Case "NEXT"
                ' NEXT is the only branch that changes g_SpecialCmd after its handler runs. The -1
                ' is set once Op_Next has returned, so it overrides anything Op_Next left in the
                ' field.
                Op_Next(oneArgstring) : g_SpecialCmd = -1
            Case "WAIT"
                Op_Wait(oneArgstring)

            'Arithmetics
            ' +
            Case "ADD", "+"
                Op_Add(oneArgstring)
            ' -
            Case "SUB", "-"
                Op_Sub(oneArgstring)
            ' *
            Case "MUL", "*"
                Op_Mul(oneArgstring)
            ' /
            Case "DIV", "/"
                Op_Div(oneArgstring)
            Case "MOD", "\"
                Op_Mod(oneArgstring)
            Case "%"
                Op_Percentage(oneArgstring)
            Case "INT"
                Op_Int(oneArgstring)
            Case "RND"
                Op_rnd(oneArgstring)
            Case "RANDOMIZE"
                Op_Randomize(oneArgstring)

                'string op
            Case "&"
                Op_Concat(oneArgstring)

                'system
            Case "JUMP", "GOTO"
                Op_Jump(oneArgstring)
            Case "STOP"
                Op_Stop(oneArgstring)
            Case "SPEED"
                Op_Speed(oneArgstring)
            Case "TRACEEXEC"
                Op_TraceExec(oneArgstring)
            Case "TRACEVISAREAD"
                Op_TraceVisaRead(oneArgstring)
            Case "TRACEVISAWRITE"
                Op_TraceVisaWrite(oneArgstring)
            Case "TRACEROW"
                Op_TraceRow(oneArgstring)
            Case "TRACEALL"
                Op_TraceAll(oneArgstring)
            Case "BEEP"
                ' Op_Beep takes no argument, so any text after BEEP on the line is parsed but
                ' dropped.
                Op_Beep()

            ' boolean 
            Case "=", "EQU"
                Op_Equal(oneArgstring)
            Case "<", "LT"
                Op_Lessthan(oneArgstring)
            Case "GETCOMP"
                Op_GetComp(oneArgstring)
            Case ">", "MT"
                Op_Morethan(oneArgstring)
            Case "<>", "!=", "NOTEQU"
                Op_NotEq(oneArgstring)
            Case "IF"
                Op_IfTrue(oneArgstring)
            Case "IFNOT", "IF!"
                Op_IfNotTrue(oneArgstring)

            'stats
            Case "STATINIT"
                Op_StatInit(oneArgstring)
            Case "STAT+", "STATADD"
                Op_StatAdd(oneArgstring)
            Case "AVERAGE", "AVG"
                Op_Mean(oneArgstring)
            Case "STAT#"
                Op_StatNum(oneArgstring)
            Case "STATMIN"
                Op_Statmin(oneArgstring)
            Case "STATMAX"
                Op_Statmax(oneArgstring)
            Case "STATSORT"
                Op_StatSort(oneArgstring)
            Case "MEDIAN"
                Op_Median(oneArgstring)
            Case "STDDEV"
                Op_StdDev(oneArgstring)
            Case "GETSTAT"
                Op_GetStat(oneArgstring)
            Case "STATBUFFER"
                Op_StatBuffer(oneArgstring)

                'CONVERT
            Case "ICONV"
                Op_iconv(oneArgstring)
            Case "INCUL"
                Op_innum(oneArgstring)

                ' SAVE in a file
            Case "OPENFILENAME"
                Op_OpenFileName(oneArgstring)
            Case "SAVEFILENAME"
                Op_SaveFilename(oneArgstring)

                'String manipulation
            Case "SUBVAL#"
                Op_Subnum(oneArgstring)

                'VISA specific
            Case "DEVCLR"
                Op_DevClr(oneArgstring)
            Case "TMO?"
                Op_TimeOut(oneArgstring)
            Case "VISAERROR"
                Op_VisaError(oneArgstring)

                'Visual
            Case "TIMEOUT"
                Op_TimeOutSet(oneArgstring)

                'logging
            Case "SAVELOG", "SAVELOGG"
                Op_SaveLogg(oneArgstring)

            Case "LOG", "LOGG"
                Op_Logg(oneArgstring)

            Case "CLRLOG", "CLRLOGG"
                Op_ClrLogg(oneArgstring)

            Case "#BYTES"
                Op_NumBytes(oneArgstring)

            Case "#WORDS"
                Op_NumWords(oneArgstring)

            Case "OVERFLOW"
                Op_Overflow(oneArgstring)

            Case "SAVEBUFFER"
                Op_SaveBuffer(oneArgstring)

            Case "*B"
                Op_Break(oneArgstring, True)

            Case "EOL"
                Op_Eol(oneArgstring)

            Case "LOGB8"
                Op_Logb8(oneArgstring)

            Case "LOGB16"
                Op_Logb16(oneArgstring)

            Case "BIT?"
                Op_BitSet(oneArgstring)

            Case "SETB"
                Op_Setb(oneArgstring)

            Case "NOTB8"
                Op_NotB8(oneArgstring)

            Case "NOTB16"
                Op_Not16(oneArgstring)

            Case "ANDB"
                Op_AndB(oneArgstring)

            Case "ORB"
                Op_OrB(oneArgstring)

            Case "XORB"
                Op_XorB(oneArgstring)

            ' Reached for any word that is not a listed keyword or alias, including a bare
            ' instrument query typed as a line.
            Case Else
                If (cb_NoScript.Checked) Then
                    ErrorDisplay("Unknown command")
                Else
                    ' The untrimmed cmd_argstr is passed, not cmd_line. The instrument string
                    ' therefore keeps its original spacing and has no sentinel space added.
                    StringToOpenVisa(cmd_argstr)
                End If
        End Select
    End Sub
#End Region

End Class

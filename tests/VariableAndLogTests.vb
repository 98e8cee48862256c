Imports System.Text.RegularExpressions

Public Class VariableAndLogTests

    <Fact>
    Sub SetJoinsItsPartsAndLogWritesThem()
        Dim form As Frm_ScripGPIB = StartForm()
        ' SET joins its quoted and @-referenced parts, and @a finds A whatever the case; LOGB8
        ' keeps the low 8 bits, so 300 = 256 + 44 prints 00101100, and &H0102 is 258 in 16 bits.
        RunScript(form, "SET A ""x y""", "set b @a ""!""", "LOG ""B="" @B", "LOGB8 300", "SET W &H0102", "LOGB16 W")
        Assert.Equal("x y!", form.Op_Get("B"))
        Assert.Contains(" -> B=x y!", form.tb_Output.Text)
        Assert.Contains("Bin(8): 00101100", form.tb_Output.Text)
        Assert.Contains("Bin(16): 0000000100000010", form.tb_Output.Text)
        form.Close()
    End Sub

    <Fact>
    Sub SaveLogWritesTheLogAndClrLogEmptiesIt()
        Dim form As Frm_ScripGPIB = StartForm()
        Dim file As String = NewTempFile("log.txt")
        form.cb_Execution.Checked = False
        ' The file path goes through variable F to SAVELOG; CLRLOG then empties the output box, so
        ' only the two line remains there.
        RunScript(form, "LOG one", "SET F """ & file & """", "SAVELOG @F", "CLRLOG", "LOG two")
        Assert.Contains(" -> one", IO.File.ReadAllText(file))
        Assert.DoesNotContain("one", form.tb_Output.Text)
        Assert.Contains(" -> two", form.tb_Output.Text)
        form.Close()
    End Sub

    <Fact>
    Sub TraceCommandsSwitchTheLogOptions()
        Dim form As Frm_ScripGPIB = StartForm()
        ' TRACEALL ON sets all four options before two are cleared, while in the second run
        ' TRACEALL OFF clears them before two are set, so both runs end with the same pattern.
        RunScript(form, "TRACEALL ON", "TRACEEXEC OFF", "TRACEVISAREAD OFF")
        Assert.Equal({False, True, True, False}, {form.cb_Execution.Checked, form.cb_TraceRow.Checked, form.cb_GPIBWite.Checked, form.cb_GPIBRead.Checked})
        RunScript(form, "TRACEALL OFF", "TRACEROW ON", "TRACEVISAWRITE ON")
        Assert.Equal({False, True, True, False}, {form.cb_Execution.Checked, form.cb_TraceRow.Checked, form.cb_GPIBWite.Checked, form.cb_GPIBRead.Checked})
        Using dialogs As New Answering
            RunScript(form, "TRACEROW maybe")
            Assert.Equal({"Error on Row: 1" & vbCrLf & vbCrLf & "Invalid argument"}, dialogs.Seen)
        End Using
        form.Close()
    End Sub

    <Fact>
    Sub TimeStampAndClearLoggShapeTheLog()
        Dim form As Frm_ScripGPIB = StartForm()
        RunScript(form, "LOG first")
        ' By default each line starts with two-digit hours, minutes and seconds and three-digit
        ' milliseconds.
        Assert.Matches(New Regex("\d\d:\d\d:\d\d\.\d\d\d :  -> first"), form.tb_Output.Text)
        form.cb_ClearLogg.Checked = False
        form.cb_TimeStamp.Checked = False
        RunScript(form, "LOG second")
        ' Without the time stamp the line starts right after the line break, and with clearing off
        ' the earlier first line stays.
        Assert.Contains(vbCrLf & " -> second", form.tb_Output.Text)
        Assert.Contains("first", form.tb_Output.Text)
        form.cb_ClearLogg.Checked = True
        RunScript(form, "LOG third")
        ' With cb_ClearLogg back on, the run clears the earlier lines.
        Assert.DoesNotContain("first", form.tb_Output.Text)
        form.Close()
    End Sub

End Class

''' <summary>
''' Checks the script editor: line numbers after opening and typing, the Insert menu items, and the
''' run controls after an error.
''' </summary>
Public Class EditorTests

    <Fact>
    Sub TheNumbersCountTheLinesOfAnOpenedScript()
        Dim form As Frm_ScripGPIB = StartForm()
        Dim file As String = NewTempFile("script.txt")
        IO.File.WriteAllLines(file, {"SET A 1", "SET B 2", "SET C 3"})
        Using dialogs As New Answering(AnswerFile(file))
            form.OpenToolStripMenuItem.PerformClick()
        End Using
        Assert.Equal("Script - " & IO.Path.GetFileName(file), form.Label1.Text)
        Assert.Equal(form.tb_Script.Lines.Length, form.tb_LineNumbers.Lines.Length)
        ' WriteAllLines ends the file with a newline, so the box holds a fourth, empty line; only
        ' the first three numbers are compared.
        Assert.Equal({"1", "2", "3"}, form.tb_LineNumbers.Lines.Take(3))
        ' While the user types, the timer keeps the numbers in step.
        form.tb_Script.Text = "SET A 1"
        WaitFor(Function() form.tb_LineNumbers.Lines.Length = 1)
        form.Close()
    End Sub

    <Fact>
    Sub AnInsertItemPutsItsWordAtTheCaret()
        Dim form As Frm_ScripGPIB = StartForm()
        form.tb_Script.Text = "AB"
        form.tb_Script.Select(1, 0)
        form.OutToolStripMenuItem.PerformClick()
        ' With the caret after A, OUT and its space go between A and B.
        Assert.Equal("AOUT B", form.tb_Script.Text)
        form.tb_Script.SelectAll()
        form.BtreakpointBToolStripMenuItem.PerformClick()
        ' With all the text selected, the inserted word replaces it.
        Assert.Equal("*B", form.tb_Script.Text)
        form.Close()
    End Sub

    <Fact>
    Sub AnErrorWithExecutionLoggingOffLeavesTheRunControlsIdle()
        Dim form As Frm_ScripGPIB = StartForm()
        form.cb_Execution.Checked = False
        Using dialogs As New Answering
            RunScript(form, "DIV X 0", "SET Y 1")
            Assert.Equal({"Error on Row: 1" & vbCrLf & vbCrLf & "Divide by Zero"}, dialogs.Seen)
        End Using
        Assert.True(form.btn_Run.Enabled)
        Assert.True(form.btn_Step.Enabled)
        Assert.False(form.btn_Stop.Enabled)
        Assert.False(form.btn_Pause.Enabled)
        Assert.True(form.RunToolStripMenuItem.Enabled)
        ' The error stops the run at row 1, so SET Y 1 never runs and Y stays empty.
        Assert.Equal("", form.Op_Get("Y"))
        form.Close()
    End Sub

End Class

''' <summary>
''' Checks the File and Edit menus: saving the script and the log, starting a new script, and cut,
''' copy and paste in the script box.
''' </summary>
Public Class FileMenuTests

    <Fact>
    Sub SaveScriptAsThenSaveWriteTheScript()
        Dim form As Frm_ScripGPIB = StartForm()
        Dim file As String = NewTempFile("script.txt")
        form.tb_Script.Text = "SET A 1"
        Using dialogs As New Answering(AnswerFile(file))
            form.SaveAsToolStripMenuItem1.PerformClick()
        End Using
        ' Each line is written with a line end, so one line gives its text and a newline.
        Assert.Equal("SET A 1" & Environment.NewLine, IO.File.ReadAllText(file))
        Assert.Equal("Script - " & IO.Path.GetFileName(file), form.Label1.Text)
        form.tb_Script.Text = "SET A 2"
        ' Save goes, with no dialog, to the file that Save As chose.
        form.SaveToolStripMenuItem.PerformClick()
        Assert.Equal("SET A 2" & Environment.NewLine, IO.File.ReadAllText(file))
        form.Close()
    End Sub

    <Fact>
    Sub SaveLoggAsWritesTheLog()
        Dim form As Frm_ScripGPIB = StartForm()
        Dim file As String = NewTempFile("log.txt")
        RunScript(form, "LOG hello")
        Using dialogs As New Answering(AnswerFile(file))
            form.SaveLoggAsToolStripMenuItem.PerformClick()
        End Using
        ' The log file is the output box text with one newline added.
        Assert.Equal(form.tb_Output.Text & Environment.NewLine, IO.File.ReadAllText(file))
        form.Close()
    End Sub

    <Fact>
    Sub NewScriptEmptiesTheScriptAndTheLog()
        Dim form As Frm_ScripGPIB = StartForm()
        RunScript(form, "LOG hello")
        ' A title set beforehand shows that New puts back the untitled name.
        form.Label1.Text = "Script - old.txt"
        form.NewScriptToolStripMenuItem.PerformClick()
        Assert.Equal("", form.tb_Script.Text)
        Assert.Equal("", form.tb_Output.Text)
        Assert.Equal("Script - *untitled*", form.Label1.Text)
        form.Close()
    End Sub

    <Fact>
    Sub EditMenuWorksOnTheScriptBox()
        Dim form As Frm_ScripGPIB = StartForm()
        form.tb_Script.Text = "SET A 1"
        form.SelectAllToolStripMenuItem.PerformClick()
        Assert.Equal("SET A 1", form.tb_Script.SelectedText)
        form.CutToolStripMenuItem.PerformClick()
        Assert.Equal("", form.tb_Script.Text)
        form.PasteToolStripMenuItem.PerformClick()
        ' Cut put the text on the clipboard, so two pastes give it twice.
        form.PasteToolStripMenuItem.PerformClick()
        Assert.Equal("SET A 1SET A 1", form.tb_Script.Text)
        form.tb_Script.Select(0, 3)
        ' Only the first three characters, SET, are copied and then pasted at the end.
        form.CopyToolStripMenuItem.PerformClick()
        form.tb_Script.Select(form.tb_Script.TextLength, 0)
        form.PasteToolStripMenuItem.PerformClick()
        Assert.Equal("SET A 1SET A 1SET", form.tb_Script.Text)
        form.Close()
    End Sub

End Class

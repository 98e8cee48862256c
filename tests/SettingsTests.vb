''' <summary>
''' Checks that settings survive a save and load, a reset to defaults, and an exit followed by a new
''' start. File dialogs are answered by AnswerFile, which types a temporary path and presses the
''' dialog's open or save button.
''' </summary>
Public Class SettingsTests

    <Fact>
    Sub SavedSettingsLoadBack()
        Dim form As Frm_ScripGPIB = StartForm()
        Dim file As String = NewTempFile("settings.txt")
        form.cb_TraceRow.Checked = True
        form.tb_Speed.Text = "25"
        form.cmb_EOL.SelectedIndex = 0
        Using dialogs As New Answering(AnswerFile(file))
            form.SaveSettingsToolStripMenuItem.PerformClick()
        End Using
        ' Each value is changed after the save, so the asserts below can only pass on values that
        ' were loaded back.
        form.cb_TraceRow.Checked = False
        form.tb_Speed.Text = "99"
        form.cmb_EOL.SelectedIndex = 1
        Using dialogs As New Answering(AnswerFile(file))
            form.LoadSettingsToolStripMenuItem.PerformClick()
        End Using
        Assert.True(form.cb_TraceRow.Checked)
        Assert.Equal("25", form.tb_Speed.Text)
        ' Index 0 is LF, as the run below shows.
        Assert.Equal(0, form.cmb_EOL.SelectedIndex)
        ' The loaded sequence is the one sent: LF, which IN takes off again.
        RunScript(form, "GPIB 0 1", "OUT ""x""", "IN X")
        Assert.Equal("x", form.Op_Get("X"))
        form.Close()
    End Sub

    <Fact>
    Sub DefaultsAreTheStartingValuesAndCanBeSaved()
        ' SaveDefaults overwrites default.txt, so its contents are kept here and written back in
        ' Finally even if an assertion fails.
        Dim shipped As String = IO.File.ReadAllText("default.txt")
        Dim form As Frm_ScripGPIB = StartForm()
        Try
            form.cb_Execution.Checked = False
            form.tb_TimeOut.Text = "5"
            ' The reset gives the starting values, such as the execution trace on and a 10000 ms
            ' timeout.
            form.DefaultSettingsToolStripMenuItem.PerformClick()
            Assert.True(form.cb_Execution.Checked)
            Assert.Equal("10000", form.tb_TimeOut.Text)

            form.cb_BlackGreen.Checked = True
            form.SaveDefaultsToolStripMenuItem.PerformClick()
            form.cb_BlackGreen.Checked = False
            form.DefaultSettingsToolStripMenuItem.PerformClick()
            Assert.True(form.cb_BlackGreen.Checked)
        Finally
            IO.File.WriteAllText("default.txt", shipped)
        End Try
        form.Close()
    End Sub

    <Fact>
    Sub ExitSavesTheSettingsThatTheNextStartLoads()
        Dim form As Frm_ScripGPIB = StartForm()
        form.cb_LessCheck.Checked = True
        form.cb_VisaAdr.Text = "GPIB0::3::INSTR"
        form.cmb_EOL.SelectedIndex = 3
        ' Exit writes last.txt and disposes the form.
        form.ExitToolStripMenuItem.PerformClick()
        Assert.True(form.IsDisposed)
        Assert.True(IO.File.Exists("last.txt"))

        ' Launch is used instead of StartForm, because StartForm deletes last.txt before starting.
        Dim nextForm As Frm_ScripGPIB = Launch()
        Assert.True(nextForm.cb_LessCheck.Checked)
        Assert.Equal("GPIB0::3::INSTR", nextForm.cb_VisaAdr.Text)
        Assert.Equal(3, nextForm.cmb_EOL.SelectedIndex)
        nextForm.Close()
    End Sub

End Class

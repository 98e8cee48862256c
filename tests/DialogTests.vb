Public Class DialogTests

    <Fact>
    Sub DispShowsTheJoinedText()
        Dim form As Frm_ScripGPIB = StartForm()
        Using dialogs As New Answering
            RunScript(form, "SET X World", "DISP ""Hello "" @X")
            Assert.Equal({"Hello World"}, dialogs.Seen)
        End Using
        form.Close()
    End Sub

    <Fact>
    Sub AskStoresTheTypedAnswer()
        Dim form As Frm_ScripGPIB = StartForm()
        Using dialogs As New Answering(Sub(dialog)
                                           Dim ask As AskInput = dialog
                                           Assert.Equal("Name?", ask.lbl_Question.Text)
                                           ask.tb_Answer.Text = "Ann"
                                           ask.btn_OK.PerformClick()
                                       End Sub)
            RunScript(form, "ASK N ""Name?""")
        End Using
        Assert.Equal("Ann", form.Op_Get("N"))
        form.Close()
    End Sub

    <Fact>
    Sub AboutShowsTheNameAndVersion()
        Dim form As Frm_ScripGPIB = StartForm()
        Dim shown As String = ""
        Using dialogs As New Answering(Sub(dialog)
                                           Dim about As AboutBox1 = dialog
                                           shown = about.lbl_Product.Text & " " & about.lbl_Version.Text
                                       End Sub)
            form.AboutScriptVisaToolStripMenuItem.PerformClick()
        End Using
        Assert.Equal("ScriptVISA Version " & GetType(Frm_ScripGPIB).Assembly.GetName().Version.ToString, shown)
        form.Close()
    End Sub

    <Fact>
    Sub ViewHelpShowsTheHelpText()
        Dim form As Frm_ScripGPIB = StartForm()
        Dim shown As String = ""
        Using dialogs As New Answering(Sub(dialog)
                                           Dim helpForm As Help = dialog
                                           WaitFor(Function() helpForm.rtb_Help.Text.Contains("Script commands") Or helpForm.rtb_Help.Text.Contains("missinng"))
                                           shown = helpForm.rtb_Help.Text
                                       End Sub)
            form.ViewHelpToolStripMenuItem.PerformClick()
        End Using
        Assert.Contains("SET var text... - set a variable", shown)
        form.Close()
    End Sub

End Class

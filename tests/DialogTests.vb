''' <summary>
''' Checks the dialogs a script or menu opens, reading their controls from the handler that
''' Answering calls with each dialog.
''' </summary>
Public Class DialogTests

    <Fact>
    Sub DispShowsTheJoinedText()
        Dim form As Frm_ScripGPIB = StartForm()
        Using dialogs As New Answering
            RunScript(form, "SET X World", "DISP ""Hello "" @X")
            ' The literal keeps its trailing space, so the parts join with no extra separator.
            Assert.Equal({"Hello World"}, dialogs.Seen)
        End Using
        form.Close()
    End Sub

    <Fact>
    Sub AskStoresTheTypedAnswerWithTheFocusInTheBox()
        Dim form As Frm_ScripGPIB = StartForm()
        Dim focused As New List(Of Boolean)
        Using dialogs As New Answering(Sub(dialog)
                                           Dim ask As AskInput = dialog
                                           ' The answer box must already hold the focus when the
                                           ' dialog appears, for each of the two questions.
                                           focused.Add(ask.tb_Answer.Focused)
                                           ask.tb_Answer.Text = If(ask.lbl_Question.Text = "Name?", "Ann", "Oslo")
                                           ' Return (a WM_KEYDOWN of Enter) in the answer box, as the user answers.
                                           ask.tb_Answer.PreProcessMessage(Message.Create(ask.tb_Answer.Handle, &H100, New IntPtr(Keys.Enter), IntPtr.Zero))
                                       End Sub)
            RunScript(form, "ASK N ""Name?""", "ASK T ""Town?""")
        End Using
        Assert.Equal({"Ann", "Oslo"}, {form.Op_Get("N"), form.Op_Get("T")})
        Assert.Equal({True, True}, focused)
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
        ' The labels give the product name and the word Version with the assembly's version.
        Assert.Equal("ScriptVISA Version " & GetType(Frm_ScripGPIB).Assembly.GetName().Version.ToString, shown)
        form.Close()
    End Sub

    <Fact>
    Sub ViewHelpShowsTheHelpText()
        Dim form As Frm_ScripGPIB = StartForm()
        Dim shown As String = ""
        Using dialogs As New Answering(Sub(dialog)
                                           Dim helpForm As Help = dialog
                                           ' Waiting for either the help content or the not-found
                                           ' message keeps the test from hanging when the file is
                                           ' missing; the assertion below then requires the
                                           ' content.
                                           WaitFor(Function() helpForm.rtb_Help.Text.Contains("Script commands") Or helpForm.rtb_Help.Text.Contains("missinng"))
                                           shown = helpForm.rtb_Help.Text
                                       End Sub)
            ' Started from another folder, as from a shortcut.
            Dim folder As String = Environment.CurrentDirectory
            ' Moving the current directory to the temp folder checks that the help text is not
            ' looked up by a path relative to it.
            Environment.CurrentDirectory = IO.Path.GetTempPath()
            Try
                form.ViewHelpToolStripMenuItem.PerformClick()
            Finally
                ' Finally restores the directory so later tests run from where they started.
                Environment.CurrentDirectory = folder
            End Try
        End Using
        Assert.Contains("SET var text... - set a variable", shown)
        form.Close()
    End Sub

End Class

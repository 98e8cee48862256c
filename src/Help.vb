Public Class Help
    Inherits System.Windows.Forms.Form

    Private Sub Help_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        ' The help file ships in the program folder, whatever the working directory.
        Dim FilePath As String = IO.Path.Combine(IO.Path.GetDirectoryName(GetType(Help).Assembly.Location), "ScripVISA-Help.rtf")
        Try

            rtb_Help.LoadFile(FilePath, RichTextBoxStreamType.RichText)
        Catch ex As Exception
            rtb_Help.Text = "ScripVISA Help file is missinng"
        End Try
    End Sub
End Class

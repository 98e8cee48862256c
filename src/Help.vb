Public Class Help
    Inherits System.Windows.Forms.Form

    Private Sub Help_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        ' A relative path is resolved against the current working directory, not the program
        ' folder.
        Dim FilePath As String = "ScripVISA-Help.rtf"
        Try

            rtb_Help.LoadFile(FilePath, RichTextBoxStreamType.RichText)
        Catch ex As Exception
            rtb_Help.Text = "ScripVISA Help file is missinng"
        End Try
    End Sub
End Class

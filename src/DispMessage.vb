'Displays the message of the script command DISP
''' <summary>
''' Modal viewer for a DISP message: the text read-only, and OK to close.
''' </summary>
Public Class DispMessage
    Inherits System.Windows.Forms.Form

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.Close()
    End Sub

    Sub ShowMessage(ByVal message As String)
        tb_Message.Text = message
        tb_Message.SelectionStart = message.Length
        Me.ShowDialog()
    End Sub
End Class

'Asks the user a question for the script command ASK
Public Class AskInput
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shows the question and returns the typed answer, or "" when the dialog is closed without OK.
    ''' </summary>
    Function AskQuestion(ByVal question As String) As String
        lbl_Question.Text = question
        tb_Answer.Text = ""
        tb_Answer.Select()
        If Me.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Return tb_Answer.Text
        End If
        Return ""
    End Function
End Class

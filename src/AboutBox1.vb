'About dialog: the program's name and version
Public Class AboutBox1
    Inherits System.Windows.Forms.Form

    Private Sub AboutBox1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        lbl_Product.Text = My.Application.Info.ProductName
        lbl_Version.Text = "Version " & My.Application.Info.Version.ToString
    End Sub
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AboutBox1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lbl_Product = New System.Windows.Forms.Label
        Me.lbl_Version = New System.Windows.Forms.Label
        Me.btn_OK = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lbl_Product
        '
        Me.lbl_Product.Location = New System.Drawing.Point(12, 12)
        Me.lbl_Product.Name = "lbl_Product"
        Me.lbl_Product.Size = New System.Drawing.Size(260, 20)
        Me.lbl_Product.TabIndex = 0
        '
        'lbl_Version
        '
        Me.lbl_Version.Location = New System.Drawing.Point(12, 36)
        Me.lbl_Version.Name = "lbl_Version"
        Me.lbl_Version.Size = New System.Drawing.Size(260, 20)
        Me.lbl_Version.TabIndex = 1
        '
        'btn_OK
        '
        Me.btn_OK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btn_OK.Location = New System.Drawing.Point(197, 66)
        Me.btn_OK.Name = "btn_OK"
        Me.btn_OK.Size = New System.Drawing.Size(75, 23)
        Me.btn_OK.TabIndex = 2
        Me.btn_OK.Text = "OK"
        Me.btn_OK.UseVisualStyleBackColor = True
        '
        'AboutBox1
        '
        Me.AcceptButton = Me.btn_OK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(284, 101)
        Me.Controls.Add(Me.btn_OK)
        Me.Controls.Add(Me.lbl_Version)
        Me.Controls.Add(Me.lbl_Product)
        Me.Name = "AboutBox1"
        Me.Text = "About ScriptVISA"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lbl_Product As System.Windows.Forms.Label
    Friend WithEvents lbl_Version As System.Windows.Forms.Label
    Friend WithEvents btn_OK As System.Windows.Forms.Button
End Class

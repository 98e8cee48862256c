<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DispMessage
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
        Me.Button1 = New System.Windows.Forms.Button
        Me.tb_Message = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(321, 178)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 23)
        Me.Button1.TabIndex = 0
        Me.Button1.Text = "OK"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'tb_Message
        '
        Me.tb_Message.Location = New System.Drawing.Point(13, 14)
        Me.tb_Message.Multiline = True
        Me.tb_Message.Name = "tb_Message"
        Me.tb_Message.ReadOnly = True
        Me.tb_Message.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.tb_Message.Size = New System.Drawing.Size(383, 154)
        Me.tb_Message.TabIndex = 1
        '
        'DispMessage
        '
        Me.AcceptButton = Me.Button1
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(409, 213)
        Me.Controls.Add(Me.tb_Message)
        Me.Controls.Add(Me.Button1)
        Me.Name = "DispMessage"
        Me.Text = "Message"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents tb_Message As System.Windows.Forms.TextBox
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AskInput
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
        Me.lbl_Question = New System.Windows.Forms.Label
        Me.tb_Answer = New System.Windows.Forms.TextBox
        Me.btn_OK = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lbl_Question
        '
        Me.lbl_Question.Location = New System.Drawing.Point(12, 9)
        Me.lbl_Question.Name = "lbl_Question"
        Me.lbl_Question.Size = New System.Drawing.Size(360, 40)
        Me.lbl_Question.TabIndex = 0
        '
        'tb_Answer
        '
        Me.tb_Answer.Location = New System.Drawing.Point(12, 52)
        Me.tb_Answer.Name = "tb_Answer"
        Me.tb_Answer.Size = New System.Drawing.Size(360, 20)
        Me.tb_Answer.TabIndex = 1
        '
        'btn_OK
        '
        Me.btn_OK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btn_OK.Location = New System.Drawing.Point(297, 82)
        Me.btn_OK.Name = "btn_OK"
        Me.btn_OK.Size = New System.Drawing.Size(75, 23)
        Me.btn_OK.TabIndex = 2
        Me.btn_OK.Text = "OK"
        Me.btn_OK.UseVisualStyleBackColor = True
        '
        'AskInput
        '
        Me.AcceptButton = Me.btn_OK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(384, 117)
        Me.Controls.Add(Me.btn_OK)
        Me.Controls.Add(Me.tb_Answer)
        Me.Controls.Add(Me.lbl_Question)
        Me.Name = "AskInput"
        Me.Text = "Input"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lbl_Question As System.Windows.Forms.Label
    Friend WithEvents tb_Answer As System.Windows.Forms.TextBox
    Friend WithEvents btn_OK As System.Windows.Forms.Button
End Class

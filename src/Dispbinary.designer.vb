<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Dispbinary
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
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Button1 = New System.Windows.Forms.Button
        Me.tb_Message = New System.Windows.Forms.TextBox
        Me.dbSaveCSV = New System.Windows.Forms.Button
        Me.dbSaveTSV = New System.Windows.Forms.Button
        Me.dbSaveBin = New System.Windows.Forms.Button
        Me.dbPrint = New System.Windows.Forms.Button
        Me.dbSaveText = New System.Windows.Forms.Button
        Me.PrintDialog1 = New System.Windows.Forms.PrintDialog
        Me.SuspendLayout()
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(546, 578)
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
        Me.tb_Message.Size = New System.Drawing.Size(607, 554)
        Me.tb_Message.TabIndex = 1
        '
        'dbSaveCSV
        '
        Me.dbSaveCSV.Enabled = False
        Me.dbSaveCSV.Location = New System.Drawing.Point(431, 578)
        Me.dbSaveCSV.Name = "dbSaveCSV"
        Me.dbSaveCSV.Size = New System.Drawing.Size(100, 23)
        Me.dbSaveCSV.TabIndex = 2
        Me.dbSaveCSV.Text = "Save as CSV..."
        Me.dbSaveCSV.UseVisualStyleBackColor = True
        '
        'dbSaveTSV
        '
        Me.dbSaveTSV.Enabled = False
        Me.dbSaveTSV.Location = New System.Drawing.Point(325, 578)
        Me.dbSaveTSV.Name = "dbSaveTSV"
        Me.dbSaveTSV.Size = New System.Drawing.Size(100, 23)
        Me.dbSaveTSV.TabIndex = 3
        Me.dbSaveTSV.Text = "Save as TSV..."
        Me.dbSaveTSV.UseVisualStyleBackColor = True
        '
        'dbSaveBin
        '
        Me.dbSaveBin.Enabled = False
        Me.dbSaveBin.Location = New System.Drawing.Point(218, 578)
        Me.dbSaveBin.Name = "dbSaveBin"
        Me.dbSaveBin.Size = New System.Drawing.Size(100, 23)
        Me.dbSaveBin.TabIndex = 4
        Me.dbSaveBin.Text = "Save as Binary..."
        Me.dbSaveBin.UseVisualStyleBackColor = True
        '
        'dbPrint
        '
        Me.dbPrint.Location = New System.Drawing.Point(31, 578)
        Me.dbPrint.Name = "dbPrint"
        Me.dbPrint.Size = New System.Drawing.Size(75, 23)
        Me.dbPrint.TabIndex = 5
        Me.dbPrint.Text = "Print..."
        Me.dbPrint.UseVisualStyleBackColor = True
        '
        'dbSaveText
        '
        Me.dbSaveText.Location = New System.Drawing.Point(112, 578)
        Me.dbSaveText.Name = "dbSaveText"
        Me.dbSaveText.Size = New System.Drawing.Size(100, 23)
        Me.dbSaveText.TabIndex = 6
        Me.dbSaveText.Text = "Save As Text..."
        Me.dbSaveText.UseVisualStyleBackColor = True
        '
        'PrintDialog1
        '
        Me.PrintDialog1.UseEXDialog = True
        '
        'Dispbinary
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(633, 613)
        Me.Controls.Add(Me.dbSaveText)
        Me.Controls.Add(Me.dbPrint)
        Me.Controls.Add(Me.dbSaveBin)
        Me.Controls.Add(Me.dbSaveTSV)
        Me.Controls.Add(Me.dbSaveCSV)
        Me.Controls.Add(Me.tb_Message)
        Me.Controls.Add(Me.Button1)
        Me.Name = "Dispbinary"
        Me.Text = "Binary Display"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents tb_Message As System.Windows.Forms.TextBox
    Friend WithEvents dbSaveCSV As System.Windows.Forms.Button
    Friend WithEvents dbSaveTSV As System.Windows.Forms.Button
    Friend WithEvents dbSaveBin As System.Windows.Forms.Button
    Friend WithEvents dbPrint As System.Windows.Forms.Button
    Friend WithEvents dbSaveText As System.Windows.Forms.Button
    Friend WithEvents PrintDialog1 As System.Windows.Forms.PrintDialog
End Class

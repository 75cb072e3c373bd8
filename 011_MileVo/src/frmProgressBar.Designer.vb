<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmProgressBar
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.lblProcessText = New System.Windows.Forms.Label()
        Me.pbMain = New System.Windows.Forms.ProgressBar()
        Me.SuspendLayout()
        '
        'lblProcessText
        '
        Me.lblProcessText.Location = New System.Drawing.Point(12, 9)
        Me.lblProcessText.Name = "lblProcessText"
        Me.lblProcessText.Size = New System.Drawing.Size(360, 20)
        Me.lblProcessText.TabIndex = 0
        Me.lblProcessText.Text = "Processing..."
        '
        'pbMain
        '
        Me.pbMain.Location = New System.Drawing.Point(12, 32)
        Me.pbMain.Maximum = 1000
        Me.pbMain.Name = "pbMain"
        Me.pbMain.Size = New System.Drawing.Size(360, 23)
        Me.pbMain.TabIndex = 1
        '
        'frmProgressBar
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(384, 67)
        Me.ControlBox = False
        Me.Controls.Add(Me.pbMain)
        Me.Controls.Add(Me.lblProcessText)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "frmProgressBar"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "BRASATEC Presentation Pro"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents lblProcessText As System.Windows.Forms.Label
    Friend WithEvents pbMain As System.Windows.Forms.ProgressBar
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmAskToClipShape
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.lblMessage = New System.Windows.Forms.Label()
        Me.chkApplyToAll = New System.Windows.Forms.CheckBox()
        Me.btnYes = New System.Windows.Forms.Button()
        Me.btnNo = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblMessage
        '
        Me.lblMessage.Location = New System.Drawing.Point(12, 9)
        Me.lblMessage.Name = "lblMessage"
        Me.lblMessage.Size = New System.Drawing.Size(360, 60)
        '
        'chkApplyToAll
        '
        Me.chkApplyToAll.Location = New System.Drawing.Point(12, 76)
        Me.chkApplyToAll.Name = "chkApplyToAll"
        Me.chkApplyToAll.Size = New System.Drawing.Size(190, 20)
        Me.chkApplyToAll.TabIndex = 2
        Me.chkApplyToAll.Text = "Apply to all"
        '
        'btnYes
        '
        Me.btnYes.Location = New System.Drawing.Point(216, 74)
        Me.btnYes.Name = "btnYes"
        Me.btnYes.Size = New System.Drawing.Size(75, 23)
        Me.btnYes.TabIndex = 0
        Me.btnYes.Text = "Yes"
        '
        'btnNo
        '
        Me.btnNo.Location = New System.Drawing.Point(297, 74)
        Me.btnNo.Name = "btnNo"
        Me.btnNo.Size = New System.Drawing.Size(75, 23)
        Me.btnNo.TabIndex = 1
        Me.btnNo.Text = "No"
        '
        'frmAskToClipShape
        '
        Me.ClientSize = New System.Drawing.Size(384, 109)
        Me.Controls.Add(Me.lblMessage)
        Me.Controls.Add(Me.chkApplyToAll)
        Me.Controls.Add(Me.btnYes)
        Me.Controls.Add(Me.btnNo)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "frmAskToClipShape"
        Me.Text = "Presentation Professional"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents lblMessage As System.Windows.Forms.Label
    Friend WithEvents chkApplyToAll As System.Windows.Forms.CheckBox
    Friend WithEvents btnYes As System.Windows.Forms.Button
    Friend WithEvents btnNo As System.Windows.Forms.Button
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmDisplayExamples
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.lblExamples = New System.Windows.Forms.Label()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblExamples
        '
        Me.lblExamples.Location = New System.Drawing.Point(12, 9)
        Me.lblExamples.Name = "lblExamples"
        Me.lblExamples.Size = New System.Drawing.Size(400, 120)
        Me.lblExamples.Text = "Waterfall: each task on its own row, dates beside the shape." & vbCrLf & vbCrLf &
            "Gantt: task text in a column left of the timeline, bars on the task's row." & vbCrLf & vbCrLf &
            "Start and finish dates can show left, right, above, below or inside the shape."
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(337, 136)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 23)
        Me.btnClose.TabIndex = 0
        Me.btnClose.Text = "Close"
        '
        'frmDisplayExamples
        '
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(424, 171)
        Me.Controls.Add(Me.lblExamples)
        Me.Controls.Add(Me.btnClose)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "frmDisplayExamples"
        Me.Text = "Display Examples"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents lblExamples As System.Windows.Forms.Label
    Friend WithEvents btnClose As System.Windows.Forms.Button
End Class

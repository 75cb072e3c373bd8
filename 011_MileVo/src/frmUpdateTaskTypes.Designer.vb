<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmUpdateTaskTypes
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmUpdateTaskTypes))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cboTaskTypes = New System.Windows.Forms.ComboBox()
        Me.btnUpdateTaskTypes = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 18)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(86, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "New Task Type:"
        '
        'cboTaskTypes
        '
        Me.cboTaskTypes.FormattingEnabled = True
        Me.cboTaskTypes.Location = New System.Drawing.Point(104, 15)
        Me.cboTaskTypes.Name = "cboTaskTypes"
        Me.cboTaskTypes.Size = New System.Drawing.Size(183, 21)
        Me.cboTaskTypes.TabIndex = 1
        '
        'btnUpdateTaskTypes
        '
        Me.btnUpdateTaskTypes.Location = New System.Drawing.Point(15, 44)
        Me.btnUpdateTaskTypes.Name = "btnUpdateTaskTypes"
        Me.btnUpdateTaskTypes.Size = New System.Drawing.Size(272, 23)
        Me.btnUpdateTaskTypes.TabIndex = 2
        Me.btnUpdateTaskTypes.Text = "Update Selected Shapes' Task Type"
        Me.btnUpdateTaskTypes.UseVisualStyleBackColor = True
        '
        'frmUpdateTaskTypes
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(299, 80)
        Me.Controls.Add(Me.btnUpdateTaskTypes)
        Me.Controls.Add(Me.cboTaskTypes)
        Me.Controls.Add(Me.Label1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmUpdateTaskTypes"
        Me.Text = "Update Task Types"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cboTaskTypes As System.Windows.Forms.ComboBox
    Friend WithEvents btnUpdateTaskTypes As System.Windows.Forms.Button
End Class

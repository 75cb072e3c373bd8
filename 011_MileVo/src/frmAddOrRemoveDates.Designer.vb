<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAddOrRemoveDates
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAddOrRemoveDates))
        Me.Label19 = New System.Windows.Forms.Label()
        Me.cboDisplayDateFormat = New System.Windows.Forms.ComboBox()
        Me.chkFinishDateRight = New System.Windows.Forms.CheckBox()
        Me.chkFinishDateLeft = New System.Windows.Forms.CheckBox()
        Me.chkStartDateLeft = New System.Windows.Forms.CheckBox()
        Me.chkStartDateRight = New System.Windows.Forms.CheckBox()
        Me.btnAddDates = New System.Windows.Forms.Button()
        Me.btnRemoveDates = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(12, 72)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(65, 13)
        Me.Label19.TabIndex = 51
        Me.Label19.Text = "Date format:"
        '
        'cboDisplayDateFormat
        '
        Me.cboDisplayDateFormat.FormattingEnabled = True
        Me.cboDisplayDateFormat.Location = New System.Drawing.Point(83, 69)
        Me.cboDisplayDateFormat.Name = "cboDisplayDateFormat"
        Me.cboDisplayDateFormat.Size = New System.Drawing.Size(119, 21)
        Me.cboDisplayDateFormat.TabIndex = 50
        '
        'chkFinishDateRight
        '
        Me.chkFinishDateRight.Location = New System.Drawing.Point(112, 42)
        Me.chkFinishDateRight.Name = "chkFinishDateRight"
        Me.chkFinishDateRight.Size = New System.Drawing.Size(108, 17)
        Me.chkFinishDateRight.TabIndex = 47
        Me.chkFinishDateRight.Text = "Add finish right"
        Me.chkFinishDateRight.UseVisualStyleBackColor = True
        '
        'chkFinishDateLeft
        '
        Me.chkFinishDateLeft.Location = New System.Drawing.Point(12, 42)
        Me.chkFinishDateLeft.Name = "chkFinishDateLeft"
        Me.chkFinishDateLeft.Size = New System.Drawing.Size(98, 17)
        Me.chkFinishDateLeft.TabIndex = 49
        Me.chkFinishDateLeft.Text = "Add finish left"
        Me.chkFinishDateLeft.UseVisualStyleBackColor = True
        '
        'chkStartDateLeft
        '
        Me.chkStartDateLeft.Location = New System.Drawing.Point(12, 12)
        Me.chkStartDateLeft.Name = "chkStartDateLeft"
        Me.chkStartDateLeft.Size = New System.Drawing.Size(98, 17)
        Me.chkStartDateLeft.TabIndex = 46
        Me.chkStartDateLeft.Text = "Add start left"
        Me.chkStartDateLeft.UseVisualStyleBackColor = True
        '
        'chkStartDateRight
        '
        Me.chkStartDateRight.Location = New System.Drawing.Point(112, 12)
        Me.chkStartDateRight.Name = "chkStartDateRight"
        Me.chkStartDateRight.Size = New System.Drawing.Size(108, 17)
        Me.chkStartDateRight.TabIndex = 48
        Me.chkStartDateRight.Text = "Add start right"
        Me.chkStartDateRight.UseVisualStyleBackColor = True
        '
        'btnAddDates
        '
        Me.btnAddDates.Location = New System.Drawing.Point(15, 101)
        Me.btnAddDates.Name = "btnAddDates"
        Me.btnAddDates.Size = New System.Drawing.Size(194, 23)
        Me.btnAddDates.TabIndex = 52
        Me.btnAddDates.Text = "Add Dates to Selected Shapes"
        Me.btnAddDates.UseVisualStyleBackColor = True
        '
        'btnRemoveDates
        '
        Me.btnRemoveDates.Location = New System.Drawing.Point(15, 130)
        Me.btnRemoveDates.Name = "btnRemoveDates"
        Me.btnRemoveDates.Size = New System.Drawing.Size(194, 23)
        Me.btnRemoveDates.TabIndex = 53
        Me.btnRemoveDates.Text = "Remove Dates from Selected Shps"
        Me.btnRemoveDates.UseVisualStyleBackColor = True
        '
        'frmAddOrRemoveDates
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(221, 160)
        Me.Controls.Add(Me.btnRemoveDates)
        Me.Controls.Add(Me.btnAddDates)
        Me.Controls.Add(Me.Label19)
        Me.Controls.Add(Me.cboDisplayDateFormat)
        Me.Controls.Add(Me.chkFinishDateRight)
        Me.Controls.Add(Me.chkFinishDateLeft)
        Me.Controls.Add(Me.chkStartDateLeft)
        Me.Controls.Add(Me.chkStartDateRight)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAddOrRemoveDates"
        Me.Text = "Add or Remove Dates"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label19 As Windows.Forms.Label
    Friend WithEvents cboDisplayDateFormat As Windows.Forms.ComboBox
    Friend WithEvents chkFinishDateRight As Windows.Forms.CheckBox
    Friend WithEvents chkFinishDateLeft As Windows.Forms.CheckBox
    Friend WithEvents chkStartDateLeft As Windows.Forms.CheckBox
    Friend WithEvents chkStartDateRight As Windows.Forms.CheckBox
    Friend WithEvents btnAddDates As Windows.Forms.Button
    Friend WithEvents btnRemoveDates As Windows.Forms.Button
End Class

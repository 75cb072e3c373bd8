<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAddOrUpdateStatusDate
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAddOrUpdateStatusDate))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.dtStatusDate = New System.Windows.Forms.DateTimePicker()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cboStatusLineStyle = New System.Windows.Forms.ComboBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.btnAddStatusDateLine = New System.Windows.Forms.Button()
        Me.numLineWidth = New System.Windows.Forms.NumericUpDown()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.ElementHost1 = New System.Windows.Forms.Integration.ElementHost()
        Me.cpStatusLineColor = New CyraVik.WPF.Extended.LanviZo()
        CType(Me.numLineWidth, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(20, 20)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(64, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Status date:"
        '
        'dtStatusDate
        '
        Me.dtStatusDate.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtStatusDate.Location = New System.Drawing.Point(101, 17)
        Me.dtStatusDate.Name = "dtStatusDate"
        Me.dtStatusDate.Size = New System.Drawing.Size(148, 20)
        Me.dtStatusDate.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(20, 50)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(54, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Line style:"
        '
        'cboStatusLineStyle
        '
        Me.cboStatusLineStyle.FormattingEnabled = True
        Me.cboStatusLineStyle.Items.AddRange(New Object() {"Dashed", "Dotted", "Solid"})
        Me.cboStatusLineStyle.Location = New System.Drawing.Point(144, 47)
        Me.cboStatusLineStyle.Name = "cboStatusLineStyle"
        Me.cboStatusLineStyle.Size = New System.Drawing.Size(105, 21)
        Me.cboStatusLineStyle.TabIndex = 3
        Me.cboStatusLineStyle.Text = "Dashed"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(20, 110)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(57, 13)
        Me.Label12.TabIndex = 7
        Me.Label12.Text = "Line Color:"
        '
        'btnAddStatusDateLine
        '
        Me.btnAddStatusDateLine.Location = New System.Drawing.Point(23, 140)
        Me.btnAddStatusDateLine.Name = "btnAddStatusDateLine"
        Me.btnAddStatusDateLine.Size = New System.Drawing.Size(226, 35)
        Me.btnAddStatusDateLine.TabIndex = 10
        Me.btnAddStatusDateLine.Text = "Add Status Date Line"
        Me.btnAddStatusDateLine.UseVisualStyleBackColor = True
        '
        'numLineWidth
        '
        Me.numLineWidth.DecimalPlaces = 2
        Me.numLineWidth.Increment = New Decimal(New Integer() {25, 0, 0, 131072})
        Me.numLineWidth.Location = New System.Drawing.Point(144, 78)
        Me.numLineWidth.Maximum = New Decimal(New Integer() {6, 0, 0, 0})
        Me.numLineWidth.Minimum = New Decimal(New Integer() {25, 0, 0, 131072})
        Me.numLineWidth.Name = "numLineWidth"
        Me.numLineWidth.Size = New System.Drawing.Size(105, 20)
        Me.numLineWidth.TabIndex = 54
        Me.numLineWidth.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label38
        '
        Me.Label38.Location = New System.Drawing.Point(20, 80)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(99, 18)
        Me.Label38.TabIndex = 53
        Me.Label38.Text = "Line width:"
        '
        'ElementHost1
        '
        Me.ElementHost1.Location = New System.Drawing.Point(144, 106)
        Me.ElementHost1.Name = "ElementHost1"
        Me.ElementHost1.Size = New System.Drawing.Size(105, 22)
        Me.ElementHost1.TabIndex = 55
        Me.ElementHost1.Text = "ElementHost1"
        Me.ElementHost1.Child = Me.cpStatusLineColor
        '
        'frmAddOrUpdateStatusDate
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ClientSize = New System.Drawing.Size(264, 186)
        Me.Controls.Add(Me.ElementHost1)
        Me.Controls.Add(Me.numLineWidth)
        Me.Controls.Add(Me.Label38)
        Me.Controls.Add(Me.btnAddStatusDateLine)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.cboStatusLineStyle)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.dtStatusDate)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAddOrUpdateStatusDate"
        Me.Text = "Add Status Date Line"
        CType(Me.numLineWidth, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As Windows.Forms.Label
    Friend WithEvents dtStatusDate As Windows.Forms.DateTimePicker
    Friend WithEvents Label2 As Windows.Forms.Label
    Friend WithEvents cboStatusLineStyle As Windows.Forms.ComboBox
    Friend WithEvents Label12 As Windows.Forms.Label
    Friend WithEvents btnAddStatusDateLine As Windows.Forms.Button
    Friend WithEvents numLineWidth As Windows.Forms.NumericUpDown
    Friend WithEvents Label38 As Windows.Forms.Label
    Friend WithEvents ElementHost1 As Windows.Forms.Integration.ElementHost
    Friend cpStatusLineColor As CyraVik.WPF.Extended.LanviZo
End Class

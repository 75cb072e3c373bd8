<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAdvancedTaskOptions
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAdvancedTaskOptions))
        Me.tabRefDates = New System.Windows.Forms.TabPage()
        Me.grpRefTask = New System.Windows.Forms.GroupBox()
        Me.ElementHost2 = New System.Windows.Forms.Integration.ElementHost()
        Me.cpRefTaskColor = New CyraVik.WPF.Extended.LanviZo()
        Me.numUpDownRefTaskRelSize = New System.Windows.Forms.NumericUpDown()
        Me.cboRefTaskTextAlignment = New System.Windows.Forms.ComboBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.txtRefTaskText = New System.Windows.Forms.TextBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.cboRefTaskShapeStyle = New System.Windows.Forms.ComboBox()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.chkAddRefTask = New System.Windows.Forms.CheckBox()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.dtRefTaskFinish = New System.Windows.Forms.DateTimePicker()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.dtRefTaskStart = New System.Windows.Forms.DateTimePicker()
        Me.grpRefMS = New System.Windows.Forms.GroupBox()
        Me.ElementHost3 = New System.Windows.Forms.Integration.ElementHost()
        Me.cpRefMSColor = New CyraVik.WPF.Extended.LanviZo()
        Me.numUpDownRefMSRelSize = New System.Windows.Forms.NumericUpDown()
        Me.cboRefMSTextAlignment = New System.Windows.Forms.ComboBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.chkAddRefMSConnectingLine = New System.Windows.Forms.CheckBox()
        Me.txtRefMSText = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cboRefMSShapeStyle = New System.Windows.Forms.ComboBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.chkAddRefMilestone = New System.Windows.Forms.CheckBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.dtRefMSDate = New System.Windows.Forms.DateTimePicker()
        Me.tabProgressBar = New System.Windows.Forms.TabPage()
        Me.ElementHost1 = New System.Windows.Forms.Integration.ElementHost()
        Me.cpProgressBarColor = New CyraVik.WPF.Extended.LanviZo()
        Me.cboPctCompleteTextAlignment = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cboProgressBarPosition = New System.Windows.Forms.ComboBox()
        Me.chkAddProgressBar = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.chkAutoCalcPctComplete = New System.Windows.Forms.CheckBox()
        Me.numUpDownPctComplete = New System.Windows.Forms.NumericUpDown()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.tabAdvOptions = New System.Windows.Forms.TabControl()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.tabRefDates.SuspendLayout()
        Me.grpRefTask.SuspendLayout()
        CType(Me.numUpDownRefTaskRelSize, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpRefMS.SuspendLayout()
        CType(Me.numUpDownRefMSRelSize, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabProgressBar.SuspendLayout()
        CType(Me.numUpDownPctComplete, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabAdvOptions.SuspendLayout()
        Me.SuspendLayout()
        '
        'tabRefDates
        '
        Me.tabRefDates.Controls.Add(Me.grpRefTask)
        Me.tabRefDates.Controls.Add(Me.grpRefMS)
        Me.tabRefDates.Location = New System.Drawing.Point(4, 22)
        Me.tabRefDates.Name = "tabRefDates"
        Me.tabRefDates.Size = New System.Drawing.Size(538, 265)
        Me.tabRefDates.TabIndex = 3
        Me.tabRefDates.Text = "Reference Dates"
        Me.tabRefDates.UseVisualStyleBackColor = True
        '
        'grpRefTask
        '
        Me.grpRefTask.Controls.Add(Me.ElementHost2)
        Me.grpRefTask.Controls.Add(Me.numUpDownRefTaskRelSize)
        Me.grpRefTask.Controls.Add(Me.cboRefTaskTextAlignment)
        Me.grpRefTask.Controls.Add(Me.Label18)
        Me.grpRefTask.Controls.Add(Me.Label19)
        Me.grpRefTask.Controls.Add(Me.txtRefTaskText)
        Me.grpRefTask.Controls.Add(Me.Label20)
        Me.grpRefTask.Controls.Add(Me.Label21)
        Me.grpRefTask.Controls.Add(Me.cboRefTaskShapeStyle)
        Me.grpRefTask.Controls.Add(Me.Label23)
        Me.grpRefTask.Controls.Add(Me.chkAddRefTask)
        Me.grpRefTask.Controls.Add(Me.Label24)
        Me.grpRefTask.Controls.Add(Me.dtRefTaskFinish)
        Me.grpRefTask.Controls.Add(Me.Label25)
        Me.grpRefTask.Controls.Add(Me.dtRefTaskStart)
        Me.grpRefTask.Location = New System.Drawing.Point(6, 3)
        Me.grpRefTask.Name = "grpRefTask"
        Me.grpRefTask.Size = New System.Drawing.Size(257, 260)
        Me.grpRefTask.TabIndex = 96
        Me.grpRefTask.TabStop = False
        Me.grpRefTask.Text = "Add Task Reference Shape"
        '
        'ElementHost2
        '
        Me.ElementHost2.Location = New System.Drawing.Point(110, 170)
        Me.ElementHost2.Name = "ElementHost2"
        Me.ElementHost2.Size = New System.Drawing.Size(135, 22)
        Me.ElementHost2.TabIndex = 117
        Me.ElementHost2.Text = "ElementHost2"
        Me.ElementHost2.Child = Me.cpRefTaskColor
        '
        'numUpDownRefTaskRelSize
        '
        Me.numUpDownRefTaskRelSize.Location = New System.Drawing.Point(110, 143)
        Me.numUpDownRefTaskRelSize.Minimum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.numUpDownRefTaskRelSize.Name = "numUpDownRefTaskRelSize"
        Me.numUpDownRefTaskRelSize.Size = New System.Drawing.Size(135, 20)
        Me.numUpDownRefTaskRelSize.TabIndex = 116
        Me.numUpDownRefTaskRelSize.Value = New Decimal(New Integer() {30, 0, 0, 0})
        '
        'cboRefTaskTextAlignment
        '
        Me.cboRefTaskTextAlignment.FormattingEnabled = True
        Me.cboRefTaskTextAlignment.Items.AddRange(New Object() {"Auto", "Center", "Left", "Right", "Top", "Bottom"})
        Me.cboRefTaskTextAlignment.Location = New System.Drawing.Point(110, 232)
        Me.cboRefTaskTextAlignment.Name = "cboRefTaskTextAlignment"
        Me.cboRefTaskTextAlignment.Size = New System.Drawing.Size(135, 21)
        Me.cboRefTaskTextAlignment.TabIndex = 115
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(14, 235)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(79, 13)
        Me.Label18.TabIndex = 114
        Me.Label18.Text = "Text alignment:"
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(14, 145)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(87, 13)
        Me.Label19.TabIndex = 112
        Me.Label19.Text = "Relative size (%):"
        '
        'txtRefTaskText
        '
        Me.txtRefTaskText.Location = New System.Drawing.Point(110, 201)
        Me.txtRefTaskText.Name = "txtRefTaskText"
        Me.txtRefTaskText.Size = New System.Drawing.Size(135, 20)
        Me.txtRefTaskText.TabIndex = 111
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(14, 205)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(80, 13)
        Me.Label20.TabIndex = 110
        Me.Label20.Text = "Reference text:"
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(14, 115)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(65, 13)
        Me.Label21.TabIndex = 109
        Me.Label21.Text = "Shape style:"
        '
        'cboRefTaskShapeStyle
        '
        Me.cboRefTaskShapeStyle.FormattingEnabled = True
        Me.cboRefTaskShapeStyle.Items.AddRange(New Object() {"Rectangle", "Rounded Rectangle"})
        Me.cboRefTaskShapeStyle.Location = New System.Drawing.Point(110, 112)
        Me.cboRefTaskShapeStyle.Name = "cboRefTaskShapeStyle"
        Me.cboRefTaskShapeStyle.Size = New System.Drawing.Size(135, 21)
        Me.cboRefTaskShapeStyle.TabIndex = 108
        Me.cboRefTaskShapeStyle.Text = "Rectangle"
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(14, 175)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(67, 13)
        Me.Label23.TabIndex = 105
        Me.Label23.Text = "Shape color:"
        '
        'chkAddRefTask
        '
        Me.chkAddRefTask.AutoSize = True
        Me.chkAddRefTask.Location = New System.Drawing.Point(17, 25)
        Me.chkAddRefTask.Name = "chkAddRefTask"
        Me.chkAddRefTask.Size = New System.Drawing.Size(213, 17)
        Me.chkAddRefTask.TabIndex = 104
        Me.chkAddRefTask.Text = "Add shape to represent reference dates"
        Me.chkAddRefTask.UseVisualStyleBackColor = True
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.BackColor = System.Drawing.Color.Transparent
        Me.Label24.Location = New System.Drawing.Point(14, 85)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(87, 13)
        Me.Label24.TabIndex = 103
        Me.Label24.Text = "Reference finish:"
        '
        'dtRefTaskFinish
        '
        Me.dtRefTaskFinish.AllowDrop = True
        Me.dtRefTaskFinish.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtRefTaskFinish.Location = New System.Drawing.Point(110, 84)
        Me.dtRefTaskFinish.Name = "dtRefTaskFinish"
        Me.dtRefTaskFinish.Size = New System.Drawing.Size(135, 20)
        Me.dtRefTaskFinish.TabIndex = 102
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.BackColor = System.Drawing.Color.Transparent
        Me.Label25.Location = New System.Drawing.Point(14, 55)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(83, 13)
        Me.Label25.TabIndex = 101
        Me.Label25.Text = "Reference start:"
        '
        'dtRefTaskStart
        '
        Me.dtRefTaskStart.AllowDrop = True
        Me.dtRefTaskStart.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtRefTaskStart.Location = New System.Drawing.Point(110, 53)
        Me.dtRefTaskStart.Name = "dtRefTaskStart"
        Me.dtRefTaskStart.Size = New System.Drawing.Size(135, 20)
        Me.dtRefTaskStart.TabIndex = 100
        '
        'grpRefMS
        '
        Me.grpRefMS.Controls.Add(Me.ElementHost3)
        Me.grpRefMS.Controls.Add(Me.numUpDownRefMSRelSize)
        Me.grpRefMS.Controls.Add(Me.cboRefMSTextAlignment)
        Me.grpRefMS.Controls.Add(Me.Label16)
        Me.grpRefMS.Controls.Add(Me.chkAddRefMSConnectingLine)
        Me.grpRefMS.Controls.Add(Me.txtRefMSText)
        Me.grpRefMS.Controls.Add(Me.Label8)
        Me.grpRefMS.Controls.Add(Me.Label3)
        Me.grpRefMS.Controls.Add(Me.Label4)
        Me.grpRefMS.Controls.Add(Me.cboRefMSShapeStyle)
        Me.grpRefMS.Controls.Add(Me.Label6)
        Me.grpRefMS.Controls.Add(Me.chkAddRefMilestone)
        Me.grpRefMS.Controls.Add(Me.Label7)
        Me.grpRefMS.Controls.Add(Me.dtRefMSDate)
        Me.grpRefMS.Location = New System.Drawing.Point(269, 3)
        Me.grpRefMS.Name = "grpRefMS"
        Me.grpRefMS.Size = New System.Drawing.Size(259, 260)
        Me.grpRefMS.TabIndex = 4
        Me.grpRefMS.TabStop = False
        Me.grpRefMS.Text = "Add Milestone Reference Shape"
        '
        'ElementHost3
        '
        Me.ElementHost3.Location = New System.Drawing.Point(110, 141)
        Me.ElementHost3.Name = "ElementHost3"
        Me.ElementHost3.Size = New System.Drawing.Size(135, 22)
        Me.ElementHost3.TabIndex = 118
        Me.ElementHost3.Text = "ElementHost3"
        Me.ElementHost3.Child = Me.cpRefMSColor
        '
        'numUpDownRefMSRelSize
        '
        Me.numUpDownRefMSRelSize.Location = New System.Drawing.Point(110, 113)
        Me.numUpDownRefMSRelSize.Minimum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.numUpDownRefMSRelSize.Name = "numUpDownRefMSRelSize"
        Me.numUpDownRefMSRelSize.Size = New System.Drawing.Size(135, 20)
        Me.numUpDownRefMSRelSize.TabIndex = 117
        Me.numUpDownRefMSRelSize.Value = New Decimal(New Integer() {30, 0, 0, 0})
        '
        'cboRefMSTextAlignment
        '
        Me.cboRefMSTextAlignment.FormattingEnabled = True
        Me.cboRefMSTextAlignment.Items.AddRange(New Object() {"Auto", "Center", "Left", "Right", "Top", "Bottom"})
        Me.cboRefMSTextAlignment.Location = New System.Drawing.Point(110, 202)
        Me.cboRefMSTextAlignment.Name = "cboRefMSTextAlignment"
        Me.cboRefMSTextAlignment.Size = New System.Drawing.Size(135, 21)
        Me.cboRefMSTextAlignment.TabIndex = 97
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(14, 205)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(79, 13)
        Me.Label16.TabIndex = 96
        Me.Label16.Text = "Text alignment:"
        '
        'chkAddRefMSConnectingLine
        '
        Me.chkAddRefMSConnectingLine.AutoSize = True
        Me.chkAddRefMSConnectingLine.Location = New System.Drawing.Point(17, 235)
        Me.chkAddRefMSConnectingLine.Name = "chkAddRefMSConnectingLine"
        Me.chkAddRefMSConnectingLine.Size = New System.Drawing.Size(189, 17)
        Me.chkAddRefMSConnectingLine.TabIndex = 95
        Me.chkAddRefMSConnectingLine.Text = "Add connecting line to main shape"
        Me.chkAddRefMSConnectingLine.UseVisualStyleBackColor = True
        '
        'txtRefMSText
        '
        Me.txtRefMSText.Location = New System.Drawing.Point(110, 172)
        Me.txtRefMSText.Name = "txtRefMSText"
        Me.txtRefMSText.Size = New System.Drawing.Size(135, 20)
        Me.txtRefMSText.TabIndex = 81
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(14, 115)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(87, 13)
        Me.Label8.TabIndex = 93
        Me.Label8.Text = "Relative size (%):"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(14, 175)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(80, 13)
        Me.Label3.TabIndex = 91
        Me.Label3.Text = "Reference text:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(14, 85)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(65, 13)
        Me.Label4.TabIndex = 90
        Me.Label4.Text = "Shape style:"
        '
        'cboRefMSShapeStyle
        '
        Me.cboRefMSShapeStyle.FormattingEnabled = True
        Me.cboRefMSShapeStyle.Items.AddRange(New Object() {"Diamond", "Star", "Up Triangle", "Down Triangle", "Circle", "Up Arrow", "Down Arrow"})
        Me.cboRefMSShapeStyle.Location = New System.Drawing.Point(110, 82)
        Me.cboRefMSShapeStyle.Name = "cboRefMSShapeStyle"
        Me.cboRefMSShapeStyle.Size = New System.Drawing.Size(135, 21)
        Me.cboRefMSShapeStyle.TabIndex = 89
        Me.cboRefMSShapeStyle.Text = "Diamond"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(14, 145)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(67, 13)
        Me.Label6.TabIndex = 86
        Me.Label6.Text = "Shape color:"
        '
        'chkAddRefMilestone
        '
        Me.chkAddRefMilestone.AutoSize = True
        Me.chkAddRefMilestone.Location = New System.Drawing.Point(17, 25)
        Me.chkAddRefMilestone.Name = "chkAddRefMilestone"
        Me.chkAddRefMilestone.Size = New System.Drawing.Size(238, 17)
        Me.chkAddRefMilestone.TabIndex = 85
        Me.chkAddRefMilestone.Text = "Add shape to represent single reference date"
        Me.chkAddRefMilestone.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.BackColor = System.Drawing.Color.Transparent
        Me.Label7.Location = New System.Drawing.Point(14, 55)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(84, 13)
        Me.Label7.TabIndex = 84
        Me.Label7.Text = "Reference date:"
        '
        'dtRefMSDate
        '
        Me.dtRefMSDate.AllowDrop = True
        Me.dtRefMSDate.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtRefMSDate.Location = New System.Drawing.Point(110, 52)
        Me.dtRefMSDate.Name = "dtRefMSDate"
        Me.dtRefMSDate.Size = New System.Drawing.Size(135, 20)
        Me.dtRefMSDate.TabIndex = 83
        '
        'tabProgressBar
        '
        Me.tabProgressBar.Controls.Add(Me.ElementHost1)
        Me.tabProgressBar.Controls.Add(Me.cboPctCompleteTextAlignment)
        Me.tabProgressBar.Controls.Add(Me.Label2)
        Me.tabProgressBar.Controls.Add(Me.cboProgressBarPosition)
        Me.tabProgressBar.Controls.Add(Me.chkAddProgressBar)
        Me.tabProgressBar.Controls.Add(Me.Label1)
        Me.tabProgressBar.Controls.Add(Me.Label27)
        Me.tabProgressBar.Controls.Add(Me.chkAutoCalcPctComplete)
        Me.tabProgressBar.Controls.Add(Me.numUpDownPctComplete)
        Me.tabProgressBar.Controls.Add(Me.Label26)
        Me.tabProgressBar.Location = New System.Drawing.Point(4, 22)
        Me.tabProgressBar.Name = "tabProgressBar"
        Me.tabProgressBar.Padding = New System.Windows.Forms.Padding(3)
        Me.tabProgressBar.Size = New System.Drawing.Size(538, 265)
        Me.tabProgressBar.TabIndex = 0
        Me.tabProgressBar.Text = "Progress Bar"
        Me.tabProgressBar.UseVisualStyleBackColor = True
        '
        'ElementHost1
        '
        Me.ElementHost1.Location = New System.Drawing.Point(126, 39)
        Me.ElementHost1.Name = "ElementHost1"
        Me.ElementHost1.Size = New System.Drawing.Size(121, 22)
        Me.ElementHost1.TabIndex = 71
        Me.ElementHost1.Text = "ElementHost1"
        Me.ElementHost1.Child = Me.cpProgressBarColor
        '
        'cboPctCompleteTextAlignment
        '
        Me.cboPctCompleteTextAlignment.Enabled = False
        Me.cboPctCompleteTextAlignment.FormattingEnabled = True
        Me.cboPctCompleteTextAlignment.Items.AddRange(New Object() {"None", "Auto", "Left", "Right", "Top", "Bottom"})
        Me.cboPctCompleteTextAlignment.Location = New System.Drawing.Point(126, 118)
        Me.cboPctCompleteTextAlignment.Name = "cboPctCompleteTextAlignment"
        Me.cboPctCompleteTextAlignment.Size = New System.Drawing.Size(121, 21)
        Me.cboPctCompleteTextAlignment.TabIndex = 70
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 121)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(106, 13)
        Me.Label2.TabIndex = 69
        Me.Label2.Text = "Percent text position:"
        '
        'cboProgressBarPosition
        '
        Me.cboProgressBarPosition.Enabled = False
        Me.cboProgressBarPosition.FormattingEnabled = True
        Me.cboProgressBarPosition.Location = New System.Drawing.Point(126, 77)
        Me.cboProgressBarPosition.Name = "cboProgressBarPosition"
        Me.cboProgressBarPosition.Size = New System.Drawing.Size(121, 21)
        Me.cboProgressBarPosition.TabIndex = 68
        '
        'chkAddProgressBar
        '
        Me.chkAddProgressBar.AutoSize = True
        Me.chkAddProgressBar.Location = New System.Drawing.Point(15, 10)
        Me.chkAddProgressBar.Name = "chkAddProgressBar"
        Me.chkAddProgressBar.Size = New System.Drawing.Size(141, 17)
        Me.chkAddProgressBar.TabIndex = 0
        Me.chkAddProgressBar.Text = "Add progress bar to task"
        Me.chkAddProgressBar.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 80)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(108, 13)
        Me.Label1.TabIndex = 67
        Me.Label1.Text = "Progress bar position:"
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.Location = New System.Drawing.Point(12, 43)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(95, 13)
        Me.Label27.TabIndex = 59
        Me.Label27.Text = "Progress bar color:"
        '
        'chkAutoCalcPctComplete
        '
        Me.chkAutoCalcPctComplete.Enabled = False
        Me.chkAutoCalcPctComplete.Location = New System.Drawing.Point(15, 153)
        Me.chkAutoCalcPctComplete.Name = "chkAutoCalcPctComplete"
        Me.chkAutoCalcPctComplete.Size = New System.Drawing.Size(486, 34)
        Me.chkAutoCalcPctComplete.TabIndex = 64
        Me.chkAutoCalcPctComplete.Text = "Base % complete on the amount of time that has passed since the task " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "start date to the status date"
        Me.chkAutoCalcPctComplete.UseVisualStyleBackColor = True
        '
        'numUpDownPctComplete
        '
        Me.numUpDownPctComplete.Enabled = False
        Me.numUpDownPctComplete.Location = New System.Drawing.Point(126, 198)
        Me.numUpDownPctComplete.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numUpDownPctComplete.Name = "numUpDownPctComplete"
        Me.numUpDownPctComplete.Size = New System.Drawing.Size(49, 20)
        Me.numUpDownPctComplete.TabIndex = 63
        Me.numUpDownPctComplete.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.BackColor = System.Drawing.Color.Transparent
        Me.Label26.Location = New System.Drawing.Point(12, 200)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(91, 13)
        Me.Label26.TabIndex = 62
        Me.Label26.Text = "Task % complete:"
        '
        'tabAdvOptions
        '
        Me.tabAdvOptions.Controls.Add(Me.tabProgressBar)
        Me.tabAdvOptions.Controls.Add(Me.tabRefDates)
        Me.tabAdvOptions.Location = New System.Drawing.Point(2, 3)
        Me.tabAdvOptions.Name = "tabAdvOptions"
        Me.tabAdvOptions.SelectedIndex = 0
        Me.tabAdvOptions.Size = New System.Drawing.Size(546, 291)
        Me.tabAdvOptions.TabIndex = 2
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(6, 300)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 3
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'frmAdvancedTaskOptions
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(555, 331)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.tabAdvOptions)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAdvancedTaskOptions"
        Me.Text = "Advanced Task Options"
        Me.tabRefDates.ResumeLayout(False)
        Me.grpRefTask.ResumeLayout(False)
        Me.grpRefTask.PerformLayout()
        CType(Me.numUpDownRefTaskRelSize, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpRefMS.ResumeLayout(False)
        Me.grpRefMS.PerformLayout()
        CType(Me.numUpDownRefMSRelSize, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabProgressBar.ResumeLayout(False)
        Me.tabProgressBar.PerformLayout()
        CType(Me.numUpDownPctComplete, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabAdvOptions.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents tabRefDates As TabPage
    Friend WithEvents tabProgressBar As TabPage
    Friend WithEvents cboProgressBarPosition As ComboBox
    Friend WithEvents chkAddProgressBar As CheckBox
    Friend WithEvents Label1 As Label
    Friend WithEvents Label27 As Label
    Friend WithEvents chkAutoCalcPctComplete As CheckBox
    Friend WithEvents numUpDownPctComplete As NumericUpDown
    Friend WithEvents Label26 As Label
    Friend WithEvents tabAdvOptions As TabControl
    Friend WithEvents btnOK As Button
    Friend WithEvents cboPctCompleteTextAlignment As ComboBox
    Friend WithEvents Label2 As Label
    Friend WithEvents grpRefMS As GroupBox
    Friend WithEvents cboRefMSTextAlignment As ComboBox
    Friend WithEvents Label16 As Label
    Friend WithEvents chkAddRefMSConnectingLine As CheckBox
    Friend WithEvents txtRefMSText As TextBox
    Friend WithEvents Label8 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents cboRefMSShapeStyle As ComboBox
    Friend WithEvents Label6 As Label
    Friend WithEvents chkAddRefMilestone As CheckBox
    Friend WithEvents Label7 As Label
    Friend WithEvents dtRefMSDate As DateTimePicker
    Friend WithEvents grpRefTask As GroupBox
    Friend WithEvents cboRefTaskTextAlignment As ComboBox
    Friend WithEvents Label18 As Label
    Friend WithEvents Label19 As Label
    Friend WithEvents txtRefTaskText As TextBox
    Friend WithEvents Label20 As Label
    Friend WithEvents Label21 As Label
    Friend WithEvents cboRefTaskShapeStyle As ComboBox
    Friend WithEvents Label23 As Label
    Friend WithEvents chkAddRefTask As CheckBox
    Friend WithEvents Label24 As Label
    Friend WithEvents dtRefTaskFinish As DateTimePicker
    Friend WithEvents Label25 As Label
    Friend WithEvents dtRefTaskStart As DateTimePicker
    Friend WithEvents numUpDownRefTaskRelSize As NumericUpDown
    Friend WithEvents numUpDownRefMSRelSize As NumericUpDown
    Friend WithEvents ElementHost2 As Integration.ElementHost
    Friend cpRefTaskColor As CyraVik.WPF.Extended.LanviZo
    Friend WithEvents ElementHost3 As Integration.ElementHost
    Friend cpRefMSColor As CyraVik.WPF.Extended.LanviZo
    Friend WithEvents ElementHost1 As Integration.ElementHost
    Friend cpProgressBarColor As CyraVik.WPF.Extended.LanviZo
End Class

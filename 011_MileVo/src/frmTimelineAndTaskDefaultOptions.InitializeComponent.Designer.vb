Partial Class frmTimelineAndTaskDefaultOptions
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmTimelineAndTaskDefaultOptions))
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage8 = New System.Windows.Forms.TabPage()
        Me.GroupBox15 = New System.Windows.Forms.GroupBox()
        Me.Label54 = New System.Windows.Forms.Label()
        Me.Label53 = New System.Windows.Forms.Label()
        Me.txtImportDeadlineRefMSText = New System.Windows.Forms.TextBox()
        Me.chkImportAddDeadlineRefMSs = New System.Windows.Forms.CheckBox()
        Me.Label52 = New System.Windows.Forms.Label()
        Me.txtImportBaselineRefMSText = New System.Windows.Forms.TextBox()
        Me.chkImportAddBaselineRefMSs = New System.Windows.Forms.CheckBox()
        Me.Label51 = New System.Windows.Forms.Label()
        Me.Label50 = New System.Windows.Forms.Label()
        Me.Label49 = New System.Windows.Forms.Label()
        Me.txtImportBaselineRefTaskText = New System.Windows.Forms.TextBox()
        Me.chkImportAddBaselineRefTasks = New System.Windows.Forms.CheckBox()
        Me.Label46 = New System.Windows.Forms.Label()
        Me.txtImportOtherRefMSText = New System.Windows.Forms.TextBox()
        Me.Label45 = New System.Windows.Forms.Label()
        Me.txtImportOtherRefTasksText = New System.Windows.Forms.TextBox()
        Me.cboImportOtherRefMSDateField = New System.Windows.Forms.ComboBox()
        Me.chkImportAddOtherRefMSs = New System.Windows.Forms.CheckBox()
        Me.cboImportOtherRefTaskDatesField = New System.Windows.Forms.ComboBox()
        Me.chkImportAddOtherRefTasks = New System.Windows.Forms.CheckBox()
        Me.cboImportProgressBarPctCompleteField = New System.Windows.Forms.ComboBox()
        Me.chkImportAddProgressBars = New System.Windows.Forms.CheckBox()
        Me.GroupBox14 = New System.Windows.Forms.GroupBox()
        Me.cboImportMilestoneText = New System.Windows.Forms.ComboBox()
        Me.Label44 = New System.Windows.Forms.Label()
        Me.cboImportSummaryText = New System.Windows.Forms.ComboBox()
        Me.Label43 = New System.Windows.Forms.Label()
        Me.Label42 = New System.Windows.Forms.Label()
        Me.cboImportTaskText = New System.Windows.Forms.ComboBox()
        Me.GroupBox13 = New System.Windows.Forms.GroupBox()
        Me.cboMilestoneDate = New System.Windows.Forms.ComboBox()
        Me.lblMilestoneDate = New System.Windows.Forms.Label()
        Me.chkImportedItemsAsMilestones = New System.Windows.Forms.CheckBox()
        Me.chkImportAddCompleteLegends = New System.Windows.Forms.CheckBox()
        Me.chkImportAddLegends = New System.Windows.Forms.CheckBox()
        Me.Label40 = New System.Windows.Forms.Label()
        Me.cboImportCodingField = New System.Windows.Forms.ComboBox()
        Me.cboImportMatchingField = New System.Windows.Forms.ComboBox()
        Me.Label41 = New System.Windows.Forms.Label()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.chkContrastingShades = New System.Windows.Forms.CheckBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.cboGridlineFrequency = New System.Windows.Forms.ComboBox()
        Me.Label59 = New System.Windows.Forms.Label()
        Me.ElementHost1 = New System.Windows.Forms.Integration.ElementHost()
        Me.cpGridColor = New CyraVik.WPF.Extended.LanviZo()
        Me.Label39 = New System.Windows.Forms.Label()
        Me.cboGridHeight = New System.Windows.Forms.ComboBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.chkAddVerticalGrid = New System.Windows.Forms.CheckBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.cboIncrementHeight = New System.Windows.Forms.ComboBox()
        Me.cboTopMargin = New System.Windows.Forms.ComboBox()
        Me.cboRightMargin = New System.Windows.Forms.ComboBox()
        Me.cboLeftMargin = New System.Windows.Forms.ComboBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.cboHourFormat = New System.Windows.Forms.ComboBox()
        Me.cboDayFormat = New System.Windows.Forms.ComboBox()
        Me.cboMonthFormat = New System.Windows.Forms.ComboBox()
        Me.cboQuarterFormat = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.cboTimelineFormat = New System.Windows.Forms.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.chkAddYearLabels = New System.Windows.Forms.CheckBox()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.GroupBox8 = New System.Windows.Forms.GroupBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.cboDisplayDateFormatHourly = New System.Windows.Forms.ComboBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.cboDisplayDateFormatDaily = New System.Windows.Forms.ComboBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.cboDisplayDateFormatShort = New System.Windows.Forms.ComboBox()
        Me.chkFinishDateRight = New System.Windows.Forms.CheckBox()
        Me.chkFinishDateLeft = New System.Windows.Forms.CheckBox()
        Me.chkStartDateLeft = New System.Windows.Forms.CheckBox()
        Me.chkStartDateRight = New System.Windows.Forms.CheckBox()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.nudTaskHeight = New System.Windows.Forms.NumericUpDown()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.nudTaskTopMargin = New System.Windows.Forms.NumericUpDown()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.ElementHost2 = New System.Windows.Forms.Integration.ElementHost()
        Me.cpGanttLineColor = New CyraVik.WPF.Extended.LanviZo()
        Me.numGanttLineWidth = New System.Windows.Forms.NumericUpDown()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.btnSeeExamples = New System.Windows.Forms.Button()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.cboGanttLineStyle = New System.Windows.Forms.ComboBox()
        Me.radGantt = New System.Windows.Forms.RadioButton()
        Me.radWaterfall = New System.Windows.Forms.RadioButton()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.cboTaskTextAlignment = New System.Windows.Forms.ComboBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.cboTaskType = New System.Windows.Forms.ComboBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.radVerticalText = New System.Windows.Forms.RadioButton()
        Me.radHorizontalText = New System.Windows.Forms.RadioButton()
        Me.Label47 = New System.Windows.Forms.Label()
        Me.GroupBox12 = New System.Windows.Forms.GroupBox()
        Me.ElementHost5 = New System.Windows.Forms.Integration.ElementHost()
        Me.cpSwimlaneFontColor = New CyraVik.WPF.Extended.LanviZo()
        Me.cboSwimlaneFontSize = New System.Windows.Forms.ComboBox()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.chkSwimlaneUnderlineFont = New System.Windows.Forms.CheckBox()
        Me.chkSwimlaneItalicFont = New System.Windows.Forms.CheckBox()
        Me.chkSwimlaneBoldFont = New System.Windows.Forms.CheckBox()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.GroupBox11 = New System.Windows.Forms.GroupBox()
        Me.chkSwimlaneAddTopBevel = New System.Windows.Forms.CheckBox()
        Me.chkSwimlaneAddshadow = New System.Windows.Forms.CheckBox()
        Me.GroupBox10 = New System.Windows.Forms.GroupBox()
        Me.ElementHost4 = New System.Windows.Forms.Integration.ElementHost()
        Me.cpSwimlaneOutlineColor = New CyraVik.WPF.Extended.LanviZo()
        Me.nudSwimlaneOutlineWidth = New System.Windows.Forms.NumericUpDown()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.radSwimlaneNoOutline = New System.Windows.Forms.RadioButton()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.radSwimlaneIncludeOutline = New System.Windows.Forms.RadioButton()
        Me.GroupBox9 = New System.Windows.Forms.GroupBox()
        Me.ElementHost3 = New System.Windows.Forms.Integration.ElementHost()
        Me.cpSwimlaneFillColor = New CyraVik.WPF.Extended.LanviZo()
        Me.radSwimlaneGradientFill = New System.Windows.Forms.RadioButton()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.radSwimlaneSolidFill = New System.Windows.Forms.RadioButton()
        Me.TabPage5 = New System.Windows.Forms.TabPage()
        Me.ElementHost6 = New System.Windows.Forms.Integration.ElementHost()
        Me.cpProgressBarColor = New CyraVik.WPF.Extended.LanviZo()
        Me.cboPctCompleteTextAlignment = New System.Windows.Forms.ComboBox()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.cboProgressBarPosition = New System.Windows.Forms.ComboBox()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.TabPage6 = New System.Windows.Forms.TabPage()
        Me.grpRefMS = New System.Windows.Forms.GroupBox()
        Me.tabRefMilestoneOptions = New System.Windows.Forms.TabControl()
        Me.TabPage10 = New System.Windows.Forms.TabPage()
        Me.ElementHost8 = New System.Windows.Forms.Integration.ElementHost()
        Me.cpBLRefMSColor = New CyraVik.WPF.Extended.LanviZo()
        Me.numBaselineRefMSRelSize = New System.Windows.Forms.NumericUpDown()
        Me.chkAddBaselineRefMSConnectingLine = New System.Windows.Forms.CheckBox()
        Me.cboBaselineRefMSTextAlignment = New System.Windows.Forms.ComboBox()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.cboBaselineRefMSShapeStyle = New System.Windows.Forms.ComboBox()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.TabPage11 = New System.Windows.Forms.TabPage()
        Me.ElementHost10 = New System.Windows.Forms.Integration.ElementHost()
        Me.cpDeadlineRefMSColor = New CyraVik.WPF.Extended.LanviZo()
        Me.numDeadlineRefMSRelSize = New System.Windows.Forms.NumericUpDown()
        Me.chkAddDeadlineRefMSConnectingLine = New System.Windows.Forms.CheckBox()
        Me.cboDeadlineRefMSTextAlignment = New System.Windows.Forms.ComboBox()
        Me.Label60 = New System.Windows.Forms.Label()
        Me.Label61 = New System.Windows.Forms.Label()
        Me.Label63 = New System.Windows.Forms.Label()
        Me.cboDeadlineRefMSShapeStyle = New System.Windows.Forms.ComboBox()
        Me.Label64 = New System.Windows.Forms.Label()
        Me.TabPage14 = New System.Windows.Forms.TabPage()
        Me.ElementHost11 = New System.Windows.Forms.Integration.ElementHost()
        Me.cpOtherRefMSColor = New CyraVik.WPF.Extended.LanviZo()
        Me.numOtherRefMSRelSize = New System.Windows.Forms.NumericUpDown()
        Me.chkAddOtherRefMSConnectingLine = New System.Windows.Forms.CheckBox()
        Me.cboOtherRefMSTextAlignment = New System.Windows.Forms.ComboBox()
        Me.Label65 = New System.Windows.Forms.Label()
        Me.Label66 = New System.Windows.Forms.Label()
        Me.Label68 = New System.Windows.Forms.Label()
        Me.cboOtherRefMSShapeStyle = New System.Windows.Forms.ComboBox()
        Me.Label69 = New System.Windows.Forms.Label()
        Me.grpRefTask = New System.Windows.Forms.GroupBox()
        Me.TabControl3 = New System.Windows.Forms.TabControl()
        Me.TabPage13 = New System.Windows.Forms.TabPage()
        Me.ElementHost7 = New System.Windows.Forms.Integration.ElementHost()
        Me.cpBLRefTaskColor = New CyraVik.WPF.Extended.LanviZo()
        Me.numBaselineRefTaskRelSize = New System.Windows.Forms.NumericUpDown()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.cboBaselineRefTaskTextAlignment = New System.Windows.Forms.ComboBox()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.cboBaselineRefTaskShapeStyle = New System.Windows.Forms.ComboBox()
        Me.TabPage12 = New System.Windows.Forms.TabPage()
        Me.ElementHost9 = New System.Windows.Forms.Integration.ElementHost()
        Me.cpOtherRefTaskColor = New CyraVik.WPF.Extended.LanviZo()
        Me.numOtherRefTaskRelSize = New System.Windows.Forms.NumericUpDown()
        Me.Label55 = New System.Windows.Forms.Label()
        Me.cboOtherRefTaskTextAlignment = New System.Windows.Forms.ComboBox()
        Me.Label56 = New System.Windows.Forms.Label()
        Me.Label57 = New System.Windows.Forms.Label()
        Me.Label58 = New System.Windows.Forms.Label()
        Me.cboOtherRefTaskShapeStyle = New System.Windows.Forms.ComboBox()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.ElementHost12 = New System.Windows.Forms.Integration.ElementHost()
        Me.cpStatusLineColor = New CyraVik.WPF.Extended.LanviZo()
        Me.numStatusLineWidth = New System.Windows.Forms.NumericUpDown()
        Me.Label48 = New System.Windows.Forms.Label()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.cboStatusLineStyle = New System.Windows.Forms.ComboBox()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.TabPage7 = New System.Windows.Forms.TabPage()
        Me.chkAutoShrink = New System.Windows.Forms.CheckBox()
        Me.TabPage9 = New System.Windows.Forms.TabPage()
        Me.btnOpenSettingsTemplatesLocation = New System.Windows.Forms.Button()
        Me.btnRestoreDefaultSettings = New System.Windows.Forms.Button()
        Me.btnImportSettingsTemplate = New System.Windows.Forms.Button()
        Me.btnSaveCurrentSettingsToTemplate = New System.Windows.Forms.Button()
        Me.btnApplySettingsTemplate = New System.Windows.Forms.Button()
        Me.Label62 = New System.Windows.Forms.Label()
        Me.lstSettingsTemplates = New System.Windows.Forms.ListBox()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.btnAccept = New System.Windows.Forms.Button()
        Me.TabControl1.SuspendLayout()
        Me.TabPage8.SuspendLayout()
        Me.GroupBox15.SuspendLayout()
        Me.GroupBox14.SuspendLayout()
        Me.GroupBox13.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.GroupBox8.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        CType(Me.nudTaskHeight, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudTaskTopMargin, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox6.SuspendLayout()
        CType(Me.numGanttLineWidth, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox5.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.GroupBox12.SuspendLayout()
        Me.GroupBox11.SuspendLayout()
        Me.GroupBox10.SuspendLayout()
        CType(Me.nudSwimlaneOutlineWidth, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox9.SuspendLayout()
        Me.TabPage5.SuspendLayout()
        Me.TabPage6.SuspendLayout()
        Me.grpRefMS.SuspendLayout()
        Me.tabRefMilestoneOptions.SuspendLayout()
        Me.TabPage10.SuspendLayout()
        CType(Me.numBaselineRefMSRelSize, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage11.SuspendLayout()
        CType(Me.numDeadlineRefMSRelSize, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage14.SuspendLayout()
        CType(Me.numOtherRefMSRelSize, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpRefTask.SuspendLayout()
        Me.TabControl3.SuspendLayout()
        Me.TabPage13.SuspendLayout()
        CType(Me.numBaselineRefTaskRelSize, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage12.SuspendLayout()
        CType(Me.numOtherRefTaskRelSize, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage4.SuspendLayout()
        CType(Me.numStatusLineWidth, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage7.SuspendLayout()
        Me.TabPage9.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Alignment = System.Windows.Forms.TabAlignment.Left
        Me.TabControl1.Controls.Add(Me.TabPage8)
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage5)
        Me.TabControl1.Controls.Add(Me.TabPage6)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Controls.Add(Me.TabPage7)
        Me.TabControl1.Controls.Add(Me.TabPage9)
        Me.TabControl1.DrawMode = System.Windows.Forms.TabDrawMode.OwnerDrawFixed
        Me.TabControl1.ItemSize = New System.Drawing.Size(25, 100)
        Me.TabControl1.Location = New System.Drawing.Point(4, 3)
        Me.TabControl1.Multiline = True
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(397, 482)
        Me.TabControl1.SizeMode = System.Windows.Forms.TabSizeMode.Fixed
        Me.TabControl1.TabIndex = 0
        '
        'TabPage8
        '
        Me.TabPage8.AutoScroll = True
        Me.TabPage8.Controls.Add(Me.GroupBox15)
        Me.TabPage8.Controls.Add(Me.GroupBox14)
        Me.TabPage8.Controls.Add(Me.GroupBox13)
        Me.TabPage8.Location = New System.Drawing.Point(104, 4)
        Me.TabPage8.Name = "TabPage8"
        Me.TabPage8.Size = New System.Drawing.Size(289, 474)
        Me.TabPage8.TabIndex = 7
        Me.TabPage8.Text = "MS Project Import"
        Me.TabPage8.UseVisualStyleBackColor = True
        '
        'GroupBox15
        '
        Me.GroupBox15.Controls.Add(Me.Label54)
        Me.GroupBox15.Controls.Add(Me.Label53)
        Me.GroupBox15.Controls.Add(Me.txtImportDeadlineRefMSText)
        Me.GroupBox15.Controls.Add(Me.chkImportAddDeadlineRefMSs)
        Me.GroupBox15.Controls.Add(Me.Label52)
        Me.GroupBox15.Controls.Add(Me.txtImportBaselineRefMSText)
        Me.GroupBox15.Controls.Add(Me.chkImportAddBaselineRefMSs)
        Me.GroupBox15.Controls.Add(Me.Label51)
        Me.GroupBox15.Controls.Add(Me.Label50)
        Me.GroupBox15.Controls.Add(Me.Label49)
        Me.GroupBox15.Controls.Add(Me.txtImportBaselineRefTaskText)
        Me.GroupBox15.Controls.Add(Me.chkImportAddBaselineRefTasks)
        Me.GroupBox15.Controls.Add(Me.Label46)
        Me.GroupBox15.Controls.Add(Me.txtImportOtherRefMSText)
        Me.GroupBox15.Controls.Add(Me.Label45)
        Me.GroupBox15.Controls.Add(Me.txtImportOtherRefTasksText)
        Me.GroupBox15.Controls.Add(Me.cboImportOtherRefMSDateField)
        Me.GroupBox15.Controls.Add(Me.chkImportAddOtherRefMSs)
        Me.GroupBox15.Controls.Add(Me.cboImportOtherRefTaskDatesField)
        Me.GroupBox15.Controls.Add(Me.chkImportAddOtherRefTasks)
        Me.GroupBox15.Controls.Add(Me.cboImportProgressBarPctCompleteField)
        Me.GroupBox15.Controls.Add(Me.chkImportAddProgressBars)
        Me.GroupBox15.Location = New System.Drawing.Point(15, 387)
        Me.GroupBox15.Name = "GroupBox15"
        Me.GroupBox15.Size = New System.Drawing.Size(251, 387)
        Me.GroupBox15.TabIndex = 10
        Me.GroupBox15.TabStop = False
        Me.GroupBox15.Text = "Add Additional Shapes"
        '
        'Label54
        '
        Me.Label54.AutoSize = True
        Me.Label54.Location = New System.Drawing.Point(15, 328)
        Me.Label54.Name = "Label54"
        Me.Label54.Size = New System.Drawing.Size(55, 13)
        Me.Label54.TabIndex = 26
        Me.Label54.Text = "Date field:"
        '
        'Label53
        '
        Me.Label53.AutoSize = True
        Me.Label53.Location = New System.Drawing.Point(15, 275)
        Me.Label53.Name = "Label53"
        Me.Label53.Size = New System.Drawing.Size(31, 13)
        Me.Label53.TabIndex = 25
        Me.Label53.Text = "Text:"
        '
        'txtImportDeadlineRefMSText
        '
        Me.txtImportDeadlineRefMSText.Enabled = False
        Me.txtImportDeadlineRefMSText.Location = New System.Drawing.Point(108, 272)
        Me.txtImportDeadlineRefMSText.Name = "txtImportDeadlineRefMSText"
        Me.txtImportDeadlineRefMSText.Size = New System.Drawing.Size(136, 20)
        Me.txtImportDeadlineRefMSText.TabIndex = 24
        '
        'chkImportAddDeadlineRefMSs
        '
        Me.chkImportAddDeadlineRefMSs.AutoSize = True
        Me.chkImportAddDeadlineRefMSs.Location = New System.Drawing.Point(15, 250)
        Me.chkImportAddDeadlineRefMSs.Name = "chkImportAddDeadlineRefMSs"
        Me.chkImportAddDeadlineRefMSs.Size = New System.Drawing.Size(196, 17)
        Me.chkImportAddDeadlineRefMSs.TabIndex = 23
        Me.chkImportAddDeadlineRefMSs.Text = "Add Deadline Reference Milestones"
        Me.chkImportAddDeadlineRefMSs.UseVisualStyleBackColor = True
        '
        'Label52
        '
        Me.Label52.AutoSize = True
        Me.Label52.Location = New System.Drawing.Point(15, 225)
        Me.Label52.Name = "Label52"
        Me.Label52.Size = New System.Drawing.Size(31, 13)
        Me.Label52.TabIndex = 22
        Me.Label52.Text = "Text:"
        '
        'txtImportBaselineRefMSText
        '
        Me.txtImportBaselineRefMSText.Enabled = False
        Me.txtImportBaselineRefMSText.Location = New System.Drawing.Point(108, 222)
        Me.txtImportBaselineRefMSText.Name = "txtImportBaselineRefMSText"
        Me.txtImportBaselineRefMSText.Size = New System.Drawing.Size(137, 20)
        Me.txtImportBaselineRefMSText.TabIndex = 21
        '
        'chkImportAddBaselineRefMSs
        '
        Me.chkImportAddBaselineRefMSs.AutoSize = True
        Me.chkImportAddBaselineRefMSs.Location = New System.Drawing.Point(15, 200)
        Me.chkImportAddBaselineRefMSs.Name = "chkImportAddBaselineRefMSs"
        Me.chkImportAddBaselineRefMSs.Size = New System.Drawing.Size(194, 17)
        Me.chkImportAddBaselineRefMSs.TabIndex = 20
        Me.chkImportAddBaselineRefMSs.Text = "Add Baseline Reference Milestones"
        Me.chkImportAddBaselineRefMSs.UseVisualStyleBackColor = True
        '
        'Label51
        '
        Me.Label51.AutoSize = True
        Me.Label51.Location = New System.Drawing.Point(15, 150)
        Me.Label51.Name = "Label51"
        Me.Label51.Size = New System.Drawing.Size(86, 13)
        Me.Label51.TabIndex = 19
        Me.Label51.Text = "Start/Finish field:"
        '
        'Label50
        '
        Me.Label50.AutoSize = True
        Me.Label50.Location = New System.Drawing.Point(15, 50)
        Me.Label50.Name = "Label50"
        Me.Label50.Size = New System.Drawing.Size(87, 13)
        Me.Label50.TabIndex = 18
        Me.Label50.Text = "% Complete field:"
        '
        'Label49
        '
        Me.Label49.AutoSize = True
        Me.Label49.Location = New System.Drawing.Point(15, 100)
        Me.Label49.Name = "Label49"
        Me.Label49.Size = New System.Drawing.Size(31, 13)
        Me.Label49.TabIndex = 17
        Me.Label49.Text = "Text:"
        '
        'txtImportBaselineRefTaskText
        '
        Me.txtImportBaselineRefTaskText.Enabled = False
        Me.txtImportBaselineRefTaskText.Location = New System.Drawing.Point(108, 97)
        Me.txtImportBaselineRefTaskText.Name = "txtImportBaselineRefTaskText"
        Me.txtImportBaselineRefTaskText.Size = New System.Drawing.Size(137, 20)
        Me.txtImportBaselineRefTaskText.TabIndex = 16
        '
        'chkImportAddBaselineRefTasks
        '
        Me.chkImportAddBaselineRefTasks.AutoSize = True
        Me.chkImportAddBaselineRefTasks.Location = New System.Drawing.Point(15, 75)
        Me.chkImportAddBaselineRefTasks.Name = "chkImportAddBaselineRefTasks"
        Me.chkImportAddBaselineRefTasks.Size = New System.Drawing.Size(173, 17)
        Me.chkImportAddBaselineRefTasks.TabIndex = 15
        Me.chkImportAddBaselineRefTasks.Text = "Add Baseline Reference Tasks"
        Me.chkImportAddBaselineRefTasks.UseVisualStyleBackColor = True
        '
        'Label46
        '
        Me.Label46.AutoSize = True
        Me.Label46.Location = New System.Drawing.Point(15, 355)
        Me.Label46.Name = "Label46"
        Me.Label46.Size = New System.Drawing.Size(31, 13)
        Me.Label46.TabIndex = 14
        Me.Label46.Text = "Text:"
        '
        'txtImportOtherRefMSText
        '
        Me.txtImportOtherRefMSText.Enabled = False
        Me.txtImportOtherRefMSText.Location = New System.Drawing.Point(108, 352)
        Me.txtImportOtherRefMSText.Name = "txtImportOtherRefMSText"
        Me.txtImportOtherRefMSText.Size = New System.Drawing.Size(136, 20)
        Me.txtImportOtherRefMSText.TabIndex = 13
        '
        'Label45
        '
        Me.Label45.AutoSize = True
        Me.Label45.Location = New System.Drawing.Point(15, 175)
        Me.Label45.Name = "Label45"
        Me.Label45.Size = New System.Drawing.Size(31, 13)
        Me.Label45.TabIndex = 12
        Me.Label45.Text = "Text:"
        '
        'txtImportOtherRefTasksText
        '
        Me.txtImportOtherRefTasksText.Enabled = False
        Me.txtImportOtherRefTasksText.Location = New System.Drawing.Point(108, 172)
        Me.txtImportOtherRefTasksText.Name = "txtImportOtherRefTasksText"
        Me.txtImportOtherRefTasksText.Size = New System.Drawing.Size(137, 20)
        Me.txtImportOtherRefTasksText.TabIndex = 11
        '
        'cboImportOtherRefMSDateField
        '
        Me.cboImportOtherRefMSDateField.Enabled = False
        Me.cboImportOtherRefMSDateField.FormattingEnabled = True
        Me.cboImportOtherRefMSDateField.Location = New System.Drawing.Point(108, 325)
        Me.cboImportOtherRefMSDateField.Name = "cboImportOtherRefMSDateField"
        Me.cboImportOtherRefMSDateField.Size = New System.Drawing.Size(136, 21)
        Me.cboImportOtherRefMSDateField.TabIndex = 10
        '
        'chkImportAddOtherRefMSs
        '
        Me.chkImportAddOtherRefMSs.AutoSize = True
        Me.chkImportAddOtherRefMSs.Location = New System.Drawing.Point(15, 300)
        Me.chkImportAddOtherRefMSs.Name = "chkImportAddOtherRefMSs"
        Me.chkImportAddOtherRefMSs.Size = New System.Drawing.Size(180, 17)
        Me.chkImportAddOtherRefMSs.TabIndex = 9
        Me.chkImportAddOtherRefMSs.Text = "Add Other Reference Milestones"
        Me.chkImportAddOtherRefMSs.UseVisualStyleBackColor = True
        '
        'cboImportOtherRefTaskDatesField
        '
        Me.cboImportOtherRefTaskDatesField.Enabled = False
        Me.cboImportOtherRefTaskDatesField.FormattingEnabled = True
        Me.cboImportOtherRefTaskDatesField.Location = New System.Drawing.Point(108, 147)
        Me.cboImportOtherRefTaskDatesField.Name = "cboImportOtherRefTaskDatesField"
        Me.cboImportOtherRefTaskDatesField.Size = New System.Drawing.Size(137, 21)
        Me.cboImportOtherRefTaskDatesField.TabIndex = 6
        '
        'chkImportAddOtherRefTasks
        '
        Me.chkImportAddOtherRefTasks.AutoSize = True
        Me.chkImportAddOtherRefTasks.Location = New System.Drawing.Point(15, 125)
        Me.chkImportAddOtherRefTasks.Name = "chkImportAddOtherRefTasks"
        Me.chkImportAddOtherRefTasks.Size = New System.Drawing.Size(159, 17)
        Me.chkImportAddOtherRefTasks.TabIndex = 5
        Me.chkImportAddOtherRefTasks.Text = "Add Other Reference Tasks"
        Me.chkImportAddOtherRefTasks.UseVisualStyleBackColor = True
        '
        'cboImportProgressBarPctCompleteField
        '
        Me.cboImportProgressBarPctCompleteField.Enabled = False
        Me.cboImportProgressBarPctCompleteField.FormattingEnabled = True
        Me.cboImportProgressBarPctCompleteField.Location = New System.Drawing.Point(108, 47)
        Me.cboImportProgressBarPctCompleteField.Name = "cboImportProgressBarPctCompleteField"
        Me.cboImportProgressBarPctCompleteField.Size = New System.Drawing.Size(137, 21)
        Me.cboImportProgressBarPctCompleteField.TabIndex = 1
        '
        'chkImportAddProgressBars
        '
        Me.chkImportAddProgressBars.AutoSize = True
        Me.chkImportAddProgressBars.Location = New System.Drawing.Point(15, 25)
        Me.chkImportAddProgressBars.Name = "chkImportAddProgressBars"
        Me.chkImportAddProgressBars.Size = New System.Drawing.Size(112, 17)
        Me.chkImportAddProgressBars.TabIndex = 0
        Me.chkImportAddProgressBars.Text = "Add Progress bars"
        Me.chkImportAddProgressBars.UseVisualStyleBackColor = True
        '
        'GroupBox14
        '
        Me.GroupBox14.Controls.Add(Me.cboImportMilestoneText)
        Me.GroupBox14.Controls.Add(Me.Label44)
        Me.GroupBox14.Controls.Add(Me.cboImportSummaryText)
        Me.GroupBox14.Controls.Add(Me.Label43)
        Me.GroupBox14.Controls.Add(Me.Label42)
        Me.GroupBox14.Controls.Add(Me.cboImportTaskText)
        Me.GroupBox14.Location = New System.Drawing.Point(15, 273)
        Me.GroupBox14.Name = "GroupBox14"
        Me.GroupBox14.Size = New System.Drawing.Size(251, 108)
        Me.GroupBox14.TabIndex = 9
        Me.GroupBox14.TabStop = False
        Me.GroupBox14.Text = "Fields Used for Text Displayed on Shapes"
        '
        'cboImportMilestoneText
        '
        Me.cboImportMilestoneText.FormattingEnabled = True
        Me.cboImportMilestoneText.Location = New System.Drawing.Point(158, 72)
        Me.cboImportMilestoneText.Name = "cboImportMilestoneText"
        Me.cboImportMilestoneText.Size = New System.Drawing.Size(87, 21)
        Me.cboImportMilestoneText.TabIndex = 5
        '
        'Label44
        '
        Me.Label44.AutoSize = True
        Me.Label44.Location = New System.Drawing.Point(15, 75)
        Me.Label44.Name = "Label44"
        Me.Label44.Size = New System.Drawing.Size(60, 13)
        Me.Label44.TabIndex = 4
        Me.Label44.Text = "Milestones:"
        '
        'cboImportSummaryText
        '
        Me.cboImportSummaryText.FormattingEnabled = True
        Me.cboImportSummaryText.Location = New System.Drawing.Point(158, 47)
        Me.cboImportSummaryText.Name = "cboImportSummaryText"
        Me.cboImportSummaryText.Size = New System.Drawing.Size(87, 21)
        Me.cboImportSummaryText.TabIndex = 3
        '
        'Label43
        '
        Me.Label43.AutoSize = True
        Me.Label43.Location = New System.Drawing.Point(15, 50)
        Me.Label43.Name = "Label43"
        Me.Label43.Size = New System.Drawing.Size(61, 13)
        Me.Label43.TabIndex = 2
        Me.Label43.Text = "Summaries:"
        '
        'Label42
        '
        Me.Label42.AutoSize = True
        Me.Label42.Location = New System.Drawing.Point(15, 25)
        Me.Label42.Name = "Label42"
        Me.Label42.Size = New System.Drawing.Size(39, 13)
        Me.Label42.TabIndex = 1
        Me.Label42.Text = "Tasks:"
        '
        'cboImportTaskText
        '
        Me.cboImportTaskText.FormattingEnabled = True
        Me.cboImportTaskText.Location = New System.Drawing.Point(158, 22)
        Me.cboImportTaskText.Name = "cboImportTaskText"
        Me.cboImportTaskText.Size = New System.Drawing.Size(87, 21)
        Me.cboImportTaskText.TabIndex = 0
        '
        'GroupBox13
        '
        Me.GroupBox13.Controls.Add(Me.cboMilestoneDate)
        Me.GroupBox13.Controls.Add(Me.lblMilestoneDate)
        Me.GroupBox13.Controls.Add(Me.chkImportedItemsAsMilestones)
        Me.GroupBox13.Controls.Add(Me.chkImportAddCompleteLegends)
        Me.GroupBox13.Controls.Add(Me.chkImportAddLegends)
        Me.GroupBox13.Controls.Add(Me.Label40)
        Me.GroupBox13.Controls.Add(Me.cboImportCodingField)
        Me.GroupBox13.Controls.Add(Me.cboImportMatchingField)
        Me.GroupBox13.Controls.Add(Me.Label41)
        Me.GroupBox13.Location = New System.Drawing.Point(15, 15)
        Me.GroupBox13.Name = "GroupBox13"
        Me.GroupBox13.Size = New System.Drawing.Size(251, 252)
        Me.GroupBox13.TabIndex = 8
        Me.GroupBox13.TabStop = False
        Me.GroupBox13.Text = "Default Import Basics"
        '
        'cboMilestoneDate
        '
        Me.cboMilestoneDate.FormattingEnabled = True
        Me.cboMilestoneDate.Items.AddRange(New Object() {"Start", "Finish"})
        Me.cboMilestoneDate.Location = New System.Drawing.Point(157, 222)
        Me.cboMilestoneDate.Name = "cboMilestoneDate"
        Me.cboMilestoneDate.Size = New System.Drawing.Size(87, 21)
        Me.cboMilestoneDate.TabIndex = 15
        '
        'lblMilestoneDate
        '
        Me.lblMilestoneDate.AutoSize = True
        Me.lblMilestoneDate.Location = New System.Drawing.Point(15, 225)
        Me.lblMilestoneDate.Name = "lblMilestoneDate"
        Me.lblMilestoneDate.Size = New System.Drawing.Size(79, 13)
        Me.lblMilestoneDate.TabIndex = 14
        Me.lblMilestoneDate.Text = "Milestone date:"
        '
        'chkImportedItemsAsMilestones
        '
        Me.chkImportedItemsAsMilestones.Location = New System.Drawing.Point(18, 195)
        Me.chkImportedItemsAsMilestones.Name = "chkImportedItemsAsMilestones"
        Me.chkImportedItemsAsMilestones.Size = New System.Drawing.Size(227, 17)
        Me.chkImportedItemsAsMilestones.TabIndex = 13
        Me.chkImportedItemsAsMilestones.Text = "Make all imported items milestones"
        Me.chkImportedItemsAsMilestones.UseVisualStyleBackColor = True
        '
        'chkImportAddCompleteLegends
        '
        Me.chkImportAddCompleteLegends.Location = New System.Drawing.Point(18, 145)
        Me.chkImportAddCompleteLegends.Name = "chkImportAddCompleteLegends"
        Me.chkImportAddCompleteLegends.Size = New System.Drawing.Size(227, 44)
        Me.chkImportAddCompleteLegends.TabIndex = 12
        Me.chkImportAddCompleteLegends.Text = "Add legends for completed tasks and milestones if they do not exist on the page"
        Me.chkImportAddCompleteLegends.UseVisualStyleBackColor = True
        '
        'chkImportAddLegends
        '
        Me.chkImportAddLegends.AutoSize = True
        Me.chkImportAddLegends.Location = New System.Drawing.Point(18, 122)
        Me.chkImportAddLegends.Name = "chkImportAddLegends"
        Me.chkImportAddLegends.Size = New System.Drawing.Size(212, 17)
        Me.chkImportAddLegends.TabIndex = 11
        Me.chkImportAddLegends.Text = "Add legends if they do not exist on slide"
        Me.chkImportAddLegends.UseVisualStyleBackColor = True
        '
        'Label40
        '
        Me.Label40.Location = New System.Drawing.Point(15, 25)
        Me.Label40.Name = "Label40"
        Me.Label40.Size = New System.Drawing.Size(137, 33)
        Me.Label40.TabIndex = 4
        Me.Label40.Text = "Field used to match shapes to imported items:"
        '
        'cboImportCodingField
        '
        Me.cboImportCodingField.FormattingEnabled = True
        Me.cboImportCodingField.Location = New System.Drawing.Point(158, 73)
        Me.cboImportCodingField.Name = "cboImportCodingField"
        Me.cboImportCodingField.Size = New System.Drawing.Size(87, 21)
        Me.cboImportCodingField.TabIndex = 7
        '
        'cboImportMatchingField
        '
        Me.cboImportMatchingField.FormattingEnabled = True
        Me.cboImportMatchingField.Location = New System.Drawing.Point(158, 30)
        Me.cboImportMatchingField.Name = "cboImportMatchingField"
        Me.cboImportMatchingField.Size = New System.Drawing.Size(87, 21)
        Me.cboImportMatchingField.TabIndex = 5
        '
        'Label41
        '
        Me.Label41.Location = New System.Drawing.Point(15, 69)
        Me.Label41.Name = "Label41"
        Me.Label41.Size = New System.Drawing.Size(117, 38)
        Me.Label41.TabIndex = 6
        Me.Label41.Text = "Field used to code task types of imported items:"
        '
        'TabPage1
        '
        Me.TabPage1.AutoScroll = True
        Me.TabPage1.Controls.Add(Me.chkContrastingShades)
        Me.TabPage1.Controls.Add(Me.GroupBox4)
        Me.TabPage1.Controls.Add(Me.GroupBox3)
        Me.TabPage1.Controls.Add(Me.GroupBox2)
        Me.TabPage1.Controls.Add(Me.GroupBox1)
        Me.TabPage1.Location = New System.Drawing.Point(104, 4)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(289, 474)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Timelines"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'chkContrastingShades
        '
        Me.chkContrastingShades.AutoSize = True
        Me.chkContrastingShades.Location = New System.Drawing.Point(30, 546)
        Me.chkContrastingShades.Name = "chkContrastingShades"
        Me.chkContrastingShades.Size = New System.Drawing.Size(137, 17)
        Me.chkContrastingShades.TabIndex = 11
        Me.chkContrastingShades.Text = "Use contrasting shades"
        Me.chkContrastingShades.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.cboGridlineFrequency)
        Me.GroupBox4.Controls.Add(Me.Label59)
        Me.GroupBox4.Controls.Add(Me.ElementHost1)
        Me.GroupBox4.Controls.Add(Me.Label39)
        Me.GroupBox4.Controls.Add(Me.cboGridHeight)
        Me.GroupBox4.Controls.Add(Me.Label10)
        Me.GroupBox4.Controls.Add(Me.chkAddVerticalGrid)
        Me.GroupBox4.Location = New System.Drawing.Point(15, 400)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(251, 139)
        Me.GroupBox4.TabIndex = 10
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Vertical Grid"
        '
        'cboGridlineFrequency
        '
        Me.cboGridlineFrequency.FormattingEnabled = True
        Me.cboGridlineFrequency.Location = New System.Drawing.Point(100, 80)
        Me.cboGridlineFrequency.Name = "cboGridlineFrequency"
        Me.cboGridlineFrequency.Size = New System.Drawing.Size(143, 21)
        Me.cboGridlineFrequency.TabIndex = 25
        '
        'Label59
        '
        Me.Label59.AutoSize = True
        Me.Label59.Location = New System.Drawing.Point(12, 83)
        Me.Label59.Name = "Label59"
        Me.Label59.Size = New System.Drawing.Size(60, 13)
        Me.Label59.TabIndex = 24
        Me.Label59.Text = "Frequency:"
        '
        'ElementHost1
        '
        Me.ElementHost1.Location = New System.Drawing.Point(100, 109)
        Me.ElementHost1.Name = "ElementHost1"
        Me.ElementHost1.Size = New System.Drawing.Size(143, 22)
        Me.ElementHost1.TabIndex = 23
        Me.ElementHost1.Text = "ElementHost1"
        Me.ElementHost1.Child = Me.cpGridColor
        '
        'Label39
        '
        Me.Label39.AutoSize = True
        Me.Label39.Location = New System.Drawing.Point(12, 114)
        Me.Label39.Name = "Label39"
        Me.Label39.Size = New System.Drawing.Size(74, 13)
        Me.Label39.TabIndex = 22
        Me.Label39.Text = "Grid line color:"
        '
        'cboGridHeight
        '
        Me.cboGridHeight.FormattingEnabled = True
        Me.cboGridHeight.Location = New System.Drawing.Point(100, 52)
        Me.cboGridHeight.Name = "cboGridHeight"
        Me.cboGridHeight.Size = New System.Drawing.Size(143, 21)
        Me.cboGridHeight.TabIndex = 2
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(12, 55)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(81, 13)
        Me.Label10.TabIndex = 1
        Me.Label10.Text = "Height (inches):"
        '
        'chkAddVerticalGrid
        '
        Me.chkAddVerticalGrid.AutoSize = True
        Me.chkAddVerticalGrid.Location = New System.Drawing.Point(15, 25)
        Me.chkAddVerticalGrid.Name = "chkAddVerticalGrid"
        Me.chkAddVerticalGrid.Size = New System.Drawing.Size(152, 17)
        Me.chkAddVerticalGrid.TabIndex = 0
        Me.chkAddVerticalGrid.Text = "Add vertical grid to timeline"
        Me.chkAddVerticalGrid.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.cboIncrementHeight)
        Me.GroupBox3.Controls.Add(Me.cboTopMargin)
        Me.GroupBox3.Controls.Add(Me.cboRightMargin)
        Me.GroupBox3.Controls.Add(Me.cboLeftMargin)
        Me.GroupBox3.Controls.Add(Me.Label9)
        Me.GroupBox3.Controls.Add(Me.Label8)
        Me.GroupBox3.Controls.Add(Me.Label7)
        Me.GroupBox3.Controls.Add(Me.Label6)
        Me.GroupBox3.Location = New System.Drawing.Point(15, 252)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(251, 142)
        Me.GroupBox3.TabIndex = 9
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Default Margins and Height (inches)"
        '
        'cboIncrementHeight
        '
        Me.cboIncrementHeight.FormattingEnabled = True
        Me.cboIncrementHeight.Location = New System.Drawing.Point(122, 112)
        Me.cboIncrementHeight.Name = "cboIncrementHeight"
        Me.cboIncrementHeight.Size = New System.Drawing.Size(121, 21)
        Me.cboIncrementHeight.TabIndex = 13
        '
        'cboTopMargin
        '
        Me.cboTopMargin.FormattingEnabled = True
        Me.cboTopMargin.Location = New System.Drawing.Point(122, 82)
        Me.cboTopMargin.Name = "cboTopMargin"
        Me.cboTopMargin.Size = New System.Drawing.Size(121, 21)
        Me.cboTopMargin.TabIndex = 12
        '
        'cboRightMargin
        '
        Me.cboRightMargin.FormattingEnabled = True
        Me.cboRightMargin.Location = New System.Drawing.Point(122, 52)
        Me.cboRightMargin.Name = "cboRightMargin"
        Me.cboRightMargin.Size = New System.Drawing.Size(121, 21)
        Me.cboRightMargin.TabIndex = 11
        '
        'cboLeftMargin
        '
        Me.cboLeftMargin.FormattingEnabled = True
        Me.cboLeftMargin.Location = New System.Drawing.Point(122, 22)
        Me.cboLeftMargin.Name = "cboLeftMargin"
        Me.cboLeftMargin.Size = New System.Drawing.Size(121, 21)
        Me.cboLeftMargin.TabIndex = 10
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(15, 115)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(91, 13)
        Me.Label9.TabIndex = 9
        Me.Label9.Text = "Increment Height:"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(15, 85)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(63, 13)
        Me.Label8.TabIndex = 8
        Me.Label8.Text = "Top margin:"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(15, 55)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(69, 13)
        Me.Label7.TabIndex = 7
        Me.Label7.Text = "Right margin:"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(15, 25)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(62, 13)
        Me.Label6.TabIndex = 6
        Me.Label6.Text = "Left margin:"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.cboHourFormat)
        Me.GroupBox2.Controls.Add(Me.cboDayFormat)
        Me.GroupBox2.Controls.Add(Me.cboMonthFormat)
        Me.GroupBox2.Controls.Add(Me.cboQuarterFormat)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Location = New System.Drawing.Point(15, 102)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(251, 144)
        Me.GroupBox2.TabIndex = 8
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Default Increment Formatting"
        '
        'cboHourFormat
        '
        Me.cboHourFormat.FormattingEnabled = True
        Me.cboHourFormat.Location = New System.Drawing.Point(122, 112)
        Me.cboHourFormat.Name = "cboHourFormat"
        Me.cboHourFormat.Size = New System.Drawing.Size(121, 21)
        Me.cboHourFormat.TabIndex = 7
        '
        'cboDayFormat
        '
        Me.cboDayFormat.FormattingEnabled = True
        Me.cboDayFormat.Location = New System.Drawing.Point(122, 82)
        Me.cboDayFormat.Name = "cboDayFormat"
        Me.cboDayFormat.Size = New System.Drawing.Size(121, 21)
        Me.cboDayFormat.TabIndex = 6
        '
        'cboMonthFormat
        '
        Me.cboMonthFormat.FormattingEnabled = True
        Me.cboMonthFormat.Location = New System.Drawing.Point(122, 52)
        Me.cboMonthFormat.Name = "cboMonthFormat"
        Me.cboMonthFormat.Size = New System.Drawing.Size(121, 21)
        Me.cboMonthFormat.TabIndex = 5
        '
        'cboQuarterFormat
        '
        Me.cboQuarterFormat.FormattingEnabled = True
        Me.cboQuarterFormat.Location = New System.Drawing.Point(122, 22)
        Me.cboQuarterFormat.Name = "cboQuarterFormat"
        Me.cboQuarterFormat.Size = New System.Drawing.Size(121, 21)
        Me.cboQuarterFormat.TabIndex = 4
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(15, 25)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(77, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Quarter format:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(15, 55)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(72, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Month format:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(15, 85)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(61, 13)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Day format:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(15, 115)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(65, 13)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "Hour format:"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.cboTimelineFormat)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.chkAddYearLabels)
        Me.GroupBox1.Location = New System.Drawing.Point(15, 15)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(251, 81)
        Me.GroupBox1.TabIndex = 7
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Default Timeline Basics"
        '
        'cboTimelineFormat
        '
        Me.cboTimelineFormat.FormattingEnabled = True
        Me.cboTimelineFormat.Location = New System.Drawing.Point(122, 22)
        Me.cboTimelineFormat.Name = "cboTimelineFormat"
        Me.cboTimelineFormat.Size = New System.Drawing.Size(121, 21)
        Me.cboTimelineFormat.TabIndex = 6
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(15, 25)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(81, 13)
        Me.Label5.TabIndex = 4
        Me.Label5.Text = "Timeline format:"
        '
        'chkAddYearLabels
        '
        Me.chkAddYearLabels.AutoSize = True
        Me.chkAddYearLabels.Location = New System.Drawing.Point(15, 55)
        Me.chkAddYearLabels.Name = "chkAddYearLabels"
        Me.chkAddYearLabels.Size = New System.Drawing.Size(98, 17)
        Me.chkAddYearLabels.TabIndex = 5
        Me.chkAddYearLabels.Text = "Add year labels"
        Me.chkAddYearLabels.UseVisualStyleBackColor = True
        '
        'TabPage2
        '
        Me.TabPage2.AutoScroll = True
        Me.TabPage2.Controls.Add(Me.GroupBox8)
        Me.TabPage2.Controls.Add(Me.GroupBox7)
        Me.TabPage2.Controls.Add(Me.GroupBox6)
        Me.TabPage2.Controls.Add(Me.GroupBox5)
        Me.TabPage2.Location = New System.Drawing.Point(104, 4)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(289, 474)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Tasks"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'GroupBox8
        '
        Me.GroupBox8.Controls.Add(Me.Label18)
        Me.GroupBox8.Controls.Add(Me.cboDisplayDateFormatHourly)
        Me.GroupBox8.Controls.Add(Me.Label15)
        Me.GroupBox8.Controls.Add(Me.cboDisplayDateFormatDaily)
        Me.GroupBox8.Controls.Add(Me.Label19)
        Me.GroupBox8.Controls.Add(Me.cboDisplayDateFormatShort)
        Me.GroupBox8.Controls.Add(Me.chkFinishDateRight)
        Me.GroupBox8.Controls.Add(Me.chkFinishDateLeft)
        Me.GroupBox8.Controls.Add(Me.chkStartDateLeft)
        Me.GroupBox8.Controls.Add(Me.chkStartDateRight)
        Me.GroupBox8.Location = New System.Drawing.Point(15, 339)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Size = New System.Drawing.Size(251, 220)
        Me.GroupBox8.TabIndex = 12
        Me.GroupBox8.TabStop = False
        Me.GroupBox8.Text = "Default Task Display and Gantt Options"
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(15, 174)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(102, 13)
        Me.Label18.TabIndex = 55
        Me.Label18.Text = "Date format (hourly):"
        '
        'cboDisplayDateFormatHourly
        '
        Me.cboDisplayDateFormatHourly.FormattingEnabled = True
        Me.cboDisplayDateFormatHourly.Location = New System.Drawing.Point(18, 192)
        Me.cboDisplayDateFormatHourly.Name = "cboDisplayDateFormatHourly"
        Me.cboDisplayDateFormatHourly.Size = New System.Drawing.Size(216, 21)
        Me.cboDisplayDateFormatHourly.TabIndex = 54
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(15, 130)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(95, 13)
        Me.Label15.TabIndex = 53
        Me.Label15.Text = "Date format (daily):"
        '
        'cboDisplayDateFormatDaily
        '
        Me.cboDisplayDateFormatDaily.FormattingEnabled = True
        Me.cboDisplayDateFormatDaily.Location = New System.Drawing.Point(18, 148)
        Me.cboDisplayDateFormatDaily.Name = "cboDisplayDateFormatDaily"
        Me.cboDisplayDateFormatDaily.Size = New System.Drawing.Size(216, 21)
        Me.cboDisplayDateFormatDaily.TabIndex = 52
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(15, 82)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(210, 13)
        Me.Label19.TabIndex = 51
        Me.Label19.Text = "Date format (yearly, quarterly, and monthly):"
        '
        'cboDisplayDateFormatShort
        '
        Me.cboDisplayDateFormatShort.FormattingEnabled = True
        Me.cboDisplayDateFormatShort.Location = New System.Drawing.Point(18, 100)
        Me.cboDisplayDateFormatShort.Name = "cboDisplayDateFormatShort"
        Me.cboDisplayDateFormatShort.Size = New System.Drawing.Size(216, 21)
        Me.cboDisplayDateFormatShort.TabIndex = 50
        '
        'chkFinishDateRight
        '
        Me.chkFinishDateRight.Location = New System.Drawing.Point(115, 55)
        Me.chkFinishDateRight.Name = "chkFinishDateRight"
        Me.chkFinishDateRight.Size = New System.Drawing.Size(108, 17)
        Me.chkFinishDateRight.TabIndex = 47
        Me.chkFinishDateRight.Text = "Add finish right"
        Me.chkFinishDateRight.UseVisualStyleBackColor = True
        '
        'chkFinishDateLeft
        '
        Me.chkFinishDateLeft.Location = New System.Drawing.Point(15, 55)
        Me.chkFinishDateLeft.Name = "chkFinishDateLeft"
        Me.chkFinishDateLeft.Size = New System.Drawing.Size(98, 17)
        Me.chkFinishDateLeft.TabIndex = 49
        Me.chkFinishDateLeft.Text = "Add finish left"
        Me.chkFinishDateLeft.UseVisualStyleBackColor = True
        '
        'chkStartDateLeft
        '
        Me.chkStartDateLeft.Location = New System.Drawing.Point(15, 25)
        Me.chkStartDateLeft.Name = "chkStartDateLeft"
        Me.chkStartDateLeft.Size = New System.Drawing.Size(98, 17)
        Me.chkStartDateLeft.TabIndex = 46
        Me.chkStartDateLeft.Text = "Add start left"
        Me.chkStartDateLeft.UseVisualStyleBackColor = True
        '
        'chkStartDateRight
        '
        Me.chkStartDateRight.Location = New System.Drawing.Point(115, 25)
        Me.chkStartDateRight.Name = "chkStartDateRight"
        Me.chkStartDateRight.Size = New System.Drawing.Size(108, 17)
        Me.chkStartDateRight.TabIndex = 48
        Me.chkStartDateRight.Text = "Add start right"
        Me.chkStartDateRight.UseVisualStyleBackColor = True
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.nudTaskHeight)
        Me.GroupBox7.Controls.Add(Me.Label24)
        Me.GroupBox7.Controls.Add(Me.nudTaskTopMargin)
        Me.GroupBox7.Controls.Add(Me.Label23)
        Me.GroupBox7.Location = New System.Drawing.Point(15, 252)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(251, 81)
        Me.GroupBox7.TabIndex = 11
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "Deafult Margin and Height (inches)"
        '
        'nudTaskHeight
        '
        Me.nudTaskHeight.DecimalPlaces = 2
        Me.nudTaskHeight.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.nudTaskHeight.Location = New System.Drawing.Point(172, 53)
        Me.nudTaskHeight.Maximum = New Decimal(New Integer() {15, 0, 0, 65536})
        Me.nudTaskHeight.Minimum = New Decimal(New Integer() {5, 0, 0, 131072})
        Me.nudTaskHeight.Name = "nudTaskHeight"
        Me.nudTaskHeight.Size = New System.Drawing.Size(62, 20)
        Me.nudTaskHeight.TabIndex = 57
        Me.nudTaskHeight.Value = New Decimal(New Integer() {25, 0, 0, 131072})
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.BackColor = System.Drawing.Color.Transparent
        Me.Label24.Location = New System.Drawing.Point(15, 25)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(63, 13)
        Me.Label24.TabIndex = 54
        Me.Label24.Text = "Top margin:"
        '
        'nudTaskTopMargin
        '
        Me.nudTaskTopMargin.DecimalPlaces = 2
        Me.nudTaskTopMargin.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.nudTaskTopMargin.Location = New System.Drawing.Point(172, 23)
        Me.nudTaskTopMargin.Maximum = New Decimal(New Integer() {5, 0, 0, 0})
        Me.nudTaskTopMargin.Name = "nudTaskTopMargin"
        Me.nudTaskTopMargin.Size = New System.Drawing.Size(62, 20)
        Me.nudTaskTopMargin.TabIndex = 56
        Me.nudTaskTopMargin.Value = New Decimal(New Integer() {25, 0, 0, 131072})
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.BackColor = System.Drawing.Color.Transparent
        Me.Label23.Location = New System.Drawing.Point(15, 55)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(66, 13)
        Me.Label23.TabIndex = 55
        Me.Label23.Text = "Task height:"
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.ElementHost2)
        Me.GroupBox6.Controls.Add(Me.numGanttLineWidth)
        Me.GroupBox6.Controls.Add(Me.Label38)
        Me.GroupBox6.Controls.Add(Me.btnSeeExamples)
        Me.GroupBox6.Controls.Add(Me.Label14)
        Me.GroupBox6.Controls.Add(Me.cboGanttLineStyle)
        Me.GroupBox6.Controls.Add(Me.radGantt)
        Me.GroupBox6.Controls.Add(Me.radWaterfall)
        Me.GroupBox6.Controls.Add(Me.Label13)
        Me.GroupBox6.Location = New System.Drawing.Point(15, 102)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(251, 144)
        Me.GroupBox6.TabIndex = 10
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Default Task Display and Gantt Options"
        '
        'ElementHost2
        '
        Me.ElementHost2.Location = New System.Drawing.Point(141, 80)
        Me.ElementHost2.Name = "ElementHost2"
        Me.ElementHost2.Size = New System.Drawing.Size(93, 22)
        Me.ElementHost2.TabIndex = 53
        Me.ElementHost2.Text = "ElementHost2"
        Me.ElementHost2.Child = Me.cpGanttLineColor
        '
        'numGanttLineWidth
        '
        Me.numGanttLineWidth.DecimalPlaces = 2
        Me.numGanttLineWidth.Increment = New Decimal(New Integer() {25, 0, 0, 131072})
        Me.numGanttLineWidth.Location = New System.Drawing.Point(141, 113)
        Me.numGanttLineWidth.Maximum = New Decimal(New Integer() {6, 0, 0, 0})
        Me.numGanttLineWidth.Minimum = New Decimal(New Integer() {25, 0, 0, 131072})
        Me.numGanttLineWidth.Name = "numGanttLineWidth"
        Me.numGanttLineWidth.Size = New System.Drawing.Size(93, 20)
        Me.numGanttLineWidth.TabIndex = 52
        Me.numGanttLineWidth.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label38
        '
        Me.Label38.Location = New System.Drawing.Point(15, 115)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(99, 18)
        Me.Label38.TabIndex = 51
        Me.Label38.Text = "Gantt line weight:"
        '
        'btnSeeExamples
        '
        Me.btnSeeExamples.Location = New System.Drawing.Point(141, 23)
        Me.btnSeeExamples.Name = "btnSeeExamples"
        Me.btnSeeExamples.Size = New System.Drawing.Size(93, 23)
        Me.btnSeeExamples.TabIndex = 50
        Me.btnSeeExamples.Text = "See Examples"
        Me.btnSeeExamples.UseVisualStyleBackColor = True
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(15, 85)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(81, 13)
        Me.Label14.TabIndex = 47
        Me.Label14.Text = "Gantt line color:"
        '
        'cboGanttLineStyle
        '
        Me.cboGanttLineStyle.FormattingEnabled = True
        Me.cboGanttLineStyle.Location = New System.Drawing.Point(141, 52)
        Me.cboGanttLineStyle.Name = "cboGanttLineStyle"
        Me.cboGanttLineStyle.Size = New System.Drawing.Size(93, 21)
        Me.cboGanttLineStyle.TabIndex = 12
        '
        'radGantt
        '
        Me.radGantt.AutoSize = True
        Me.radGantt.Location = New System.Drawing.Point(88, 25)
        Me.radGantt.Name = "radGantt"
        Me.radGantt.Size = New System.Drawing.Size(51, 17)
        Me.radGantt.TabIndex = 11
        Me.radGantt.TabStop = True
        Me.radGantt.Text = "Gantt"
        Me.radGantt.UseVisualStyleBackColor = True
        '
        'radWaterfall
        '
        Me.radWaterfall.AutoSize = True
        Me.radWaterfall.Location = New System.Drawing.Point(15, 25)
        Me.radWaterfall.Name = "radWaterfall"
        Me.radWaterfall.Size = New System.Drawing.Size(67, 17)
        Me.radWaterfall.TabIndex = 10
        Me.radWaterfall.TabStop = True
        Me.radWaterfall.Text = "Waterfall"
        Me.radWaterfall.UseVisualStyleBackColor = True
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(15, 55)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(79, 13)
        Me.Label13.TabIndex = 9
        Me.Label13.Text = "Gantt line style:"
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.cboTaskTextAlignment)
        Me.GroupBox5.Controls.Add(Me.Label12)
        Me.GroupBox5.Controls.Add(Me.cboTaskType)
        Me.GroupBox5.Controls.Add(Me.Label11)
        Me.GroupBox5.Location = New System.Drawing.Point(15, 15)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(251, 81)
        Me.GroupBox5.TabIndex = 0
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Default Task Basics"
        '
        'cboTaskTextAlignment
        '
        Me.cboTaskTextAlignment.FormattingEnabled = True
        Me.cboTaskTextAlignment.Location = New System.Drawing.Point(113, 52)
        Me.cboTaskTextAlignment.Name = "cboTaskTextAlignment"
        Me.cboTaskTextAlignment.Size = New System.Drawing.Size(121, 21)
        Me.cboTaskTextAlignment.TabIndex = 10
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(15, 55)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(79, 13)
        Me.Label12.TabIndex = 9
        Me.Label12.Text = "Text alignment:"
        '
        'cboTaskType
        '
        Me.cboTaskType.FormattingEnabled = True
        Me.cboTaskType.Location = New System.Drawing.Point(113, 22)
        Me.cboTaskType.Name = "cboTaskType"
        Me.cboTaskType.Size = New System.Drawing.Size(121, 21)
        Me.cboTaskType.TabIndex = 8
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(15, 25)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(57, 13)
        Me.Label11.TabIndex = 7
        Me.Label11.Text = "Task type:"
        '
        'TabPage3
        '
        Me.TabPage3.AutoScroll = True
        Me.TabPage3.Controls.Add(Me.radVerticalText)
        Me.TabPage3.Controls.Add(Me.radHorizontalText)
        Me.TabPage3.Controls.Add(Me.Label47)
        Me.TabPage3.Controls.Add(Me.GroupBox12)
        Me.TabPage3.Controls.Add(Me.GroupBox11)
        Me.TabPage3.Controls.Add(Me.GroupBox10)
        Me.TabPage3.Controls.Add(Me.GroupBox9)
        Me.TabPage3.Location = New System.Drawing.Point(104, 4)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(289, 474)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Swimlanes"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'radVerticalText
        '
        Me.radVerticalText.AutoSize = True
        Me.radVerticalText.Location = New System.Drawing.Point(212, 12)
        Me.radVerticalText.Name = "radVerticalText"
        Me.radVerticalText.Size = New System.Drawing.Size(60, 17)
        Me.radVerticalText.TabIndex = 26
        Me.radVerticalText.TabStop = True
        Me.radVerticalText.Text = "Vertical"
        Me.radVerticalText.UseVisualStyleBackColor = True
        '
        'radHorizontalText
        '
        Me.radHorizontalText.AutoSize = True
        Me.radHorizontalText.Location = New System.Drawing.Point(137, 12)
        Me.radHorizontalText.Name = "radHorizontalText"
        Me.radHorizontalText.Size = New System.Drawing.Size(72, 17)
        Me.radHorizontalText.TabIndex = 25
        Me.radHorizontalText.TabStop = True
        Me.radHorizontalText.Text = "Horizontal"
        Me.radHorizontalText.UseVisualStyleBackColor = True
        '
        'Label47
        '
        Me.Label47.AutoSize = True
        Me.Label47.Location = New System.Drawing.Point(18, 13)
        Me.Label47.Name = "Label47"
        Me.Label47.Size = New System.Drawing.Size(107, 13)
        Me.Label47.TabIndex = 16
        Me.Label47.Text = "Default text direction:"
        '
        'GroupBox12
        '
        Me.GroupBox12.Controls.Add(Me.ElementHost5)
        Me.GroupBox12.Controls.Add(Me.cboSwimlaneFontSize)
        Me.GroupBox12.Controls.Add(Me.Label22)
        Me.GroupBox12.Controls.Add(Me.chkSwimlaneUnderlineFont)
        Me.GroupBox12.Controls.Add(Me.chkSwimlaneItalicFont)
        Me.GroupBox12.Controls.Add(Me.chkSwimlaneBoldFont)
        Me.GroupBox12.Controls.Add(Me.Label21)
        Me.GroupBox12.Location = New System.Drawing.Point(19, 344)
        Me.GroupBox12.Name = "GroupBox12"
        Me.GroupBox12.Size = New System.Drawing.Size(251, 126)
        Me.GroupBox12.TabIndex = 15
        Me.GroupBox12.TabStop = False
        Me.GroupBox12.Text = "Default Swimlane Font Styles"
        '
        'ElementHost5
        '
        Me.ElementHost5.Location = New System.Drawing.Point(108, 20)
        Me.ElementHost5.Name = "ElementHost5"
        Me.ElementHost5.Size = New System.Drawing.Size(90, 22)
        Me.ElementHost5.TabIndex = 26
        Me.ElementHost5.Text = "ElementHost5"
        Me.ElementHost5.Child = Me.cpSwimlaneFontColor
        '
        'cboSwimlaneFontSize
        '
        Me.cboSwimlaneFontSize.FormattingEnabled = True
        Me.cboSwimlaneFontSize.Location = New System.Drawing.Point(108, 52)
        Me.cboSwimlaneFontSize.Name = "cboSwimlaneFontSize"
        Me.cboSwimlaneFontSize.Size = New System.Drawing.Size(90, 21)
        Me.cboSwimlaneFontSize.TabIndex = 22
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(15, 55)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(52, 13)
        Me.Label22.TabIndex = 21
        Me.Label22.Text = "Font size:"
        '
        'chkSwimlaneUnderlineFont
        '
        Me.chkSwimlaneUnderlineFont.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkSwimlaneUnderlineFont.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkSwimlaneUnderlineFont.Location = New System.Drawing.Point(80, 91)
        Me.chkSwimlaneUnderlineFont.Name = "chkSwimlaneUnderlineFont"
        Me.chkSwimlaneUnderlineFont.Size = New System.Drawing.Size(25, 25)
        Me.chkSwimlaneUnderlineFont.TabIndex = 20
        Me.chkSwimlaneUnderlineFont.Text = "U"
        Me.chkSwimlaneUnderlineFont.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.chkSwimlaneUnderlineFont.UseVisualStyleBackColor = True
        '
        'chkSwimlaneItalicFont
        '
        Me.chkSwimlaneItalicFont.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkSwimlaneItalicFont.Font = New System.Drawing.Font("Times New Roman", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkSwimlaneItalicFont.Location = New System.Drawing.Point(49, 91)
        Me.chkSwimlaneItalicFont.Name = "chkSwimlaneItalicFont"
        Me.chkSwimlaneItalicFont.Size = New System.Drawing.Size(25, 25)
        Me.chkSwimlaneItalicFont.TabIndex = 19
        Me.chkSwimlaneItalicFont.Text = "I"
        Me.chkSwimlaneItalicFont.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.chkSwimlaneItalicFont.UseVisualStyleBackColor = True
        '
        'chkSwimlaneBoldFont
        '
        Me.chkSwimlaneBoldFont.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkSwimlaneBoldFont.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkSwimlaneBoldFont.Location = New System.Drawing.Point(18, 91)
        Me.chkSwimlaneBoldFont.Name = "chkSwimlaneBoldFont"
        Me.chkSwimlaneBoldFont.Size = New System.Drawing.Size(25, 25)
        Me.chkSwimlaneBoldFont.TabIndex = 18
        Me.chkSwimlaneBoldFont.Text = "B"
        Me.chkSwimlaneBoldFont.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.chkSwimlaneBoldFont.UseVisualStyleBackColor = True
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(15, 25)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(34, 13)
        Me.Label21.TabIndex = 15
        Me.Label21.Text = "Color:"
        '
        'GroupBox11
        '
        Me.GroupBox11.Controls.Add(Me.chkSwimlaneAddTopBevel)
        Me.GroupBox11.Controls.Add(Me.chkSwimlaneAddshadow)
        Me.GroupBox11.Location = New System.Drawing.Point(19, 254)
        Me.GroupBox11.Name = "GroupBox11"
        Me.GroupBox11.Size = New System.Drawing.Size(251, 84)
        Me.GroupBox11.TabIndex = 14
        Me.GroupBox11.TabStop = False
        Me.GroupBox11.Text = "Default Swimlane Shape Effects"
        '
        'chkSwimlaneAddTopBevel
        '
        Me.chkSwimlaneAddTopBevel.AutoSize = True
        Me.chkSwimlaneAddTopBevel.Location = New System.Drawing.Point(15, 25)
        Me.chkSwimlaneAddTopBevel.Name = "chkSwimlaneAddTopBevel"
        Me.chkSwimlaneAddTopBevel.Size = New System.Drawing.Size(92, 17)
        Me.chkSwimlaneAddTopBevel.TabIndex = 5
        Me.chkSwimlaneAddTopBevel.Text = "Add top bevel"
        Me.chkSwimlaneAddTopBevel.UseVisualStyleBackColor = True
        '
        'chkSwimlaneAddshadow
        '
        Me.chkSwimlaneAddshadow.AutoSize = True
        Me.chkSwimlaneAddshadow.Location = New System.Drawing.Point(15, 55)
        Me.chkSwimlaneAddshadow.Name = "chkSwimlaneAddshadow"
        Me.chkSwimlaneAddshadow.Size = New System.Drawing.Size(85, 17)
        Me.chkSwimlaneAddshadow.TabIndex = 6
        Me.chkSwimlaneAddshadow.Text = "Add shadow"
        Me.chkSwimlaneAddshadow.UseVisualStyleBackColor = True
        '
        'GroupBox10
        '
        Me.GroupBox10.Controls.Add(Me.ElementHost4)
        Me.GroupBox10.Controls.Add(Me.nudSwimlaneOutlineWidth)
        Me.GroupBox10.Controls.Add(Me.Label20)
        Me.GroupBox10.Controls.Add(Me.radSwimlaneNoOutline)
        Me.GroupBox10.Controls.Add(Me.Label17)
        Me.GroupBox10.Controls.Add(Me.radSwimlaneIncludeOutline)
        Me.GroupBox10.Location = New System.Drawing.Point(19, 128)
        Me.GroupBox10.Name = "GroupBox10"
        Me.GroupBox10.Size = New System.Drawing.Size(251, 120)
        Me.GroupBox10.TabIndex = 12
        Me.GroupBox10.TabStop = False
        Me.GroupBox10.Text = "Default Swimlane Outline"
        '
        'ElementHost4
        '
        Me.ElementHost4.Location = New System.Drawing.Point(108, 50)
        Me.ElementHost4.Name = "ElementHost4"
        Me.ElementHost4.Size = New System.Drawing.Size(90, 22)
        Me.ElementHost4.TabIndex = 25
        Me.ElementHost4.Text = "ElementHost4"
        Me.ElementHost4.Child = Me.cpSwimlaneOutlineColor
        '
        'nudSwimlaneOutlineWidth
        '
        Me.nudSwimlaneOutlineWidth.DecimalPlaces = 2
        Me.nudSwimlaneOutlineWidth.Increment = New Decimal(New Integer() {25, 0, 0, 131072})
        Me.nudSwimlaneOutlineWidth.Location = New System.Drawing.Point(156, 83)
        Me.nudSwimlaneOutlineWidth.Maximum = New Decimal(New Integer() {6, 0, 0, 0})
        Me.nudSwimlaneOutlineWidth.Minimum = New Decimal(New Integer() {25, 0, 0, 131072})
        Me.nudSwimlaneOutlineWidth.Name = "nudSwimlaneOutlineWidth"
        Me.nudSwimlaneOutlineWidth.Size = New System.Drawing.Size(42, 20)
        Me.nudSwimlaneOutlineWidth.TabIndex = 13
        Me.nudSwimlaneOutlineWidth.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label20
        '
        Me.Label20.Location = New System.Drawing.Point(15, 85)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(86, 18)
        Me.Label20.TabIndex = 12
        Me.Label20.Text = "Outline weight:"
        '
        'radSwimlaneNoOutline
        '
        Me.radSwimlaneNoOutline.AutoSize = True
        Me.radSwimlaneNoOutline.Location = New System.Drawing.Point(115, 27)
        Me.radSwimlaneNoOutline.Name = "radSwimlaneNoOutline"
        Me.radSwimlaneNoOutline.Size = New System.Drawing.Size(73, 17)
        Me.radSwimlaneNoOutline.TabIndex = 9
        Me.radSwimlaneNoOutline.Text = "No outline"
        Me.radSwimlaneNoOutline.UseVisualStyleBackColor = True
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(15, 55)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(69, 13)
        Me.Label17.TabIndex = 7
        Me.Label17.Text = "Outline color:"
        '
        'radSwimlaneIncludeOutline
        '
        Me.radSwimlaneIncludeOutline.AutoSize = True
        Me.radSwimlaneIncludeOutline.Checked = True
        Me.radSwimlaneIncludeOutline.Location = New System.Drawing.Point(15, 25)
        Me.radSwimlaneIncludeOutline.Name = "radSwimlaneIncludeOutline"
        Me.radSwimlaneIncludeOutline.Size = New System.Drawing.Size(94, 17)
        Me.radSwimlaneIncludeOutline.TabIndex = 8
        Me.radSwimlaneIncludeOutline.TabStop = True
        Me.radSwimlaneIncludeOutline.Text = "Include outline"
        Me.radSwimlaneIncludeOutline.UseVisualStyleBackColor = True
        '
        'GroupBox9
        '
        Me.GroupBox9.Controls.Add(Me.ElementHost3)
        Me.GroupBox9.Controls.Add(Me.radSwimlaneGradientFill)
        Me.GroupBox9.Controls.Add(Me.Label16)
        Me.GroupBox9.Controls.Add(Me.radSwimlaneSolidFill)
        Me.GroupBox9.Location = New System.Drawing.Point(19, 37)
        Me.GroupBox9.Name = "GroupBox9"
        Me.GroupBox9.Size = New System.Drawing.Size(251, 85)
        Me.GroupBox9.TabIndex = 1
        Me.GroupBox9.TabStop = False
        Me.GroupBox9.Text = "Default Swimlane Fill"
        '
        'ElementHost3
        '
        Me.ElementHost3.Location = New System.Drawing.Point(108, 50)
        Me.ElementHost3.Name = "ElementHost3"
        Me.ElementHost3.Size = New System.Drawing.Size(90, 22)
        Me.ElementHost3.TabIndex = 24
        Me.ElementHost3.Text = "ElementHost3"
        Me.ElementHost3.Child = Me.cpSwimlaneFillColor
        '
        'radSwimlaneGradientFill
        '
        Me.radSwimlaneGradientFill.AutoSize = True
        Me.radSwimlaneGradientFill.Location = New System.Drawing.Point(108, 25)
        Me.radSwimlaneGradientFill.Name = "radSwimlaneGradientFill"
        Me.radSwimlaneGradientFill.Size = New System.Drawing.Size(77, 17)
        Me.radSwimlaneGradientFill.TabIndex = 9
        Me.radSwimlaneGradientFill.Text = "Gradient fill"
        Me.radSwimlaneGradientFill.UseVisualStyleBackColor = True
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(15, 55)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(81, 13)
        Me.Label16.TabIndex = 7
        Me.Label16.Text = "Swimlane color:"
        '
        'radSwimlaneSolidFill
        '
        Me.radSwimlaneSolidFill.AutoSize = True
        Me.radSwimlaneSolidFill.Checked = True
        Me.radSwimlaneSolidFill.Location = New System.Drawing.Point(15, 25)
        Me.radSwimlaneSolidFill.Name = "radSwimlaneSolidFill"
        Me.radSwimlaneSolidFill.Size = New System.Drawing.Size(60, 17)
        Me.radSwimlaneSolidFill.TabIndex = 8
        Me.radSwimlaneSolidFill.TabStop = True
        Me.radSwimlaneSolidFill.Text = "Solid fill"
        Me.radSwimlaneSolidFill.UseVisualStyleBackColor = True
        '
        'TabPage5
        '
        Me.TabPage5.AutoScroll = True
        Me.TabPage5.Controls.Add(Me.ElementHost6)
        Me.TabPage5.Controls.Add(Me.cboPctCompleteTextAlignment)
        Me.TabPage5.Controls.Add(Me.Label25)
        Me.TabPage5.Controls.Add(Me.cboProgressBarPosition)
        Me.TabPage5.Controls.Add(Me.Label26)
        Me.TabPage5.Controls.Add(Me.Label27)
        Me.TabPage5.Location = New System.Drawing.Point(104, 4)
        Me.TabPage5.Name = "TabPage5"
        Me.TabPage5.Size = New System.Drawing.Size(289, 474)
        Me.TabPage5.TabIndex = 4
        Me.TabPage5.Text = "Progress Bars"
        Me.TabPage5.UseVisualStyleBackColor = True
        '
        'ElementHost6
        '
        Me.ElementHost6.Location = New System.Drawing.Point(129, 12)
        Me.ElementHost6.Name = "ElementHost6"
        Me.ElementHost6.Size = New System.Drawing.Size(121, 22)
        Me.ElementHost6.TabIndex = 78
        Me.ElementHost6.Text = "ElementHost6"
        Me.ElementHost6.Child = Me.cpProgressBarColor
        '
        'cboPctCompleteTextAlignment
        '
        Me.cboPctCompleteTextAlignment.FormattingEnabled = True
        Me.cboPctCompleteTextAlignment.Items.AddRange(New Object() {"None", "Left", "Right", "Top", "Bottom", "Center"})
        Me.cboPctCompleteTextAlignment.Location = New System.Drawing.Point(129, 90)
        Me.cboPctCompleteTextAlignment.Name = "cboPctCompleteTextAlignment"
        Me.cboPctCompleteTextAlignment.Size = New System.Drawing.Size(121, 21)
        Me.cboPctCompleteTextAlignment.TabIndex = 77
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Location = New System.Drawing.Point(15, 93)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(106, 13)
        Me.Label25.TabIndex = 76
        Me.Label25.Text = "Percent text position:"
        '
        'cboProgressBarPosition
        '
        Me.cboProgressBarPosition.FormattingEnabled = True
        Me.cboProgressBarPosition.Items.AddRange(New Object() {"Top of the task", "Middle of the task"})
        Me.cboProgressBarPosition.Location = New System.Drawing.Point(129, 49)
        Me.cboProgressBarPosition.Name = "cboProgressBarPosition"
        Me.cboProgressBarPosition.Size = New System.Drawing.Size(121, 21)
        Me.cboProgressBarPosition.TabIndex = 75
        Me.cboProgressBarPosition.Text = "Middle of the task"
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Location = New System.Drawing.Point(15, 52)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(108, 13)
        Me.Label26.TabIndex = 74
        Me.Label26.Text = "Progress bar position:"
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.Location = New System.Drawing.Point(15, 15)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(95, 13)
        Me.Label27.TabIndex = 71
        Me.Label27.Text = "Progress bar color:"
        '
        'TabPage6
        '
        Me.TabPage6.AutoScroll = True
        Me.TabPage6.Controls.Add(Me.grpRefMS)
        Me.TabPage6.Controls.Add(Me.grpRefTask)
        Me.TabPage6.Location = New System.Drawing.Point(104, 4)
        Me.TabPage6.Name = "TabPage6"
        Me.TabPage6.Size = New System.Drawing.Size(289, 474)
        Me.TabPage6.TabIndex = 5
        Me.TabPage6.Text = "Reference Shapes"
        Me.TabPage6.UseVisualStyleBackColor = True
        '
        'grpRefMS
        '
        Me.grpRefMS.Controls.Add(Me.tabRefMilestoneOptions)
        Me.grpRefMS.Location = New System.Drawing.Point(14, 203)
        Me.grpRefMS.Name = "grpRefMS"
        Me.grpRefMS.Size = New System.Drawing.Size(259, 214)
        Me.grpRefMS.TabIndex = 98
        Me.grpRefMS.TabStop = False
        Me.grpRefMS.Text = "Reference Milestone Default Options"
        '
        'tabRefMilestoneOptions
        '
        Me.tabRefMilestoneOptions.Controls.Add(Me.TabPage10)
        Me.tabRefMilestoneOptions.Controls.Add(Me.TabPage11)
        Me.tabRefMilestoneOptions.Controls.Add(Me.TabPage14)
        Me.tabRefMilestoneOptions.Location = New System.Drawing.Point(6, 19)
        Me.tabRefMilestoneOptions.Name = "tabRefMilestoneOptions"
        Me.tabRefMilestoneOptions.SelectedIndex = 0
        Me.tabRefMilestoneOptions.Size = New System.Drawing.Size(251, 187)
        Me.tabRefMilestoneOptions.TabIndex = 99
        '
        'TabPage10
        '
        Me.TabPage10.Controls.Add(Me.ElementHost8)
        Me.TabPage10.Controls.Add(Me.numBaselineRefMSRelSize)
        Me.TabPage10.Controls.Add(Me.chkAddBaselineRefMSConnectingLine)
        Me.TabPage10.Controls.Add(Me.cboBaselineRefMSTextAlignment)
        Me.TabPage10.Controls.Add(Me.Label36)
        Me.TabPage10.Controls.Add(Me.Label30)
        Me.TabPage10.Controls.Add(Me.Label33)
        Me.TabPage10.Controls.Add(Me.cboBaselineRefMSShapeStyle)
        Me.TabPage10.Controls.Add(Me.Label35)
        Me.TabPage10.Location = New System.Drawing.Point(4, 22)
        Me.TabPage10.Name = "TabPage10"
        Me.TabPage10.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage10.Size = New System.Drawing.Size(243, 161)
        Me.TabPage10.TabIndex = 0
        Me.TabPage10.Text = "Baseline"
        Me.TabPage10.UseVisualStyleBackColor = True
        '
        'ElementHost8
        '
        Me.ElementHost8.Location = New System.Drawing.Point(105, 71)
        Me.ElementHost8.Name = "ElementHost8"
        Me.ElementHost8.Size = New System.Drawing.Size(131, 22)
        Me.ElementHost8.TabIndex = 118
        Me.ElementHost8.Text = "ElementHost8"
        Me.ElementHost8.Child = Me.cpBLRefMSColor
        '
        'numBaselineRefMSRelSize
        '
        Me.numBaselineRefMSRelSize.Location = New System.Drawing.Point(106, 43)
        Me.numBaselineRefMSRelSize.Minimum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.numBaselineRefMSRelSize.Name = "numBaselineRefMSRelSize"
        Me.numBaselineRefMSRelSize.Size = New System.Drawing.Size(130, 20)
        Me.numBaselineRefMSRelSize.TabIndex = 117
        Me.numBaselineRefMSRelSize.Value = New Decimal(New Integer() {30, 0, 0, 0})
        '
        'chkAddBaselineRefMSConnectingLine
        '
        Me.chkAddBaselineRefMSConnectingLine.AutoSize = True
        Me.chkAddBaselineRefMSConnectingLine.Location = New System.Drawing.Point(14, 135)
        Me.chkAddBaselineRefMSConnectingLine.Name = "chkAddBaselineRefMSConnectingLine"
        Me.chkAddBaselineRefMSConnectingLine.Size = New System.Drawing.Size(189, 17)
        Me.chkAddBaselineRefMSConnectingLine.TabIndex = 95
        Me.chkAddBaselineRefMSConnectingLine.Text = "Add connecting line to main shape"
        Me.chkAddBaselineRefMSConnectingLine.UseVisualStyleBackColor = True
        '
        'cboBaselineRefMSTextAlignment
        '
        Me.cboBaselineRefMSTextAlignment.FormattingEnabled = True
        Me.cboBaselineRefMSTextAlignment.Items.AddRange(New Object() {"Left", "Right", "Top", "Bottom", "Center"})
        Me.cboBaselineRefMSTextAlignment.Location = New System.Drawing.Point(107, 102)
        Me.cboBaselineRefMSTextAlignment.Name = "cboBaselineRefMSTextAlignment"
        Me.cboBaselineRefMSTextAlignment.Size = New System.Drawing.Size(129, 21)
        Me.cboBaselineRefMSTextAlignment.TabIndex = 97
        '
        'Label36
        '
        Me.Label36.AutoSize = True
        Me.Label36.Location = New System.Drawing.Point(10, 75)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(67, 13)
        Me.Label36.TabIndex = 86
        Me.Label36.Text = "Shape color:"
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.Location = New System.Drawing.Point(11, 105)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(79, 13)
        Me.Label30.TabIndex = 96
        Me.Label30.Text = "Text alignment:"
        '
        'Label33
        '
        Me.Label33.AutoSize = True
        Me.Label33.Location = New System.Drawing.Point(10, 45)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(87, 13)
        Me.Label33.TabIndex = 93
        Me.Label33.Text = "Relative size (%):"
        '
        'cboBaselineRefMSShapeStyle
        '
        Me.cboBaselineRefMSShapeStyle.FormattingEnabled = True
        Me.cboBaselineRefMSShapeStyle.Items.AddRange(New Object() {"Diamond", "Star", "Up Triangle", "Down Triangle", "Circle", "Up Arrow", "Down Arrow"})
        Me.cboBaselineRefMSShapeStyle.Location = New System.Drawing.Point(106, 12)
        Me.cboBaselineRefMSShapeStyle.Name = "cboBaselineRefMSShapeStyle"
        Me.cboBaselineRefMSShapeStyle.Size = New System.Drawing.Size(130, 21)
        Me.cboBaselineRefMSShapeStyle.TabIndex = 89
        Me.cboBaselineRefMSShapeStyle.Text = "Diamond"
        '
        'Label35
        '
        Me.Label35.AutoSize = True
        Me.Label35.Location = New System.Drawing.Point(10, 15)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(65, 13)
        Me.Label35.TabIndex = 90
        Me.Label35.Text = "Shape style:"
        '
        'TabPage11
        '
        Me.TabPage11.Controls.Add(Me.ElementHost10)
        Me.TabPage11.Controls.Add(Me.numDeadlineRefMSRelSize)
        Me.TabPage11.Controls.Add(Me.chkAddDeadlineRefMSConnectingLine)
        Me.TabPage11.Controls.Add(Me.cboDeadlineRefMSTextAlignment)
        Me.TabPage11.Controls.Add(Me.Label60)
        Me.TabPage11.Controls.Add(Me.Label61)
        Me.TabPage11.Controls.Add(Me.Label63)
        Me.TabPage11.Controls.Add(Me.cboDeadlineRefMSShapeStyle)
        Me.TabPage11.Controls.Add(Me.Label64)
        Me.TabPage11.Location = New System.Drawing.Point(4, 22)
        Me.TabPage11.Name = "TabPage11"
        Me.TabPage11.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage11.Size = New System.Drawing.Size(243, 161)
        Me.TabPage11.TabIndex = 1
        Me.TabPage11.Text = "Deadline"
        Me.TabPage11.UseVisualStyleBackColor = True
        '
        'ElementHost10
        '
        Me.ElementHost10.Location = New System.Drawing.Point(105, 72)
        Me.ElementHost10.Name = "ElementHost10"
        Me.ElementHost10.Size = New System.Drawing.Size(131, 22)
        Me.ElementHost10.TabIndex = 128
        Me.ElementHost10.Text = "ElementHost10"
        Me.ElementHost10.Child = Me.cpDeadlineRefMSColor
        '
        'numDeadlineRefMSRelSize
        '
        Me.numDeadlineRefMSRelSize.Location = New System.Drawing.Point(106, 43)
        Me.numDeadlineRefMSRelSize.Minimum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.numDeadlineRefMSRelSize.Name = "numDeadlineRefMSRelSize"
        Me.numDeadlineRefMSRelSize.Size = New System.Drawing.Size(130, 20)
        Me.numDeadlineRefMSRelSize.TabIndex = 127
        Me.numDeadlineRefMSRelSize.Value = New Decimal(New Integer() {30, 0, 0, 0})
        '
        'chkAddDeadlineRefMSConnectingLine
        '
        Me.chkAddDeadlineRefMSConnectingLine.AutoSize = True
        Me.chkAddDeadlineRefMSConnectingLine.Location = New System.Drawing.Point(14, 135)
        Me.chkAddDeadlineRefMSConnectingLine.Name = "chkAddDeadlineRefMSConnectingLine"
        Me.chkAddDeadlineRefMSConnectingLine.Size = New System.Drawing.Size(189, 17)
        Me.chkAddDeadlineRefMSConnectingLine.TabIndex = 124
        Me.chkAddDeadlineRefMSConnectingLine.Text = "Add connecting line to main shape"
        Me.chkAddDeadlineRefMSConnectingLine.UseVisualStyleBackColor = True
        '
        'cboDeadlineRefMSTextAlignment
        '
        Me.cboDeadlineRefMSTextAlignment.FormattingEnabled = True
        Me.cboDeadlineRefMSTextAlignment.Items.AddRange(New Object() {"Left", "Right", "Top", "Bottom", "Center"})
        Me.cboDeadlineRefMSTextAlignment.Location = New System.Drawing.Point(107, 102)
        Me.cboDeadlineRefMSTextAlignment.Name = "cboDeadlineRefMSTextAlignment"
        Me.cboDeadlineRefMSTextAlignment.Size = New System.Drawing.Size(129, 21)
        Me.cboDeadlineRefMSTextAlignment.TabIndex = 126
        '
        'Label60
        '
        Me.Label60.AutoSize = True
        Me.Label60.Location = New System.Drawing.Point(10, 75)
        Me.Label60.Name = "Label60"
        Me.Label60.Size = New System.Drawing.Size(67, 13)
        Me.Label60.TabIndex = 118
        Me.Label60.Text = "Shape color:"
        '
        'Label61
        '
        Me.Label61.AutoSize = True
        Me.Label61.Location = New System.Drawing.Point(11, 105)
        Me.Label61.Name = "Label61"
        Me.Label61.Size = New System.Drawing.Size(79, 13)
        Me.Label61.TabIndex = 125
        Me.Label61.Text = "Text alignment:"
        '
        'Label63
        '
        Me.Label63.AutoSize = True
        Me.Label63.Location = New System.Drawing.Point(10, 45)
        Me.Label63.Name = "Label63"
        Me.Label63.Size = New System.Drawing.Size(87, 13)
        Me.Label63.TabIndex = 123
        Me.Label63.Text = "Relative size (%):"
        '
        'cboDeadlineRefMSShapeStyle
        '
        Me.cboDeadlineRefMSShapeStyle.FormattingEnabled = True
        Me.cboDeadlineRefMSShapeStyle.Items.AddRange(New Object() {"Diamond", "Star", "Up Triangle", "Down Triangle", "Circle", "Up Arrow", "Down Arrow"})
        Me.cboDeadlineRefMSShapeStyle.Location = New System.Drawing.Point(106, 12)
        Me.cboDeadlineRefMSShapeStyle.Name = "cboDeadlineRefMSShapeStyle"
        Me.cboDeadlineRefMSShapeStyle.Size = New System.Drawing.Size(130, 21)
        Me.cboDeadlineRefMSShapeStyle.TabIndex = 121
        Me.cboDeadlineRefMSShapeStyle.Text = "Diamond"
        '
        'Label64
        '
        Me.Label64.AutoSize = True
        Me.Label64.Location = New System.Drawing.Point(10, 15)
        Me.Label64.Name = "Label64"
        Me.Label64.Size = New System.Drawing.Size(65, 13)
        Me.Label64.TabIndex = 122
        Me.Label64.Text = "Shape style:"
        '
        'TabPage14
        '
        Me.TabPage14.Controls.Add(Me.ElementHost11)
        Me.TabPage14.Controls.Add(Me.numOtherRefMSRelSize)
        Me.TabPage14.Controls.Add(Me.chkAddOtherRefMSConnectingLine)
        Me.TabPage14.Controls.Add(Me.cboOtherRefMSTextAlignment)
        Me.TabPage14.Controls.Add(Me.Label65)
        Me.TabPage14.Controls.Add(Me.Label66)
        Me.TabPage14.Controls.Add(Me.Label68)
        Me.TabPage14.Controls.Add(Me.cboOtherRefMSShapeStyle)
        Me.TabPage14.Controls.Add(Me.Label69)
        Me.TabPage14.Location = New System.Drawing.Point(4, 22)
        Me.TabPage14.Name = "TabPage14"
        Me.TabPage14.Size = New System.Drawing.Size(243, 161)
        Me.TabPage14.TabIndex = 2
        Me.TabPage14.Text = "Other"
        Me.TabPage14.UseVisualStyleBackColor = True
        '
        'ElementHost11
        '
        Me.ElementHost11.Location = New System.Drawing.Point(105, 71)
        Me.ElementHost11.Name = "ElementHost11"
        Me.ElementHost11.Size = New System.Drawing.Size(131, 22)
        Me.ElementHost11.TabIndex = 128
        Me.ElementHost11.Text = "ElementHost11"
        Me.ElementHost11.Child = Me.cpOtherRefMSColor
        '
        'numOtherRefMSRelSize
        '
        Me.numOtherRefMSRelSize.Location = New System.Drawing.Point(106, 43)
        Me.numOtherRefMSRelSize.Minimum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.numOtherRefMSRelSize.Name = "numOtherRefMSRelSize"
        Me.numOtherRefMSRelSize.Size = New System.Drawing.Size(130, 20)
        Me.numOtherRefMSRelSize.TabIndex = 127
        Me.numOtherRefMSRelSize.Value = New Decimal(New Integer() {30, 0, 0, 0})
        '
        'chkAddOtherRefMSConnectingLine
        '
        Me.chkAddOtherRefMSConnectingLine.AutoSize = True
        Me.chkAddOtherRefMSConnectingLine.Location = New System.Drawing.Point(14, 135)
        Me.chkAddOtherRefMSConnectingLine.Name = "chkAddOtherRefMSConnectingLine"
        Me.chkAddOtherRefMSConnectingLine.Size = New System.Drawing.Size(189, 17)
        Me.chkAddOtherRefMSConnectingLine.TabIndex = 124
        Me.chkAddOtherRefMSConnectingLine.Text = "Add connecting line to main shape"
        Me.chkAddOtherRefMSConnectingLine.UseVisualStyleBackColor = True
        '
        'cboOtherRefMSTextAlignment
        '
        Me.cboOtherRefMSTextAlignment.FormattingEnabled = True
        Me.cboOtherRefMSTextAlignment.Items.AddRange(New Object() {"Left", "Right", "Top", "Bottom", "Center"})
        Me.cboOtherRefMSTextAlignment.Location = New System.Drawing.Point(107, 102)
        Me.cboOtherRefMSTextAlignment.Name = "cboOtherRefMSTextAlignment"
        Me.cboOtherRefMSTextAlignment.Size = New System.Drawing.Size(129, 21)
        Me.cboOtherRefMSTextAlignment.TabIndex = 126
        '
        'Label65
        '
        Me.Label65.AutoSize = True
        Me.Label65.Location = New System.Drawing.Point(10, 75)
        Me.Label65.Name = "Label65"
        Me.Label65.Size = New System.Drawing.Size(67, 13)
        Me.Label65.TabIndex = 118
        Me.Label65.Text = "Shape color:"
        '
        'Label66
        '
        Me.Label66.AutoSize = True
        Me.Label66.Location = New System.Drawing.Point(11, 105)
        Me.Label66.Name = "Label66"
        Me.Label66.Size = New System.Drawing.Size(79, 13)
        Me.Label66.TabIndex = 125
        Me.Label66.Text = "Text alignment:"
        '
        'Label68
        '
        Me.Label68.AutoSize = True
        Me.Label68.Location = New System.Drawing.Point(10, 45)
        Me.Label68.Name = "Label68"
        Me.Label68.Size = New System.Drawing.Size(87, 13)
        Me.Label68.TabIndex = 123
        Me.Label68.Text = "Relative size (%):"
        '
        'cboOtherRefMSShapeStyle
        '
        Me.cboOtherRefMSShapeStyle.FormattingEnabled = True
        Me.cboOtherRefMSShapeStyle.Items.AddRange(New Object() {"Diamond", "Star", "Up Triangle", "Down Triangle", "Circle", "Up Arrow", "Down Arrow"})
        Me.cboOtherRefMSShapeStyle.Location = New System.Drawing.Point(106, 12)
        Me.cboOtherRefMSShapeStyle.Name = "cboOtherRefMSShapeStyle"
        Me.cboOtherRefMSShapeStyle.Size = New System.Drawing.Size(130, 21)
        Me.cboOtherRefMSShapeStyle.TabIndex = 121
        Me.cboOtherRefMSShapeStyle.Text = "Diamond"
        '
        'Label69
        '
        Me.Label69.AutoSize = True
        Me.Label69.Location = New System.Drawing.Point(10, 15)
        Me.Label69.Name = "Label69"
        Me.Label69.Size = New System.Drawing.Size(65, 13)
        Me.Label69.TabIndex = 122
        Me.Label69.Text = "Shape style:"
        '
        'grpRefTask
        '
        Me.grpRefTask.Controls.Add(Me.TabControl3)
        Me.grpRefTask.Location = New System.Drawing.Point(14, 12)
        Me.grpRefTask.Name = "grpRefTask"
        Me.grpRefTask.Size = New System.Drawing.Size(257, 185)
        Me.grpRefTask.TabIndex = 97
        Me.grpRefTask.TabStop = False
        Me.grpRefTask.Text = "Reference Task Default Options"
        '
        'TabControl3
        '
        Me.TabControl3.Controls.Add(Me.TabPage13)
        Me.TabControl3.Controls.Add(Me.TabPage12)
        Me.TabControl3.Location = New System.Drawing.Point(5, 17)
        Me.TabControl3.Name = "TabControl3"
        Me.TabControl3.SelectedIndex = 0
        Me.TabControl3.Size = New System.Drawing.Size(251, 160)
        Me.TabControl3.TabIndex = 100
        '
        'TabPage13
        '
        Me.TabPage13.Controls.Add(Me.ElementHost7)
        Me.TabPage13.Controls.Add(Me.numBaselineRefTaskRelSize)
        Me.TabPage13.Controls.Add(Me.Label31)
        Me.TabPage13.Controls.Add(Me.cboBaselineRefTaskTextAlignment)
        Me.TabPage13.Controls.Add(Me.Label32)
        Me.TabPage13.Controls.Add(Me.Label28)
        Me.TabPage13.Controls.Add(Me.Label29)
        Me.TabPage13.Controls.Add(Me.cboBaselineRefTaskShapeStyle)
        Me.TabPage13.Location = New System.Drawing.Point(4, 22)
        Me.TabPage13.Name = "TabPage13"
        Me.TabPage13.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage13.Size = New System.Drawing.Size(243, 134)
        Me.TabPage13.TabIndex = 1
        Me.TabPage13.Text = "Baseline"
        Me.TabPage13.UseVisualStyleBackColor = True
        '
        'ElementHost7
        '
        Me.ElementHost7.Location = New System.Drawing.Point(106, 71)
        Me.ElementHost7.Name = "ElementHost7"
        Me.ElementHost7.Size = New System.Drawing.Size(131, 22)
        Me.ElementHost7.TabIndex = 117
        Me.ElementHost7.Text = "ElementHost7"
        Me.ElementHost7.Child = Me.cpBLRefTaskColor
        '
        'numBaselineRefTaskRelSize
        '
        Me.numBaselineRefTaskRelSize.Location = New System.Drawing.Point(106, 43)
        Me.numBaselineRefTaskRelSize.Minimum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.numBaselineRefTaskRelSize.Name = "numBaselineRefTaskRelSize"
        Me.numBaselineRefTaskRelSize.Size = New System.Drawing.Size(131, 20)
        Me.numBaselineRefTaskRelSize.TabIndex = 116
        Me.numBaselineRefTaskRelSize.Value = New Decimal(New Integer() {30, 0, 0, 0})
        '
        'Label31
        '
        Me.Label31.AutoSize = True
        Me.Label31.Location = New System.Drawing.Point(10, 15)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(65, 13)
        Me.Label31.TabIndex = 109
        Me.Label31.Text = "Shape style:"
        '
        'cboBaselineRefTaskTextAlignment
        '
        Me.cboBaselineRefTaskTextAlignment.FormattingEnabled = True
        Me.cboBaselineRefTaskTextAlignment.Items.AddRange(New Object() {"Left", "Right", "Top", "Bottom", "Center"})
        Me.cboBaselineRefTaskTextAlignment.Location = New System.Drawing.Point(106, 102)
        Me.cboBaselineRefTaskTextAlignment.Name = "cboBaselineRefTaskTextAlignment"
        Me.cboBaselineRefTaskTextAlignment.Size = New System.Drawing.Size(131, 21)
        Me.cboBaselineRefTaskTextAlignment.TabIndex = 115
        '
        'Label32
        '
        Me.Label32.AutoSize = True
        Me.Label32.Location = New System.Drawing.Point(11, 75)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(67, 13)
        Me.Label32.TabIndex = 105
        Me.Label32.Text = "Shape color:"
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Location = New System.Drawing.Point(10, 105)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(79, 13)
        Me.Label28.TabIndex = 114
        Me.Label28.Text = "Text alignment:"
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.Location = New System.Drawing.Point(10, 45)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(87, 13)
        Me.Label29.TabIndex = 112
        Me.Label29.Text = "Relative size (%):"
        '
        'cboBaselineRefTaskShapeStyle
        '
        Me.cboBaselineRefTaskShapeStyle.FormattingEnabled = True
        Me.cboBaselineRefTaskShapeStyle.Items.AddRange(New Object() {"Rectangle", "Rounded Rectangle"})
        Me.cboBaselineRefTaskShapeStyle.Location = New System.Drawing.Point(106, 12)
        Me.cboBaselineRefTaskShapeStyle.Name = "cboBaselineRefTaskShapeStyle"
        Me.cboBaselineRefTaskShapeStyle.Size = New System.Drawing.Size(131, 21)
        Me.cboBaselineRefTaskShapeStyle.TabIndex = 108
        Me.cboBaselineRefTaskShapeStyle.Text = "Rectangle"
        '
        'TabPage12
        '
        Me.TabPage12.Controls.Add(Me.ElementHost9)
        Me.TabPage12.Controls.Add(Me.numOtherRefTaskRelSize)
        Me.TabPage12.Controls.Add(Me.Label55)
        Me.TabPage12.Controls.Add(Me.cboOtherRefTaskTextAlignment)
        Me.TabPage12.Controls.Add(Me.Label56)
        Me.TabPage12.Controls.Add(Me.Label57)
        Me.TabPage12.Controls.Add(Me.Label58)
        Me.TabPage12.Controls.Add(Me.cboOtherRefTaskShapeStyle)
        Me.TabPage12.Location = New System.Drawing.Point(4, 22)
        Me.TabPage12.Name = "TabPage12"
        Me.TabPage12.Size = New System.Drawing.Size(243, 134)
        Me.TabPage12.TabIndex = 2
        Me.TabPage12.Text = "Other"
        Me.TabPage12.UseVisualStyleBackColor = True
        '
        'ElementHost9
        '
        Me.ElementHost9.Location = New System.Drawing.Point(106, 71)
        Me.ElementHost9.Name = "ElementHost9"
        Me.ElementHost9.Size = New System.Drawing.Size(131, 22)
        Me.ElementHost9.TabIndex = 126
        Me.ElementHost9.Text = "ElementHost9"
        Me.ElementHost9.Child = Me.cpOtherRefTaskColor
        '
        'numOtherRefTaskRelSize
        '
        Me.numOtherRefTaskRelSize.Location = New System.Drawing.Point(106, 43)
        Me.numOtherRefTaskRelSize.Minimum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.numOtherRefTaskRelSize.Name = "numOtherRefTaskRelSize"
        Me.numOtherRefTaskRelSize.Size = New System.Drawing.Size(131, 20)
        Me.numOtherRefTaskRelSize.TabIndex = 125
        Me.numOtherRefTaskRelSize.Value = New Decimal(New Integer() {30, 0, 0, 0})
        '
        'Label55
        '
        Me.Label55.AutoSize = True
        Me.Label55.Location = New System.Drawing.Point(10, 15)
        Me.Label55.Name = "Label55"
        Me.Label55.Size = New System.Drawing.Size(65, 13)
        Me.Label55.TabIndex = 121
        Me.Label55.Text = "Shape style:"
        '
        'cboOtherRefTaskTextAlignment
        '
        Me.cboOtherRefTaskTextAlignment.FormattingEnabled = True
        Me.cboOtherRefTaskTextAlignment.Items.AddRange(New Object() {"Left", "Right", "Top", "Bottom", "Center"})
        Me.cboOtherRefTaskTextAlignment.Location = New System.Drawing.Point(106, 102)
        Me.cboOtherRefTaskTextAlignment.Name = "cboOtherRefTaskTextAlignment"
        Me.cboOtherRefTaskTextAlignment.Size = New System.Drawing.Size(131, 21)
        Me.cboOtherRefTaskTextAlignment.TabIndex = 124
        '
        'Label56
        '
        Me.Label56.AutoSize = True
        Me.Label56.Location = New System.Drawing.Point(11, 75)
        Me.Label56.Name = "Label56"
        Me.Label56.Size = New System.Drawing.Size(67, 13)
        Me.Label56.TabIndex = 117
        Me.Label56.Text = "Shape color:"
        '
        'Label57
        '
        Me.Label57.AutoSize = True
        Me.Label57.Location = New System.Drawing.Point(10, 105)
        Me.Label57.Name = "Label57"
        Me.Label57.Size = New System.Drawing.Size(79, 13)
        Me.Label57.TabIndex = 123
        Me.Label57.Text = "Text alignment:"
        '
        'Label58
        '
        Me.Label58.AutoSize = True
        Me.Label58.Location = New System.Drawing.Point(10, 45)
        Me.Label58.Name = "Label58"
        Me.Label58.Size = New System.Drawing.Size(87, 13)
        Me.Label58.TabIndex = 122
        Me.Label58.Text = "Relative size (%):"
        '
        'cboOtherRefTaskShapeStyle
        '
        Me.cboOtherRefTaskShapeStyle.FormattingEnabled = True
        Me.cboOtherRefTaskShapeStyle.Items.AddRange(New Object() {"Rectangle", "Rounded Rectangle"})
        Me.cboOtherRefTaskShapeStyle.Location = New System.Drawing.Point(106, 12)
        Me.cboOtherRefTaskShapeStyle.Name = "cboOtherRefTaskShapeStyle"
        Me.cboOtherRefTaskShapeStyle.Size = New System.Drawing.Size(131, 21)
        Me.cboOtherRefTaskShapeStyle.TabIndex = 120
        Me.cboOtherRefTaskShapeStyle.Text = "Rectangle"
        '
        'TabPage4
        '
        Me.TabPage4.AutoScroll = True
        Me.TabPage4.Controls.Add(Me.ElementHost12)
        Me.TabPage4.Controls.Add(Me.numStatusLineWidth)
        Me.TabPage4.Controls.Add(Me.Label48)
        Me.TabPage4.Controls.Add(Me.Label34)
        Me.TabPage4.Controls.Add(Me.cboStatusLineStyle)
        Me.TabPage4.Controls.Add(Me.Label37)
        Me.TabPage4.Location = New System.Drawing.Point(104, 4)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Size = New System.Drawing.Size(289, 474)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "Status Lines"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'ElementHost12
        '
        Me.ElementHost12.Location = New System.Drawing.Point(101, 71)
        Me.ElementHost12.Name = "ElementHost12"
        Me.ElementHost12.Size = New System.Drawing.Size(105, 22)
        Me.ElementHost12.TabIndex = 118
        Me.ElementHost12.Text = "ElementHost12"
        Me.ElementHost12.Child = Me.cpStatusLineColor
        '
        'numStatusLineWidth
        '
        Me.numStatusLineWidth.DecimalPlaces = 2
        Me.numStatusLineWidth.Increment = New Decimal(New Integer() {25, 0, 0, 131072})
        Me.numStatusLineWidth.Location = New System.Drawing.Point(101, 43)
        Me.numStatusLineWidth.Maximum = New Decimal(New Integer() {6, 0, 0, 0})
        Me.numStatusLineWidth.Minimum = New Decimal(New Integer() {25, 0, 0, 131072})
        Me.numStatusLineWidth.Name = "numStatusLineWidth"
        Me.numStatusLineWidth.Size = New System.Drawing.Size(105, 20)
        Me.numStatusLineWidth.TabIndex = 56
        Me.numStatusLineWidth.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label48
        '
        Me.Label48.Location = New System.Drawing.Point(15, 45)
        Me.Label48.Name = "Label48"
        Me.Label48.Size = New System.Drawing.Size(69, 18)
        Me.Label48.TabIndex = 55
        Me.Label48.Text = "Line weight:"
        '
        'Label34
        '
        Me.Label34.AutoSize = True
        Me.Label34.Location = New System.Drawing.Point(15, 75)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(56, 13)
        Me.Label34.TabIndex = 12
        Me.Label34.Text = "Line color:"
        '
        'cboStatusLineStyle
        '
        Me.cboStatusLineStyle.FormattingEnabled = True
        Me.cboStatusLineStyle.Items.AddRange(New Object() {"Dashed", "Dotted", "Solid"})
        Me.cboStatusLineStyle.Location = New System.Drawing.Point(101, 12)
        Me.cboStatusLineStyle.Name = "cboStatusLineStyle"
        Me.cboStatusLineStyle.Size = New System.Drawing.Size(105, 21)
        Me.cboStatusLineStyle.TabIndex = 11
        Me.cboStatusLineStyle.Text = "Dashed"
        '
        'Label37
        '
        Me.Label37.AutoSize = True
        Me.Label37.Location = New System.Drawing.Point(15, 15)
        Me.Label37.Name = "Label37"
        Me.Label37.Size = New System.Drawing.Size(54, 13)
        Me.Label37.TabIndex = 10
        Me.Label37.Text = "Line style:"
        '
        'TabPage7
        '
        Me.TabPage7.AutoScroll = True
        Me.TabPage7.Controls.Add(Me.chkAutoShrink)
        Me.TabPage7.Location = New System.Drawing.Point(104, 4)
        Me.TabPage7.Name = "TabPage7"
        Me.TabPage7.Size = New System.Drawing.Size(289, 474)
        Me.TabPage7.TabIndex = 6
        Me.TabPage7.Text = "Advanced"
        Me.TabPage7.UseVisualStyleBackColor = True
        '
        'chkAutoShrink
        '
        Me.chkAutoShrink.Location = New System.Drawing.Point(15, 15)
        Me.chkAutoShrink.Name = "chkAutoShrink"
        Me.chkAutoShrink.Size = New System.Drawing.Size(217, 43)
        Me.chkAutoShrink.TabIndex = 0
        Me.chkAutoShrink.Text = "Automatically shrink shape heights to fit onto slide when evening spacing"
        Me.chkAutoShrink.UseVisualStyleBackColor = True
        '
        'TabPage9
        '
        Me.TabPage9.Controls.Add(Me.btnOpenSettingsTemplatesLocation)
        Me.TabPage9.Controls.Add(Me.btnRestoreDefaultSettings)
        Me.TabPage9.Controls.Add(Me.btnImportSettingsTemplate)
        Me.TabPage9.Controls.Add(Me.btnSaveCurrentSettingsToTemplate)
        Me.TabPage9.Controls.Add(Me.btnApplySettingsTemplate)
        Me.TabPage9.Controls.Add(Me.Label62)
        Me.TabPage9.Controls.Add(Me.lstSettingsTemplates)
        Me.TabPage9.Location = New System.Drawing.Point(104, 4)
        Me.TabPage9.Name = "TabPage9"
        Me.TabPage9.Size = New System.Drawing.Size(289, 474)
        Me.TabPage9.TabIndex = 8
        Me.TabPage9.Text = "Settings Templates"
        Me.TabPage9.UseVisualStyleBackColor = True
        '
        'btnOpenSettingsTemplatesLocation
        '
        Me.btnOpenSettingsTemplatesLocation.Location = New System.Drawing.Point(18, 325)
        Me.btnOpenSettingsTemplatesLocation.Name = "btnOpenSettingsTemplatesLocation"
        Me.btnOpenSettingsTemplatesLocation.Size = New System.Drawing.Size(253, 23)
        Me.btnOpenSettingsTemplatesLocation.TabIndex = 7
        Me.btnOpenSettingsTemplatesLocation.Text = "Open Settings Templates in File Explorer"
        Me.btnOpenSettingsTemplatesLocation.UseVisualStyleBackColor = True
        '
        'btnRestoreDefaultSettings
        '
        Me.btnRestoreDefaultSettings.Location = New System.Drawing.Point(146, 276)
        Me.btnRestoreDefaultSettings.Name = "btnRestoreDefaultSettings"
        Me.btnRestoreDefaultSettings.Size = New System.Drawing.Size(125, 43)
        Me.btnRestoreDefaultSettings.TabIndex = 5
        Me.btnRestoreDefaultSettings.Text = "Restore Default Settings"
        Me.btnRestoreDefaultSettings.UseVisualStyleBackColor = True
        '
        'btnImportSettingsTemplate
        '
        Me.btnImportSettingsTemplate.Location = New System.Drawing.Point(18, 276)
        Me.btnImportSettingsTemplate.Name = "btnImportSettingsTemplate"
        Me.btnImportSettingsTemplate.Size = New System.Drawing.Size(125, 43)
        Me.btnImportSettingsTemplate.TabIndex = 4
        Me.btnImportSettingsTemplate.Text = "Import Settings Template"
        Me.btnImportSettingsTemplate.UseVisualStyleBackColor = True
        '
        'btnSaveCurrentSettingsToTemplate
        '
        Me.btnSaveCurrentSettingsToTemplate.Location = New System.Drawing.Point(146, 227)
        Me.btnSaveCurrentSettingsToTemplate.Name = "btnSaveCurrentSettingsToTemplate"
        Me.btnSaveCurrentSettingsToTemplate.Size = New System.Drawing.Size(125, 43)
        Me.btnSaveCurrentSettingsToTemplate.TabIndex = 3
        Me.btnSaveCurrentSettingsToTemplate.Text = "Save Current Settings as New Template"
        Me.btnSaveCurrentSettingsToTemplate.UseVisualStyleBackColor = True
        '
        'btnApplySettingsTemplate
        '
        Me.btnApplySettingsTemplate.Location = New System.Drawing.Point(18, 227)
        Me.btnApplySettingsTemplate.Name = "btnApplySettingsTemplate"
        Me.btnApplySettingsTemplate.Size = New System.Drawing.Size(125, 43)
        Me.btnApplySettingsTemplate.TabIndex = 2
        Me.btnApplySettingsTemplate.Text = "Apply Selected Template"
        Me.btnApplySettingsTemplate.UseVisualStyleBackColor = True
        '
        'Label62
        '
        Me.Label62.AutoSize = True
        Me.Label62.Location = New System.Drawing.Point(15, 15)
        Me.Label62.Name = "Label62"
        Me.Label62.Size = New System.Drawing.Size(93, 13)
        Me.Label62.TabIndex = 1
        Me.Label62.Text = "Saved Templates:"
        '
        'lstSettingsTemplates
        '
        Me.lstSettingsTemplates.FormattingEnabled = True
        Me.lstSettingsTemplates.Location = New System.Drawing.Point(18, 35)
        Me.lstSettingsTemplates.Name = "lstSettingsTemplates"
        Me.lstSettingsTemplates.Size = New System.Drawing.Size(253, 186)
        Me.lstSettingsTemplates.TabIndex = 0
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(254, 491)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(147, 23)
        Me.btnClose.TabIndex = 22
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'btnAccept
        '
        Me.btnAccept.Location = New System.Drawing.Point(101, 491)
        Me.btnAccept.Name = "btnAccept"
        Me.btnAccept.Size = New System.Drawing.Size(147, 23)
        Me.btnAccept.TabIndex = 21
        Me.btnAccept.Text = "Save Settings"
        Me.btnAccept.UseVisualStyleBackColor = True
        '
        'frmTimelineAndTaskDefaultOptions
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(406, 522)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnAccept)
        Me.Controls.Add(Me.TabControl1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmTimelineAndTaskDefaultOptions"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Set Default Options"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage8.ResumeLayout(False)
        Me.GroupBox15.ResumeLayout(False)
        Me.GroupBox15.PerformLayout()
        Me.GroupBox14.ResumeLayout(False)
        Me.GroupBox14.PerformLayout()
        Me.GroupBox13.ResumeLayout(False)
        Me.GroupBox13.PerformLayout()
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox8.PerformLayout()
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        CType(Me.nudTaskHeight, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudTaskTopMargin, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        CType(Me.numGanttLineWidth, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        Me.GroupBox12.ResumeLayout(False)
        Me.GroupBox12.PerformLayout()
        Me.GroupBox11.ResumeLayout(False)
        Me.GroupBox11.PerformLayout()
        Me.GroupBox10.ResumeLayout(False)
        Me.GroupBox10.PerformLayout()
        CType(Me.nudSwimlaneOutlineWidth, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox9.ResumeLayout(False)
        Me.GroupBox9.PerformLayout()
        Me.TabPage5.ResumeLayout(False)
        Me.TabPage5.PerformLayout()
        Me.TabPage6.ResumeLayout(False)
        Me.grpRefMS.ResumeLayout(False)
        Me.tabRefMilestoneOptions.ResumeLayout(False)
        Me.TabPage10.ResumeLayout(False)
        Me.TabPage10.PerformLayout()
        CType(Me.numBaselineRefMSRelSize, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage11.ResumeLayout(False)
        Me.TabPage11.PerformLayout()
        CType(Me.numDeadlineRefMSRelSize, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage14.ResumeLayout(False)
        Me.TabPage14.PerformLayout()
        CType(Me.numOtherRefMSRelSize, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpRefTask.ResumeLayout(False)
        Me.TabControl3.ResumeLayout(False)
        Me.TabPage13.ResumeLayout(False)
        Me.TabPage13.PerformLayout()
        CType(Me.numBaselineRefTaskRelSize, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage12.ResumeLayout(False)
        Me.TabPage12.PerformLayout()
        CType(Me.numOtherRefTaskRelSize, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage4.ResumeLayout(False)
        Me.TabPage4.PerformLayout()
        CType(Me.numStatusLineWidth, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage7.ResumeLayout(False)
        Me.TabPage9.ResumeLayout(False)
        Me.TabPage9.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
End Class

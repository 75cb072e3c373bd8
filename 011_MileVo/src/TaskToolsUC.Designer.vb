Partial Class TaskToolsUC
    Inherits System.Windows.Forms.UserControl

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.spltDisplayType = New System.Windows.Forms.SplitContainer()
        Me.lblDisplayType = New System.Windows.Forms.Label()
        Me.btnSeeDisplayExamples = New System.Windows.Forms.Button()
        Me.grpGanttOptions = New System.Windows.Forms.GroupBox()
        Me.lblMSPGanttTextField = New System.Windows.Forms.Label()
        Me.cboMSPGanttTextField = New System.Windows.Forms.ComboBox()
        Me.numGanttLineWidth = New System.Windows.Forms.NumericUpDown()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.lblGanttLineColor = New System.Windows.Forms.Label()
        Me.btnSelectGanttLineColor = New System.Windows.Forms.Button()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.cboGanttLineStyle = New System.Windows.Forms.ComboBox()
        Me.chkAddAdditionalTextGantt = New System.Windows.Forms.CheckBox()
        Me.txtGanttAdditionalText = New System.Windows.Forms.TextBox()
        Me.radDisplayGantt = New System.Windows.Forms.RadioButton()
        Me.radWaterfall = New System.Windows.Forms.RadioButton()
        Me.spltDateOptions = New System.Windows.Forms.SplitContainer()
        Me.lblDateOptions = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.cboDisplayDateFormat = New System.Windows.Forms.ComboBox()
        Me.chkFinishDateRight = New System.Windows.Forms.CheckBox()
        Me.chkFinishDateLeft = New System.Windows.Forms.CheckBox()
        Me.chkStartDateLeft = New System.Windows.Forms.CheckBox()
        Me.chkStartDateRight = New System.Windows.Forms.CheckBox()
        Me.spltMarginAndHeight = New System.Windows.Forms.SplitContainer()
        Me.lblTopMarginAndHeight = New System.Windows.Forms.Label()
        Me.numUpDownHeight = New System.Windows.Forms.NumericUpDown()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.numUpDownTopMargin = New System.Windows.Forms.NumericUpDown()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.spltBasics = New System.Windows.Forms.SplitContainer()
        Me.lblBasics = New System.Windows.Forms.Label()
        Me.panelMSProjectLink = New System.Windows.Forms.Panel()
        Me.btnBrowseForMSPFile = New System.Windows.Forms.Button()
        Me.cboMSProjectFileNames = New System.Windows.Forms.ComboBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtMSPLinkUIDs = New System.Windows.Forms.TextBox()
        Me.cboMSPCodeField = New System.Windows.Forms.ComboBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.cboMSPNameField = New System.Windows.Forms.ComboBox()
        Me.lblBasicsTextAlignment = New System.Windows.Forms.Label()
        Me.panelManualEntry = New System.Windows.Forms.Panel()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.dtStart = New System.Windows.Forms.DateTimePicker()
        Me.cboTaskType = New System.Windows.Forms.ComboBox()
        Me.txtTaskText = New System.Windows.Forms.TextBox()
        Me.lblStart = New System.Windows.Forms.Label()
        Me.lblTaskText = New System.Windows.Forms.Label()
        Me.dtFinish = New System.Windows.Forms.DateTimePicker()
        Me.lblTaskFinish = New System.Windows.Forms.Label()
        Me.radLinkToMSP = New System.Windows.Forms.RadioButton()
        Me.radManuallyEntry = New System.Windows.Forms.RadioButton()
        Me.cboTextAlignment = New System.Windows.Forms.ComboBox()
        Me.spltShapeStyles = New System.Windows.Forms.SplitContainer()
        Me.lblShapeStyle = New System.Windows.Forms.Label()
        Me.tabShapeStyles = New System.Windows.Forms.TabControl()
        Me.tab1ShapeOptions = New System.Windows.Forms.TabPage()
        Me.cboTaskShapeStyle = New System.Windows.Forms.ComboBox()
        Me.lblTaskShapeStyleType = New System.Windows.Forms.Label()
        Me.spltShapeEffects = New System.Windows.Forms.SplitContainer()
        Me.lblShapeEffects = New System.Windows.Forms.Label()
        Me.chkAddTopBevel = New System.Windows.Forms.CheckBox()
        Me.chkAddshadow = New System.Windows.Forms.CheckBox()
        Me.spltShapeOutline = New System.Windows.Forms.SplitContainer()
        Me.lblShapeOutline = New System.Windows.Forms.Label()
        Me.numUpDownOutlineWidth = New System.Windows.Forms.NumericUpDown()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.radIncludeOutline = New System.Windows.Forms.RadioButton()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.lblOutlineColor = New System.Windows.Forms.Label()
        Me.btnSelectOutlineColor = New System.Windows.Forms.Button()
        Me.radNoOutline = New System.Windows.Forms.RadioButton()
        Me.spltShapeFill = New System.Windows.Forms.SplitContainer()
        Me.lblShapeFill = New System.Windows.Forms.Label()
        Me.lblRightShapeColor = New System.Windows.Forms.Label()
        Me.lblRightShapeFillColor = New System.Windows.Forms.Label()
        Me.btnSelectRightShapeColor = New System.Windows.Forms.Button()
        Me.lblLeftShapeColor = New System.Windows.Forms.Label()
        Me.lblLeftShapeFillColor = New System.Windows.Forms.Label()
        Me.btnSelectLeftShapeColor = New System.Windows.Forms.Button()
        Me.radGradientFill = New System.Windows.Forms.RadioButton()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.radSolidFill = New System.Windows.Forms.RadioButton()
        Me.lblFillColor = New System.Windows.Forms.Label()
        Me.btnSelectFillColor = New System.Windows.Forms.Button()
        Me.tab2ShapeTextOptions = New System.Windows.Forms.TabPage()
        Me.cboFontSize = New System.Windows.Forms.ComboBox()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.chkUnderline = New System.Windows.Forms.CheckBox()
        Me.chkItalic = New System.Windows.Forms.CheckBox()
        Me.chkBold = New System.Windows.Forms.CheckBox()
        Me.btnSelectFontColor = New System.Windows.Forms.Button()
        Me.lblFontColor = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.chkFollowLegend = New System.Windows.Forms.CheckBox()
        Me.chkAddLegend = New System.Windows.Forms.CheckBox()
        Me.spltAdvancedOptions = New System.Windows.Forms.SplitContainer()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.btnShowAdvancedOptions = New System.Windows.Forms.Button()
        Me.btnMake = New System.Windows.Forms.Button()
        CType(Me.spltDisplayType, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.spltDisplayType.Panel1.SuspendLayout()
        Me.spltDisplayType.Panel2.SuspendLayout()
        Me.spltDisplayType.SuspendLayout()
        Me.grpGanttOptions.SuspendLayout()
        CType(Me.numGanttLineWidth, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.spltDateOptions, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.spltDateOptions.Panel1.SuspendLayout()
        Me.spltDateOptions.Panel2.SuspendLayout()
        Me.spltDateOptions.SuspendLayout()
        CType(Me.spltMarginAndHeight, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.spltMarginAndHeight.Panel1.SuspendLayout()
        Me.spltMarginAndHeight.Panel2.SuspendLayout()
        Me.spltMarginAndHeight.SuspendLayout()
        CType(Me.numUpDownHeight, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numUpDownTopMargin, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.spltBasics, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.spltBasics.Panel1.SuspendLayout()
        Me.spltBasics.Panel2.SuspendLayout()
        Me.spltBasics.SuspendLayout()
        Me.panelMSProjectLink.SuspendLayout()
        Me.panelManualEntry.SuspendLayout()
        CType(Me.spltShapeStyles, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.spltShapeStyles.Panel1.SuspendLayout()
        Me.spltShapeStyles.Panel2.SuspendLayout()
        Me.spltShapeStyles.SuspendLayout()
        Me.tabShapeStyles.SuspendLayout()
        Me.tab1ShapeOptions.SuspendLayout()
        CType(Me.spltShapeEffects, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.spltShapeEffects.Panel1.SuspendLayout()
        Me.spltShapeEffects.Panel2.SuspendLayout()
        Me.spltShapeEffects.SuspendLayout()
        CType(Me.spltShapeOutline, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.spltShapeOutline.Panel1.SuspendLayout()
        Me.spltShapeOutline.Panel2.SuspendLayout()
        Me.spltShapeOutline.SuspendLayout()
        CType(Me.numUpDownOutlineWidth, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.spltShapeFill, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.spltShapeFill.Panel1.SuspendLayout()
        Me.spltShapeFill.Panel2.SuspendLayout()
        Me.spltShapeFill.SuspendLayout()
        Me.tab2ShapeTextOptions.SuspendLayout()
        CType(Me.spltAdvancedOptions, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.spltAdvancedOptions.Panel1.SuspendLayout()
        Me.spltAdvancedOptions.Panel2.SuspendLayout()
        Me.spltAdvancedOptions.SuspendLayout()
        Me.SuspendLayout()
        '
        'spltDisplayType
        '
        Me.spltDisplayType.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.spltDisplayType.IsSplitterFixed = True
        Me.spltDisplayType.Location = New System.Drawing.Point(3, 445)
        Me.spltDisplayType.Name = "spltDisplayType"
        Me.spltDisplayType.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'spltDisplayType.Panel1
        '
        Me.spltDisplayType.Panel1.Controls.Add(Me.lblDisplayType)
        '
        'spltDisplayType.Panel2
        '
        Me.spltDisplayType.Panel2.Controls.Add(Me.btnSeeDisplayExamples)
        Me.spltDisplayType.Panel2.Controls.Add(Me.grpGanttOptions)
        Me.spltDisplayType.Panel2.Controls.Add(Me.radDisplayGantt)
        Me.spltDisplayType.Panel2.Controls.Add(Me.radWaterfall)
        Me.spltDisplayType.Size = New System.Drawing.Size(259, 288)
        Me.spltDisplayType.SplitterDistance = 25
        Me.spltDisplayType.TabIndex = 51
        '
        'lblDisplayType
        '
        Me.lblDisplayType.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDisplayType.Location = New System.Drawing.Point(4, 4)
        Me.lblDisplayType.Name = "lblDisplayType"
        Me.lblDisplayType.Size = New System.Drawing.Size(253, 20)
        Me.lblDisplayType.TabIndex = 0
        Me.lblDisplayType.Text = "+ Display Type"
        Me.lblDisplayType.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnSeeDisplayExamples
        '
        Me.btnSeeDisplayExamples.Location = New System.Drawing.Point(147, 25)
        Me.btnSeeDisplayExamples.Name = "btnSeeDisplayExamples"
        Me.btnSeeDisplayExamples.Size = New System.Drawing.Size(95, 23)
        Me.btnSeeDisplayExamples.TabIndex = 49
        Me.btnSeeDisplayExamples.Text = "See Examples"
        Me.btnSeeDisplayExamples.UseVisualStyleBackColor = True
        '
        'grpGanttOptions
        '
        Me.grpGanttOptions.Controls.Add(Me.lblMSPGanttTextField)
        Me.grpGanttOptions.Controls.Add(Me.cboMSPGanttTextField)
        Me.grpGanttOptions.Controls.Add(Me.numGanttLineWidth)
        Me.grpGanttOptions.Controls.Add(Me.Label2)
        Me.grpGanttOptions.Controls.Add(Me.Label5)
        Me.grpGanttOptions.Controls.Add(Me.lblGanttLineColor)
        Me.grpGanttOptions.Controls.Add(Me.btnSelectGanttLineColor)
        Me.grpGanttOptions.Controls.Add(Me.Label11)
        Me.grpGanttOptions.Controls.Add(Me.cboGanttLineStyle)
        Me.grpGanttOptions.Controls.Add(Me.chkAddAdditionalTextGantt)
        Me.grpGanttOptions.Controls.Add(Me.txtGanttAdditionalText)
        Me.grpGanttOptions.Location = New System.Drawing.Point(15, 75)
        Me.grpGanttOptions.Name = "grpGanttOptions"
        Me.grpGanttOptions.Size = New System.Drawing.Size(227, 177)
        Me.grpGanttOptions.TabIndex = 48
        Me.grpGanttOptions.TabStop = False
        Me.grpGanttOptions.Text = "Gantt Options"
        '
        'lblMSPGanttTextField
        '
        Me.lblMSPGanttTextField.AutoSize = True
        Me.lblMSPGanttTextField.Location = New System.Drawing.Point(12, 145)
        Me.lblMSPGanttTextField.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblMSPGanttTextField.Name = "lblMSPGanttTextField"
        Me.lblMSPGanttTextField.Size = New System.Drawing.Size(58, 13)
        Me.lblMSPGanttTextField.TabIndex = 50
        Me.lblMSPGanttTextField.Text = "MSP Field:"
        '
        'cboMSPGanttTextField
        '
        Me.cboMSPGanttTextField.FormattingEnabled = True
        Me.cboMSPGanttTextField.Location = New System.Drawing.Point(86, 144)
        Me.cboMSPGanttTextField.Margin = New System.Windows.Forms.Padding(2)
        Me.cboMSPGanttTextField.Name = "cboMSPGanttTextField"
        Me.cboMSPGanttTextField.Size = New System.Drawing.Size(135, 21)
        Me.cboMSPGanttTextField.TabIndex = 49
        '
        'numGanttLineWidth
        '
        Me.numGanttLineWidth.DecimalPlaces = 2
        Me.numGanttLineWidth.Increment = New Decimal(New Integer() {25, 0, 0, 131072})
        Me.numGanttLineWidth.Location = New System.Drawing.Point(140, 90)
        Me.numGanttLineWidth.Maximum = New Decimal(New Integer() {6, 0, 0, 0})
        Me.numGanttLineWidth.Minimum = New Decimal(New Integer() {25, 0, 0, 131072})
        Me.numGanttLineWidth.Name = "numGanttLineWidth"
        Me.numGanttLineWidth.Size = New System.Drawing.Size(81, 20)
        Me.numGanttLineWidth.TabIndex = 48
        Me.numGanttLineWidth.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(6, 92)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(99, 18)
        Me.Label2.TabIndex = 47
        Me.Label2.Text = "Gantt line weight:"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(6, 62)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(81, 13)
        Me.Label5.TabIndex = 44
        Me.Label5.Text = "Gantt line color:"
        '
        'lblGanttLineColor
        '
        Me.lblGanttLineColor.BackColor = System.Drawing.Color.Black
        Me.lblGanttLineColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblGanttLineColor.Location = New System.Drawing.Point(110, 57)
        Me.lblGanttLineColor.Name = "lblGanttLineColor"
        Me.lblGanttLineColor.Size = New System.Drawing.Size(22, 22)
        Me.lblGanttLineColor.TabIndex = 45
        Me.lblGanttLineColor.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnSelectGanttLineColor
        '
        Me.btnSelectGanttLineColor.Location = New System.Drawing.Point(138, 57)
        Me.btnSelectGanttLineColor.Name = "btnSelectGanttLineColor"
        Me.btnSelectGanttLineColor.Size = New System.Drawing.Size(83, 23)
        Me.btnSelectGanttLineColor.TabIndex = 46
        Me.btnSelectGanttLineColor.Text = "Select Color"
        Me.btnSelectGanttLineColor.UseVisualStyleBackColor = True
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(6, 28)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(79, 13)
        Me.Label11.TabIndex = 43
        Me.Label11.Text = "Gantt line style:"
        '
        'cboGanttLineStyle
        '
        Me.cboGanttLineStyle.FormattingEnabled = True
        Me.cboGanttLineStyle.Items.AddRange(New Object() {"Solid", "Dashed", "Dotted"})
        Me.cboGanttLineStyle.Location = New System.Drawing.Point(138, 28)
        Me.cboGanttLineStyle.Name = "cboGanttLineStyle"
        Me.cboGanttLineStyle.Size = New System.Drawing.Size(83, 21)
        Me.cboGanttLineStyle.TabIndex = 42
        Me.cboGanttLineStyle.Text = "Solid"
        '
        'chkAddAdditionalTextGantt
        '
        Me.chkAddAdditionalTextGantt.AutoSize = True
        Me.chkAddAdditionalTextGantt.Location = New System.Drawing.Point(9, 119)
        Me.chkAddAdditionalTextGantt.Name = "chkAddAdditionalTextGantt"
        Me.chkAddAdditionalTextGantt.Size = New System.Drawing.Size(181, 17)
        Me.chkAddAdditionalTextGantt.TabIndex = 4
        Me.chkAddAdditionalTextGantt.Text = "Add additional text to the shape?"
        Me.chkAddAdditionalTextGantt.UseVisualStyleBackColor = True
        '
        'txtGanttAdditionalText
        '
        Me.txtGanttAdditionalText.Enabled = False
        Me.txtGanttAdditionalText.Location = New System.Drawing.Point(9, 144)
        Me.txtGanttAdditionalText.Name = "txtGanttAdditionalText"
        Me.txtGanttAdditionalText.Size = New System.Drawing.Size(212, 20)
        Me.txtGanttAdditionalText.TabIndex = 5
        '
        'radDisplayGantt
        '
        Me.radDisplayGantt.AutoSize = True
        Me.radDisplayGantt.Location = New System.Drawing.Point(15, 40)
        Me.radDisplayGantt.Name = "radDisplayGantt"
        Me.radDisplayGantt.Size = New System.Drawing.Size(51, 17)
        Me.radDisplayGantt.TabIndex = 47
        Me.radDisplayGantt.Text = "Gantt"
        Me.radDisplayGantt.UseVisualStyleBackColor = True
        '
        'radWaterfall
        '
        Me.radWaterfall.AutoSize = True
        Me.radWaterfall.Location = New System.Drawing.Point(15, 10)
        Me.radWaterfall.Name = "radWaterfall"
        Me.radWaterfall.Size = New System.Drawing.Size(67, 17)
        Me.radWaterfall.TabIndex = 46
        Me.radWaterfall.Text = "Waterfall"
        Me.radWaterfall.UseVisualStyleBackColor = True
        '
        'spltDateOptions
        '
        Me.spltDateOptions.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.spltDateOptions.IsSplitterFixed = True
        Me.spltDateOptions.Location = New System.Drawing.Point(3, 842)
        Me.spltDateOptions.Name = "spltDateOptions"
        Me.spltDateOptions.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'spltDateOptions.Panel1
        '
        Me.spltDateOptions.Panel1.Controls.Add(Me.lblDateOptions)
        '
        'spltDateOptions.Panel2
        '
        Me.spltDateOptions.Panel2.Controls.Add(Me.Label19)
        Me.spltDateOptions.Panel2.Controls.Add(Me.cboDisplayDateFormat)
        Me.spltDateOptions.Panel2.Controls.Add(Me.chkFinishDateRight)
        Me.spltDateOptions.Panel2.Controls.Add(Me.chkFinishDateLeft)
        Me.spltDateOptions.Panel2.Controls.Add(Me.chkStartDateLeft)
        Me.spltDateOptions.Panel2.Controls.Add(Me.chkStartDateRight)
        Me.spltDateOptions.Size = New System.Drawing.Size(259, 129)
        Me.spltDateOptions.SplitterDistance = 25
        Me.spltDateOptions.TabIndex = 52
        '
        'lblDateOptions
        '
        Me.lblDateOptions.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDateOptions.Location = New System.Drawing.Point(4, 4)
        Me.lblDateOptions.Name = "lblDateOptions"
        Me.lblDateOptions.Size = New System.Drawing.Size(250, 20)
        Me.lblDateOptions.TabIndex = 0
        Me.lblDateOptions.Text = "+ Dates"
        Me.lblDateOptions.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(15, 70)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(65, 13)
        Me.Label19.TabIndex = 45
        Me.Label19.Text = "Date format:"
        '
        'cboDisplayDateFormat
        '
        Me.cboDisplayDateFormat.Enabled = False
        Me.cboDisplayDateFormat.FormattingEnabled = True
        Me.cboDisplayDateFormat.Location = New System.Drawing.Point(118, 70)
        Me.cboDisplayDateFormat.Name = "cboDisplayDateFormat"
        Me.cboDisplayDateFormat.Size = New System.Drawing.Size(124, 21)
        Me.cboDisplayDateFormat.TabIndex = 44
        Me.cboDisplayDateFormat.Text = "Populate on load"
        '
        'chkFinishDateRight
        '
        Me.chkFinishDateRight.Location = New System.Drawing.Point(115, 40)
        Me.chkFinishDateRight.Name = "chkFinishDateRight"
        Me.chkFinishDateRight.Size = New System.Drawing.Size(108, 17)
        Me.chkFinishDateRight.TabIndex = 3
        Me.chkFinishDateRight.Text = "Add finish right"
        Me.chkFinishDateRight.UseVisualStyleBackColor = True
        '
        'chkFinishDateLeft
        '
        Me.chkFinishDateLeft.Location = New System.Drawing.Point(15, 40)
        Me.chkFinishDateLeft.Name = "chkFinishDateLeft"
        Me.chkFinishDateLeft.Size = New System.Drawing.Size(98, 17)
        Me.chkFinishDateLeft.TabIndex = 5
        Me.chkFinishDateLeft.Text = "Add finish left"
        Me.chkFinishDateLeft.UseVisualStyleBackColor = True
        '
        'chkStartDateLeft
        '
        Me.chkStartDateLeft.Location = New System.Drawing.Point(15, 10)
        Me.chkStartDateLeft.Name = "chkStartDateLeft"
        Me.chkStartDateLeft.Size = New System.Drawing.Size(98, 17)
        Me.chkStartDateLeft.TabIndex = 2
        Me.chkStartDateLeft.Text = "Add start left"
        Me.chkStartDateLeft.UseVisualStyleBackColor = True
        '
        'chkStartDateRight
        '
        Me.chkStartDateRight.Location = New System.Drawing.Point(115, 10)
        Me.chkStartDateRight.Name = "chkStartDateRight"
        Me.chkStartDateRight.Size = New System.Drawing.Size(108, 17)
        Me.chkStartDateRight.TabIndex = 4
        Me.chkStartDateRight.Text = "Add start right"
        Me.chkStartDateRight.UseVisualStyleBackColor = True
        '
        'spltMarginAndHeight
        '
        Me.spltMarginAndHeight.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.spltMarginAndHeight.IsSplitterFixed = True
        Me.spltMarginAndHeight.Location = New System.Drawing.Point(3, 739)
        Me.spltMarginAndHeight.Name = "spltMarginAndHeight"
        Me.spltMarginAndHeight.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'spltMarginAndHeight.Panel1
        '
        Me.spltMarginAndHeight.Panel1.Controls.Add(Me.lblTopMarginAndHeight)
        '
        'spltMarginAndHeight.Panel2
        '
        Me.spltMarginAndHeight.Panel2.Controls.Add(Me.numUpDownHeight)
        Me.spltMarginAndHeight.Panel2.Controls.Add(Me.Label24)
        Me.spltMarginAndHeight.Panel2.Controls.Add(Me.numUpDownTopMargin)
        Me.spltMarginAndHeight.Panel2.Controls.Add(Me.Label23)
        Me.spltMarginAndHeight.Size = New System.Drawing.Size(259, 97)
        Me.spltMarginAndHeight.SplitterDistance = 25
        Me.spltMarginAndHeight.TabIndex = 53
        '
        'lblTopMarginAndHeight
        '
        Me.lblTopMarginAndHeight.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTopMarginAndHeight.Location = New System.Drawing.Point(4, 4)
        Me.lblTopMarginAndHeight.Name = "lblTopMarginAndHeight"
        Me.lblTopMarginAndHeight.Size = New System.Drawing.Size(253, 20)
        Me.lblTopMarginAndHeight.TabIndex = 0
        Me.lblTopMarginAndHeight.Text = "+ Margin and Height"
        Me.lblTopMarginAndHeight.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'numUpDownHeight
        '
        Me.numUpDownHeight.DecimalPlaces = 2
        Me.numUpDownHeight.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.numUpDownHeight.Location = New System.Drawing.Point(180, 40)
        Me.numUpDownHeight.Maximum = New Decimal(New Integer() {15, 0, 0, 65536})
        Me.numUpDownHeight.Minimum = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.numUpDownHeight.Name = "numUpDownHeight"
        Me.numUpDownHeight.Size = New System.Drawing.Size(62, 20)
        Me.numUpDownHeight.TabIndex = 53
        Me.numUpDownHeight.Value = New Decimal(New Integer() {25, 0, 0, 131072})
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.BackColor = System.Drawing.Color.Transparent
        Me.Label24.Location = New System.Drawing.Point(15, 10)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(151, 13)
        Me.Label24.TabIndex = 50
        Me.Label24.Text = "Top margin from lowest shape:"
        '
        'numUpDownTopMargin
        '
        Me.numUpDownTopMargin.DecimalPlaces = 2
        Me.numUpDownTopMargin.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.numUpDownTopMargin.Location = New System.Drawing.Point(180, 10)
        Me.numUpDownTopMargin.Minimum = New Decimal(New Integer() {100, 0, 0, -2147483648})
        Me.numUpDownTopMargin.Name = "numUpDownTopMargin"
        Me.numUpDownTopMargin.Size = New System.Drawing.Size(62, 20)
        Me.numUpDownTopMargin.TabIndex = 52
        Me.numUpDownTopMargin.Value = New Decimal(New Integer() {25, 0, 0, 131072})
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.BackColor = System.Drawing.Color.Transparent
        Me.Label23.Location = New System.Drawing.Point(15, 40)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(106, 13)
        Me.Label23.TabIndex = 51
        Me.Label23.Text = "Task height (inches):"
        '
        'spltBasics
        '
        Me.spltBasics.BackColor = System.Drawing.Color.Transparent
        Me.spltBasics.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.spltBasics.IsSplitterFixed = True
        Me.spltBasics.Location = New System.Drawing.Point(3, 3)
        Me.spltBasics.Name = "spltBasics"
        Me.spltBasics.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'spltBasics.Panel1
        '
        Me.spltBasics.Panel1.Controls.Add(Me.lblBasics)
        '
        'spltBasics.Panel2
        '
        Me.spltBasics.Panel2.Controls.Add(Me.panelMSProjectLink)
        Me.spltBasics.Panel2.Controls.Add(Me.lblBasicsTextAlignment)
        Me.spltBasics.Panel2.Controls.Add(Me.panelManualEntry)
        Me.spltBasics.Panel2.Controls.Add(Me.radLinkToMSP)
        Me.spltBasics.Panel2.Controls.Add(Me.radManuallyEntry)
        Me.spltBasics.Panel2.Controls.Add(Me.cboTextAlignment)
        Me.spltBasics.Panel2MinSize = 10
        Me.spltBasics.Size = New System.Drawing.Size(259, 435)
        Me.spltBasics.SplitterDistance = 25
        Me.spltBasics.TabIndex = 50
        '
        'lblBasics
        '
        Me.lblBasics.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblBasics.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBasics.Location = New System.Drawing.Point(4, 4)
        Me.lblBasics.Name = "lblBasics"
        Me.lblBasics.Size = New System.Drawing.Size(252, 20)
        Me.lblBasics.TabIndex = 1
        Me.lblBasics.Text = "- Task Basics"
        Me.lblBasics.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'panelMSProjectLink
        '
        Me.panelMSProjectLink.Controls.Add(Me.btnBrowseForMSPFile)
        Me.panelMSProjectLink.Controls.Add(Me.cboMSProjectFileNames)
        Me.panelMSProjectLink.Controls.Add(Me.Label9)
        Me.panelMSProjectLink.Controls.Add(Me.Label8)
        Me.panelMSProjectLink.Controls.Add(Me.Label6)
        Me.panelMSProjectLink.Controls.Add(Me.txtMSPLinkUIDs)
        Me.panelMSProjectLink.Controls.Add(Me.cboMSPCodeField)
        Me.panelMSProjectLink.Controls.Add(Me.Label7)
        Me.panelMSProjectLink.Controls.Add(Me.cboMSPNameField)
        Me.panelMSProjectLink.Location = New System.Drawing.Point(11, 192)
        Me.panelMSProjectLink.Name = "panelMSProjectLink"
        Me.panelMSProjectLink.Size = New System.Drawing.Size(235, MSPENTRYBASICSPANELHEIGHT)
        Me.panelMSProjectLink.TabIndex = 63
        '
        'btnBrowseForMSPFile
        '
        Me.btnBrowseForMSPFile.Location = New System.Drawing.Point(95, 27)
        Me.btnBrowseForMSPFile.Margin = New System.Windows.Forms.Padding(2)
        Me.btnBrowseForMSPFile.Name = "btnBrowseForMSPFile"
        Me.btnBrowseForMSPFile.Size = New System.Drawing.Size(133, 18)
        Me.btnBrowseForMSPFile.TabIndex = 27
        Me.btnBrowseForMSPFile.Text = "Browse..."
        Me.btnBrowseForMSPFile.UseVisualStyleBackColor = True
        '
        'cboMSProjectFileNames
        '
        Me.cboMSProjectFileNames.FormattingEnabled = True
        Me.cboMSProjectFileNames.Location = New System.Drawing.Point(95, 6)
        Me.cboMSProjectFileNames.Name = "cboMSProjectFileNames"
        Me.cboMSProjectFileNames.Size = New System.Drawing.Size(135, 21)
        Me.cboMSProjectFileNames.TabIndex = 26
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(3, 9)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(78, 13)
        Me.Label9.TabIndex = 25
        Me.Label9.Text = "MS Project file:"
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(4, 49)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(88, 44)
        Me.Label8.TabIndex = 24
        Me.Label8.Text = "Unique IDs linked to this task:"
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(3, 108)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(87, 35)
        Me.Label6.TabIndex = 18
        Me.Label6.Text = "Task type is coded by:"
        '
        'txtMSPLinkUIDs
        '
        Me.txtMSPLinkUIDs.Location = New System.Drawing.Point(95, 47)
        Me.txtMSPLinkUIDs.Multiline = True
        Me.txtMSPLinkUIDs.Name = "txtMSPLinkUIDs"
        Me.txtMSPLinkUIDs.Size = New System.Drawing.Size(135, 48)
        Me.txtMSPLinkUIDs.TabIndex = 23
        Me.txtMSPLinkUIDs.Text = "Enter Unique IDs (if multiple, separate by commas)"
        '
        'cboMSPCodeField
        '
        Me.cboMSPCodeField.FormattingEnabled = True
        Me.cboMSPCodeField.Location = New System.Drawing.Point(96, 112)
        Me.cboMSPCodeField.Name = "cboMSPCodeField"
        Me.cboMSPCodeField.Size = New System.Drawing.Size(133, 21)
        Me.cboMSPCodeField.TabIndex = 17
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(3, 147)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(87, 29)
        Me.Label7.TabIndex = 21
        Me.Label7.Text = "Project field for task text:"
        '
        'cboMSPNameField
        '
        Me.cboMSPNameField.FormattingEnabled = True
        Me.cboMSPNameField.Location = New System.Drawing.Point(96, 150)
        Me.cboMSPNameField.Name = "cboMSPNameField"
        Me.cboMSPNameField.Size = New System.Drawing.Size(133, 21)
        Me.cboMSPNameField.TabIndex = 22
        '
        'lblBasicsTextAlignment
        '
        Me.lblBasicsTextAlignment.AutoSize = True
        Me.lblBasicsTextAlignment.Location = New System.Drawing.Point(15, 381)
        Me.lblBasicsTextAlignment.Name = "lblBasicsTextAlignment"
        Me.lblBasicsTextAlignment.Size = New System.Drawing.Size(79, 13)
        Me.lblBasicsTextAlignment.TabIndex = 49
        Me.lblBasicsTextAlignment.Text = "Text alignment:"
        '
        'panelManualEntry
        '
        Me.panelManualEntry.Controls.Add(Me.Label13)
        Me.panelManualEntry.Controls.Add(Me.dtStart)
        Me.panelManualEntry.Controls.Add(Me.cboTaskType)
        Me.panelManualEntry.Controls.Add(Me.txtTaskText)
        Me.panelManualEntry.Controls.Add(Me.lblStart)
        Me.panelManualEntry.Controls.Add(Me.lblTaskText)
        Me.panelManualEntry.Controls.Add(Me.dtFinish)
        Me.panelManualEntry.Controls.Add(Me.lblTaskFinish)
        Me.panelManualEntry.Location = New System.Drawing.Point(11, 34)
        Me.panelManualEntry.Name = "panelManualEntry"
        Me.panelManualEntry.Size = New System.Drawing.Size(235, MANUALENTRYBASICSPANELHEIGHT)
        Me.panelManualEntry.TabIndex = 62
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(3, 9)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(57, 13)
        Me.Label13.TabIndex = 16
        Me.Label13.Text = "Task type:"
        '
        'dtStart
        '
        Me.dtStart.AllowDrop = True
        Me.dtStart.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtStart.Location = New System.Drawing.Point(95, 36)
        Me.dtStart.Name = "dtStart"
        Me.dtStart.Size = New System.Drawing.Size(135, 20)
        Me.dtStart.TabIndex = 2
        '
        'cboTaskType
        '
        Me.cboTaskType.FormattingEnabled = True
        Me.cboTaskType.Items.AddRange(New Object() {"Task", "Summary", "Milestone"})
        Me.cboTaskType.Location = New System.Drawing.Point(95, 6)
        Me.cboTaskType.Name = "cboTaskType"
        Me.cboTaskType.Size = New System.Drawing.Size(135, 21)
        Me.cboTaskType.TabIndex = 15
        Me.cboTaskType.Text = "Task"
        '
        'txtTaskText
        '
        Me.txtTaskText.Location = New System.Drawing.Point(95, 96)
        Me.txtTaskText.Multiline = True
        Me.txtTaskText.Name = "txtTaskText"
        Me.txtTaskText.Size = New System.Drawing.Size(135, 50)
        Me.txtTaskText.TabIndex = 21
        Me.txtTaskText.Text = "This is the text that will appear on the shape."
        '
        'lblStart
        '
        Me.lblStart.AutoSize = True
        Me.lblStart.BackColor = System.Drawing.Color.Transparent
        Me.lblStart.Location = New System.Drawing.Point(3, 39)
        Me.lblStart.Name = "lblStart"
        Me.lblStart.Size = New System.Drawing.Size(56, 13)
        Me.lblStart.TabIndex = 3
        Me.lblStart.Text = "Start date:"
        '
        'lblTaskText
        '
        Me.lblTaskText.AutoSize = True
        Me.lblTaskText.Location = New System.Drawing.Point(3, 99)
        Me.lblTaskText.Name = "lblTaskText"
        Me.lblTaskText.Size = New System.Drawing.Size(54, 13)
        Me.lblTaskText.TabIndex = 20
        Me.lblTaskText.Text = "Task text:"
        '
        'dtFinish
        '
        Me.dtFinish.AllowDrop = True
        Me.dtFinish.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtFinish.Location = New System.Drawing.Point(95, 66)
        Me.dtFinish.Name = "dtFinish"
        Me.dtFinish.Size = New System.Drawing.Size(135, 20)
        Me.dtFinish.TabIndex = 17
        '
        'lblTaskFinish
        '
        Me.lblTaskFinish.AutoSize = True
        Me.lblTaskFinish.BackColor = System.Drawing.Color.Transparent
        Me.lblTaskFinish.Location = New System.Drawing.Point(3, 69)
        Me.lblTaskFinish.Name = "lblTaskFinish"
        Me.lblTaskFinish.Size = New System.Drawing.Size(61, 13)
        Me.lblTaskFinish.TabIndex = 18
        Me.lblTaskFinish.Text = "Finish date:"
        '
        'radLinkToMSP
        '
        Me.radLinkToMSP.AutoSize = True
        Me.radLinkToMSP.Location = New System.Drawing.Point(107, 10)
        Me.radLinkToMSP.Name = "radLinkToMSP"
        Me.radLinkToMSP.Size = New System.Drawing.Size(139, 17)
        Me.radLinkToMSP.TabIndex = 60
        Me.radLinkToMSP.TabStop = True
        Me.radLinkToMSP.Text = "Link to Microsoft Project"
        Me.radLinkToMSP.UseVisualStyleBackColor = True
        '
        'radManuallyEntry
        '
        Me.radManuallyEntry.AutoSize = True
        Me.radManuallyEntry.Location = New System.Drawing.Point(15, 10)
        Me.radManuallyEntry.Name = "radManuallyEntry"
        Me.radManuallyEntry.Size = New System.Drawing.Size(87, 17)
        Me.radManuallyEntry.TabIndex = 59
        Me.radManuallyEntry.TabStop = True
        Me.radManuallyEntry.Text = "Manual Entry"
        Me.radManuallyEntry.UseVisualStyleBackColor = True
        '
        'cboTextAlignment
        '
        Me.cboTextAlignment.FormattingEnabled = True
        Me.cboTextAlignment.Location = New System.Drawing.Point(107, 378)
        Me.cboTextAlignment.Name = "cboTextAlignment"
        Me.cboTextAlignment.Size = New System.Drawing.Size(133, 21)
        Me.cboTextAlignment.TabIndex = 48
        '
        'spltShapeStyles
        '
        Me.spltShapeStyles.BackColor = System.Drawing.Color.Transparent
        Me.spltShapeStyles.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.spltShapeStyles.IsSplitterFixed = True
        Me.spltShapeStyles.Location = New System.Drawing.Point(3, 1055)
        Me.spltShapeStyles.Name = "spltShapeStyles"
        Me.spltShapeStyles.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'spltShapeStyles.Panel1
        '
        Me.spltShapeStyles.Panel1.Controls.Add(Me.lblShapeStyle)
        '
        'spltShapeStyles.Panel2
        '
        Me.spltShapeStyles.Panel2.Controls.Add(Me.tabShapeStyles)
        Me.spltShapeStyles.Panel2.Controls.Add(Me.chkFollowLegend)
        Me.spltShapeStyles.Panel2.Controls.Add(Me.chkAddLegend)
        Me.spltShapeStyles.Panel2MinSize = 10
        Me.spltShapeStyles.Size = New System.Drawing.Size(259, 611)
        Me.spltShapeStyles.SplitterDistance = 25
        Me.spltShapeStyles.TabIndex = 54
        '
        'lblShapeStyle
        '
        Me.lblShapeStyle.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblShapeStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblShapeStyle.Location = New System.Drawing.Point(4, 4)
        Me.lblShapeStyle.Name = "lblShapeStyle"
        Me.lblShapeStyle.Size = New System.Drawing.Size(252, 20)
        Me.lblShapeStyle.TabIndex = 0
        Me.lblShapeStyle.Text = "+ Task Shape Style"
        Me.lblShapeStyle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tabShapeStyles
        '
        Me.tabShapeStyles.Controls.Add(Me.tab1ShapeOptions)
        Me.tabShapeStyles.Controls.Add(Me.tab2ShapeTextOptions)
        Me.tabShapeStyles.Location = New System.Drawing.Point(15, 70)
        Me.tabShapeStyles.Name = "tabShapeStyles"
        Me.tabShapeStyles.SelectedIndex = 0
        Me.tabShapeStyles.Size = New System.Drawing.Size(231, 503)
        Me.tabShapeStyles.TabIndex = 0
        '
        'tab1ShapeOptions
        '
        Me.tab1ShapeOptions.Controls.Add(Me.cboTaskShapeStyle)
        Me.tab1ShapeOptions.Controls.Add(Me.lblTaskShapeStyleType)
        Me.tab1ShapeOptions.Controls.Add(Me.spltShapeEffects)
        Me.tab1ShapeOptions.Controls.Add(Me.spltShapeOutline)
        Me.tab1ShapeOptions.Controls.Add(Me.spltShapeFill)
        Me.tab1ShapeOptions.Location = New System.Drawing.Point(4, 22)
        Me.tab1ShapeOptions.Name = "tab1ShapeOptions"
        Me.tab1ShapeOptions.Padding = New System.Windows.Forms.Padding(3)
        Me.tab1ShapeOptions.Size = New System.Drawing.Size(223, 477)
        Me.tab1ShapeOptions.TabIndex = 0
        Me.tab1ShapeOptions.Text = "Shape Options"
        Me.tab1ShapeOptions.UseVisualStyleBackColor = True
        '
        'cboTaskShapeStyle
        '
        Me.cboTaskShapeStyle.FormattingEnabled = True
        Me.cboTaskShapeStyle.Location = New System.Drawing.Point(88, 7)
        Me.cboTaskShapeStyle.Name = "cboTaskShapeStyle"
        Me.cboTaskShapeStyle.Size = New System.Drawing.Size(132, 21)
        Me.cboTaskShapeStyle.TabIndex = 3
        '
        'lblTaskShapeStyleType
        '
        Me.lblTaskShapeStyleType.AutoSize = True
        Me.lblTaskShapeStyleType.Location = New System.Drawing.Point(6, 7)
        Me.lblTaskShapeStyleType.Name = "lblTaskShapeStyleType"
        Me.lblTaskShapeStyleType.Size = New System.Drawing.Size(67, 13)
        Me.lblTaskShapeStyleType.TabIndex = 4
        Me.lblTaskShapeStyleType.Text = "Shape Style:"
        '
        'spltShapeEffects
        '
        Me.spltShapeEffects.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.spltShapeEffects.IsSplitterFixed = True
        Me.spltShapeEffects.Location = New System.Drawing.Point(3, 379)
        Me.spltShapeEffects.Name = "spltShapeEffects"
        Me.spltShapeEffects.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'spltShapeEffects.Panel1
        '
        Me.spltShapeEffects.Panel1.Controls.Add(Me.lblShapeEffects)
        '
        'spltShapeEffects.Panel2
        '
        Me.spltShapeEffects.Panel2.Controls.Add(Me.chkAddTopBevel)
        Me.spltShapeEffects.Panel2.Controls.Add(Me.chkAddshadow)
        Me.spltShapeEffects.Size = New System.Drawing.Size(217, 93)
        Me.spltShapeEffects.SplitterDistance = 25
        Me.spltShapeEffects.TabIndex = 2
        '
        'lblShapeEffects
        '
        Me.lblShapeEffects.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblShapeEffects.Location = New System.Drawing.Point(4, 4)
        Me.lblShapeEffects.Name = "lblShapeEffects"
        Me.lblShapeEffects.Size = New System.Drawing.Size(210, 19)
        Me.lblShapeEffects.TabIndex = 0
        Me.lblShapeEffects.Text = "- Task Shape Effects"
        Me.lblShapeEffects.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'chkAddTopBevel
        '
        Me.chkAddTopBevel.AutoSize = True
        Me.chkAddTopBevel.Location = New System.Drawing.Point(15, 8)
        Me.chkAddTopBevel.Name = "chkAddTopBevel"
        Me.chkAddTopBevel.Size = New System.Drawing.Size(92, 17)
        Me.chkAddTopBevel.TabIndex = 1
        Me.chkAddTopBevel.Text = "Add top bevel"
        Me.chkAddTopBevel.UseVisualStyleBackColor = True
        '
        'chkAddshadow
        '
        Me.chkAddshadow.AutoSize = True
        Me.chkAddshadow.Location = New System.Drawing.Point(15, 38)
        Me.chkAddshadow.Name = "chkAddshadow"
        Me.chkAddshadow.Size = New System.Drawing.Size(85, 17)
        Me.chkAddshadow.TabIndex = 4
        Me.chkAddshadow.Text = "Add shadow"
        Me.chkAddshadow.UseVisualStyleBackColor = True
        '
        'spltShapeOutline
        '
        Me.spltShapeOutline.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.spltShapeOutline.IsSplitterFixed = True
        Me.spltShapeOutline.Location = New System.Drawing.Point(3, 223)
        Me.spltShapeOutline.Name = "spltShapeOutline"
        Me.spltShapeOutline.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'spltShapeOutline.Panel1
        '
        Me.spltShapeOutline.Panel1.Controls.Add(Me.lblShapeOutline)
        '
        'spltShapeOutline.Panel2
        '
        Me.spltShapeOutline.Panel2.Controls.Add(Me.numUpDownOutlineWidth)
        Me.spltShapeOutline.Panel2.Controls.Add(Me.Label20)
        Me.spltShapeOutline.Panel2.Controls.Add(Me.radIncludeOutline)
        Me.spltShapeOutline.Panel2.Controls.Add(Me.Label18)
        Me.spltShapeOutline.Panel2.Controls.Add(Me.lblOutlineColor)
        Me.spltShapeOutline.Panel2.Controls.Add(Me.btnSelectOutlineColor)
        Me.spltShapeOutline.Panel2.Controls.Add(Me.radNoOutline)
        Me.spltShapeOutline.Size = New System.Drawing.Size(217, 150)
        Me.spltShapeOutline.SplitterDistance = 25
        Me.spltShapeOutline.TabIndex = 1
        '
        'lblShapeOutline
        '
        Me.lblShapeOutline.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblShapeOutline.Location = New System.Drawing.Point(4, 4)
        Me.lblShapeOutline.Name = "lblShapeOutline"
        Me.lblShapeOutline.Size = New System.Drawing.Size(210, 19)
        Me.lblShapeOutline.TabIndex = 0
        Me.lblShapeOutline.Text = "- Task Shape Outline"
        Me.lblShapeOutline.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'numUpDownOutlineWidth
        '
        Me.numUpDownOutlineWidth.DecimalPlaces = 2
        Me.numUpDownOutlineWidth.Increment = New Decimal(New Integer() {25, 0, 0, 131072})
        Me.numUpDownOutlineWidth.Location = New System.Drawing.Point(166, 93)
        Me.numUpDownOutlineWidth.Maximum = New Decimal(New Integer() {6, 0, 0, 0})
        Me.numUpDownOutlineWidth.Minimum = New Decimal(New Integer() {25, 0, 0, 131072})
        Me.numUpDownOutlineWidth.Name = "numUpDownOutlineWidth"
        Me.numUpDownOutlineWidth.Size = New System.Drawing.Size(42, 20)
        Me.numUpDownOutlineWidth.TabIndex = 10
        Me.numUpDownOutlineWidth.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label20
        '
        Me.Label20.Location = New System.Drawing.Point(13, 95)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(86, 18)
        Me.Label20.TabIndex = 9
        Me.Label20.Text = "Outline weight:"
        '
        'radIncludeOutline
        '
        Me.radIncludeOutline.AutoSize = True
        Me.radIncludeOutline.Checked = True
        Me.radIncludeOutline.Location = New System.Drawing.Point(15, 35)
        Me.radIncludeOutline.Name = "radIncludeOutline"
        Me.radIncludeOutline.Size = New System.Drawing.Size(94, 17)
        Me.radIncludeOutline.TabIndex = 8
        Me.radIncludeOutline.TabStop = True
        Me.radIncludeOutline.Text = "Include outline"
        Me.radIncludeOutline.UseVisualStyleBackColor = True
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(13, 65)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(34, 13)
        Me.Label18.TabIndex = 0
        Me.Label18.Text = "Color:"
        '
        'lblOutlineColor
        '
        Me.lblOutlineColor.BackColor = System.Drawing.Color.Black
        Me.lblOutlineColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblOutlineColor.Location = New System.Drawing.Point(109, 59)
        Me.lblOutlineColor.Name = "lblOutlineColor"
        Me.lblOutlineColor.Size = New System.Drawing.Size(22, 22)
        Me.lblOutlineColor.TabIndex = 5
        Me.lblOutlineColor.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnSelectOutlineColor
        '
        Me.btnSelectOutlineColor.Location = New System.Drawing.Point(133, 59)
        Me.btnSelectOutlineColor.Name = "btnSelectOutlineColor"
        Me.btnSelectOutlineColor.Size = New System.Drawing.Size(75, 23)
        Me.btnSelectOutlineColor.TabIndex = 6
        Me.btnSelectOutlineColor.Text = "Select Color"
        Me.btnSelectOutlineColor.UseVisualStyleBackColor = True
        '
        'radNoOutline
        '
        Me.radNoOutline.AutoSize = True
        Me.radNoOutline.Location = New System.Drawing.Point(15, 5)
        Me.radNoOutline.Name = "radNoOutline"
        Me.radNoOutline.Size = New System.Drawing.Size(73, 17)
        Me.radNoOutline.TabIndex = 7
        Me.radNoOutline.Text = "No outline"
        Me.radNoOutline.UseVisualStyleBackColor = True
        '
        'spltShapeFill
        '
        Me.spltShapeFill.IsSplitterFixed = True
        Me.spltShapeFill.Location = New System.Drawing.Point(5, 35)
        Me.spltShapeFill.Name = "spltShapeFill"
        Me.spltShapeFill.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'spltShapeFill.Panel1
        '
        Me.spltShapeFill.Panel1.Controls.Add(Me.lblShapeFill)
        '
        'spltShapeFill.Panel2
        '
        Me.spltShapeFill.Panel2.Controls.Add(Me.lblRightShapeColor)
        Me.spltShapeFill.Panel2.Controls.Add(Me.lblRightShapeFillColor)
        Me.spltShapeFill.Panel2.Controls.Add(Me.btnSelectRightShapeColor)
        Me.spltShapeFill.Panel2.Controls.Add(Me.lblLeftShapeColor)
        Me.spltShapeFill.Panel2.Controls.Add(Me.lblLeftShapeFillColor)
        Me.spltShapeFill.Panel2.Controls.Add(Me.btnSelectLeftShapeColor)
        Me.spltShapeFill.Panel2.Controls.Add(Me.radGradientFill)
        Me.spltShapeFill.Panel2.Controls.Add(Me.Label12)
        Me.spltShapeFill.Panel2.Controls.Add(Me.radSolidFill)
        Me.spltShapeFill.Panel2.Controls.Add(Me.lblFillColor)
        Me.spltShapeFill.Panel2.Controls.Add(Me.btnSelectFillColor)
        Me.spltShapeFill.Size = New System.Drawing.Size(215, 182)
        Me.spltShapeFill.SplitterDistance = 25
        Me.spltShapeFill.TabIndex = 0
        '
        'lblShapeFill
        '
        Me.lblShapeFill.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblShapeFill.Location = New System.Drawing.Point(4, 4)
        Me.lblShapeFill.Name = "lblShapeFill"
        Me.lblShapeFill.Size = New System.Drawing.Size(208, 18)
        Me.lblShapeFill.TabIndex = 0
        Me.lblShapeFill.Text = "- Task Shape Fill"
        Me.lblShapeFill.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblRightShapeColor
        '
        Me.lblRightShapeColor.AutoSize = True
        Me.lblRightShapeColor.Location = New System.Drawing.Point(12, 125)
        Me.lblRightShapeColor.Name = "lblRightShapeColor"
        Me.lblRightShapeColor.Size = New System.Drawing.Size(81, 13)
        Me.lblRightShapeColor.TabIndex = 10
        Me.lblRightShapeColor.Text = "Right shp color:"
        '
        'lblRightShapeFillColor
        '
        Me.lblRightShapeFillColor.BackColor = System.Drawing.SystemColors.ActiveBorder
        Me.lblRightShapeFillColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblRightShapeFillColor.Location = New System.Drawing.Point(107, 120)
        Me.lblRightShapeFillColor.Name = "lblRightShapeFillColor"
        Me.lblRightShapeFillColor.Size = New System.Drawing.Size(22, 22)
        Me.lblRightShapeFillColor.TabIndex = 11
        Me.lblRightShapeFillColor.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnSelectRightShapeColor
        '
        Me.btnSelectRightShapeColor.Location = New System.Drawing.Point(131, 119)
        Me.btnSelectRightShapeColor.Name = "btnSelectRightShapeColor"
        Me.btnSelectRightShapeColor.Size = New System.Drawing.Size(75, 23)
        Me.btnSelectRightShapeColor.TabIndex = 12
        Me.btnSelectRightShapeColor.Text = "Select Color"
        Me.btnSelectRightShapeColor.UseVisualStyleBackColor = True
        '
        'lblLeftShapeColor
        '
        Me.lblLeftShapeColor.AutoSize = True
        Me.lblLeftShapeColor.Location = New System.Drawing.Point(12, 95)
        Me.lblLeftShapeColor.Name = "lblLeftShapeColor"
        Me.lblLeftShapeColor.Size = New System.Drawing.Size(74, 13)
        Me.lblLeftShapeColor.TabIndex = 7
        Me.lblLeftShapeColor.Text = "Left shp color:"
        '
        'lblLeftShapeFillColor
        '
        Me.lblLeftShapeFillColor.BackColor = System.Drawing.SystemColors.ActiveBorder
        Me.lblLeftShapeFillColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblLeftShapeFillColor.Location = New System.Drawing.Point(107, 90)
        Me.lblLeftShapeFillColor.Name = "lblLeftShapeFillColor"
        Me.lblLeftShapeFillColor.Size = New System.Drawing.Size(22, 22)
        Me.lblLeftShapeFillColor.TabIndex = 8
        Me.lblLeftShapeFillColor.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnSelectLeftShapeColor
        '
        Me.btnSelectLeftShapeColor.Location = New System.Drawing.Point(131, 90)
        Me.btnSelectLeftShapeColor.Name = "btnSelectLeftShapeColor"
        Me.btnSelectLeftShapeColor.Size = New System.Drawing.Size(75, 23)
        Me.btnSelectLeftShapeColor.TabIndex = 9
        Me.btnSelectLeftShapeColor.Text = "Select Color"
        Me.btnSelectLeftShapeColor.UseVisualStyleBackColor = True
        '
        'radGradientFill
        '
        Me.radGradientFill.AutoSize = True
        Me.radGradientFill.Location = New System.Drawing.Point(15, 35)
        Me.radGradientFill.Name = "radGradientFill"
        Me.radGradientFill.Size = New System.Drawing.Size(77, 17)
        Me.radGradientFill.TabIndex = 3
        Me.radGradientFill.Text = "Gradient fill"
        Me.radGradientFill.UseVisualStyleBackColor = True
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(12, 65)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(52, 13)
        Me.Label12.TabIndex = 0
        Me.Label12.Text = "Bar color:"
        '
        'radSolidFill
        '
        Me.radSolidFill.AutoSize = True
        Me.radSolidFill.Checked = True
        Me.radSolidFill.Location = New System.Drawing.Point(15, 5)
        Me.radSolidFill.Name = "radSolidFill"
        Me.radSolidFill.Size = New System.Drawing.Size(60, 17)
        Me.radSolidFill.TabIndex = 2
        Me.radSolidFill.TabStop = True
        Me.radSolidFill.Text = "Solid fill"
        Me.radSolidFill.UseVisualStyleBackColor = True
        '
        'lblFillColor
        '
        Me.lblFillColor.BackColor = System.Drawing.Color.DodgerBlue
        Me.lblFillColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblFillColor.Location = New System.Drawing.Point(107, 60)
        Me.lblFillColor.Name = "lblFillColor"
        Me.lblFillColor.Size = New System.Drawing.Size(22, 22)
        Me.lblFillColor.TabIndex = 5
        Me.lblFillColor.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnSelectFillColor
        '
        Me.btnSelectFillColor.Location = New System.Drawing.Point(131, 60)
        Me.btnSelectFillColor.Name = "btnSelectFillColor"
        Me.btnSelectFillColor.Size = New System.Drawing.Size(75, 23)
        Me.btnSelectFillColor.TabIndex = 6
        Me.btnSelectFillColor.Text = "Select Color"
        Me.btnSelectFillColor.UseVisualStyleBackColor = True
        '
        'tab2ShapeTextOptions
        '
        Me.tab2ShapeTextOptions.AutoScroll = True
        Me.tab2ShapeTextOptions.Controls.Add(Me.cboFontSize)
        Me.tab2ShapeTextOptions.Controls.Add(Me.Label22)
        Me.tab2ShapeTextOptions.Controls.Add(Me.chkUnderline)
        Me.tab2ShapeTextOptions.Controls.Add(Me.chkItalic)
        Me.tab2ShapeTextOptions.Controls.Add(Me.chkBold)
        Me.tab2ShapeTextOptions.Controls.Add(Me.btnSelectFontColor)
        Me.tab2ShapeTextOptions.Controls.Add(Me.lblFontColor)
        Me.tab2ShapeTextOptions.Controls.Add(Me.Label15)
        Me.tab2ShapeTextOptions.Location = New System.Drawing.Point(4, 22)
        Me.tab2ShapeTextOptions.Name = "tab2ShapeTextOptions"
        Me.tab2ShapeTextOptions.Padding = New System.Windows.Forms.Padding(3)
        Me.tab2ShapeTextOptions.Size = New System.Drawing.Size(223, 477)
        Me.tab2ShapeTextOptions.TabIndex = 1
        Me.tab2ShapeTextOptions.Text = "Text Options"
        Me.tab2ShapeTextOptions.UseVisualStyleBackColor = True
        '
        'cboFontSize
        '
        Me.cboFontSize.FormattingEnabled = True
        Me.cboFontSize.Location = New System.Drawing.Point(88, 40)
        Me.cboFontSize.Name = "cboFontSize"
        Me.cboFontSize.Size = New System.Drawing.Size(108, 21)
        Me.cboFontSize.TabIndex = 14
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(15, 40)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(52, 13)
        Me.Label22.TabIndex = 13
        Me.Label22.Text = "Font size:"
        '
        'chkUnderline
        '
        Me.chkUnderline.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkUnderline.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkUnderline.Location = New System.Drawing.Point(80, 70)
        Me.chkUnderline.Name = "chkUnderline"
        Me.chkUnderline.Size = New System.Drawing.Size(25, 25)
        Me.chkUnderline.TabIndex = 12
        Me.chkUnderline.Text = "U"
        Me.chkUnderline.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.chkUnderline.UseVisualStyleBackColor = True
        '
        'chkItalic
        '
        Me.chkItalic.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkItalic.Font = New System.Drawing.Font("Times New Roman", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkItalic.Location = New System.Drawing.Point(49, 70)
        Me.chkItalic.Name = "chkItalic"
        Me.chkItalic.Size = New System.Drawing.Size(25, 25)
        Me.chkItalic.TabIndex = 11
        Me.chkItalic.Text = "I"
        Me.chkItalic.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.chkItalic.UseVisualStyleBackColor = True
        '
        'chkBold
        '
        Me.chkBold.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkBold.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkBold.Location = New System.Drawing.Point(18, 70)
        Me.chkBold.Name = "chkBold"
        Me.chkBold.Size = New System.Drawing.Size(25, 25)
        Me.chkBold.TabIndex = 10
        Me.chkBold.Text = "B"
        Me.chkBold.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.chkBold.UseVisualStyleBackColor = True
        '
        'btnSelectFontColor
        '
        Me.btnSelectFontColor.Location = New System.Drawing.Point(118, 5)
        Me.btnSelectFontColor.Name = "btnSelectFontColor"
        Me.btnSelectFontColor.Size = New System.Drawing.Size(80, 23)
        Me.btnSelectFontColor.TabIndex = 9
        Me.btnSelectFontColor.Text = "Select Color"
        Me.btnSelectFontColor.UseVisualStyleBackColor = True
        '
        'lblFontColor
        '
        Me.lblFontColor.BackColor = System.Drawing.Color.Black
        Me.lblFontColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblFontColor.Location = New System.Drawing.Point(90, 5)
        Me.lblFontColor.Name = "lblFontColor"
        Me.lblFontColor.Size = New System.Drawing.Size(22, 22)
        Me.lblFontColor.TabIndex = 8
        Me.lblFontColor.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(15, 10)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(34, 13)
        Me.Label15.TabIndex = 7
        Me.Label15.Text = "Color:"
        '
        'chkFollowLegend
        '
        Me.chkFollowLegend.AutoSize = True
        Me.chkFollowLegend.Location = New System.Drawing.Point(15, 10)
        Me.chkFollowLegend.Name = "chkFollowLegend"
        Me.chkFollowLegend.Size = New System.Drawing.Size(138, 17)
        Me.chkFollowLegend.TabIndex = 2
        Me.chkFollowLegend.Text = "Follow task legend style"
        Me.chkFollowLegend.UseVisualStyleBackColor = True
        '
        'chkAddLegend
        '
        Me.chkAddLegend.AutoSize = True
        Me.chkAddLegend.Location = New System.Drawing.Point(15, 40)
        Me.chkAddLegend.Name = "chkAddLegend"
        Me.chkAddLegend.Size = New System.Drawing.Size(139, 17)
        Me.chkAddLegend.TabIndex = 1
        Me.chkAddLegend.Text = "Add new legend to slide"
        Me.chkAddLegend.UseVisualStyleBackColor = True
        '
        'spltAdvancedOptions
        '
        Me.spltAdvancedOptions.BackColor = System.Drawing.Color.Transparent
        Me.spltAdvancedOptions.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.spltAdvancedOptions.IsSplitterFixed = True
        Me.spltAdvancedOptions.Location = New System.Drawing.Point(3, 977)
        Me.spltAdvancedOptions.Name = "spltAdvancedOptions"
        Me.spltAdvancedOptions.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'spltAdvancedOptions.Panel1
        '
        Me.spltAdvancedOptions.Panel1.Controls.Add(Me.Label3)
        '
        'spltAdvancedOptions.Panel2
        '
        Me.spltAdvancedOptions.Panel2.Controls.Add(Me.btnShowAdvancedOptions)
        Me.spltAdvancedOptions.Panel2MinSize = 10
        Me.spltAdvancedOptions.Size = New System.Drawing.Size(259, 72)
        Me.spltAdvancedOptions.SplitterDistance = 25
        Me.spltAdvancedOptions.TabIndex = 57
        '
        'Label3
        '
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(4, 4)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(252, 20)
        Me.Label3.TabIndex = 1
        Me.Label3.Text = "+ Advanced Options"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnShowAdvancedOptions
        '
        Me.btnShowAdvancedOptions.Location = New System.Drawing.Point(15, 10)
        Me.btnShowAdvancedOptions.Name = "btnShowAdvancedOptions"
        Me.btnShowAdvancedOptions.Size = New System.Drawing.Size(231, 23)
        Me.btnShowAdvancedOptions.TabIndex = 1
        Me.btnShowAdvancedOptions.Text = "Open Advanced Options"
        Me.btnShowAdvancedOptions.UseVisualStyleBackColor = True
        '
        'btnMake
        '
        Me.btnMake.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnMake.Location = New System.Drawing.Point(10, 1681)
        Me.btnMake.Name = "btnMake"
        Me.btnMake.Size = New System.Drawing.Size(244, 38)
        Me.btnMake.TabIndex = 58
        Me.btnMake.Text = "Make Task"
        Me.btnMake.UseVisualStyleBackColor = True
        '
        'TaskToolsUC
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Controls.Add(Me.btnMake)
        Me.Controls.Add(Me.spltAdvancedOptions)
        Me.Controls.Add(Me.spltShapeStyles)
        Me.Controls.Add(Me.spltBasics)
        Me.Controls.Add(Me.spltMarginAndHeight)
        Me.Controls.Add(Me.spltDisplayType)
        Me.Controls.Add(Me.spltDateOptions)
        Me.Name = "TaskToolsUC"
        Me.Size = New System.Drawing.Size(275, 1738)
        Me.spltDisplayType.Panel1.ResumeLayout(False)
        Me.spltDisplayType.Panel2.ResumeLayout(False)
        Me.spltDisplayType.Panel2.PerformLayout()
        CType(Me.spltDisplayType, System.ComponentModel.ISupportInitialize).EndInit()
        Me.spltDisplayType.ResumeLayout(False)
        Me.grpGanttOptions.ResumeLayout(False)
        Me.grpGanttOptions.PerformLayout()
        CType(Me.numGanttLineWidth, System.ComponentModel.ISupportInitialize).EndInit()
        Me.spltDateOptions.Panel1.ResumeLayout(False)
        Me.spltDateOptions.Panel2.ResumeLayout(False)
        Me.spltDateOptions.Panel2.PerformLayout()
        CType(Me.spltDateOptions, System.ComponentModel.ISupportInitialize).EndInit()
        Me.spltDateOptions.ResumeLayout(False)
        Me.spltMarginAndHeight.Panel1.ResumeLayout(False)
        Me.spltMarginAndHeight.Panel2.ResumeLayout(False)
        Me.spltMarginAndHeight.Panel2.PerformLayout()
        CType(Me.spltMarginAndHeight, System.ComponentModel.ISupportInitialize).EndInit()
        Me.spltMarginAndHeight.ResumeLayout(False)
        CType(Me.numUpDownHeight, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numUpDownTopMargin, System.ComponentModel.ISupportInitialize).EndInit()
        Me.spltBasics.Panel1.ResumeLayout(False)
        Me.spltBasics.Panel2.ResumeLayout(False)
        Me.spltBasics.Panel2.PerformLayout()
        CType(Me.spltBasics, System.ComponentModel.ISupportInitialize).EndInit()
        Me.spltBasics.ResumeLayout(False)
        Me.panelMSProjectLink.ResumeLayout(False)
        Me.panelMSProjectLink.PerformLayout()
        Me.panelManualEntry.ResumeLayout(False)
        Me.panelManualEntry.PerformLayout()
        Me.spltShapeStyles.Panel1.ResumeLayout(False)
        Me.spltShapeStyles.Panel2.ResumeLayout(False)
        Me.spltShapeStyles.Panel2.PerformLayout()
        CType(Me.spltShapeStyles, System.ComponentModel.ISupportInitialize).EndInit()
        Me.spltShapeStyles.ResumeLayout(False)
        Me.tabShapeStyles.ResumeLayout(False)
        Me.tab1ShapeOptions.ResumeLayout(False)
        Me.tab1ShapeOptions.PerformLayout()
        Me.spltShapeEffects.Panel1.ResumeLayout(False)
        Me.spltShapeEffects.Panel2.ResumeLayout(False)
        Me.spltShapeEffects.Panel2.PerformLayout()
        CType(Me.spltShapeEffects, System.ComponentModel.ISupportInitialize).EndInit()
        Me.spltShapeEffects.ResumeLayout(False)
        Me.spltShapeOutline.Panel1.ResumeLayout(False)
        Me.spltShapeOutline.Panel2.ResumeLayout(False)
        Me.spltShapeOutline.Panel2.PerformLayout()
        CType(Me.spltShapeOutline, System.ComponentModel.ISupportInitialize).EndInit()
        Me.spltShapeOutline.ResumeLayout(False)
        CType(Me.numUpDownOutlineWidth, System.ComponentModel.ISupportInitialize).EndInit()
        Me.spltShapeFill.Panel1.ResumeLayout(False)
        Me.spltShapeFill.Panel2.ResumeLayout(False)
        Me.spltShapeFill.Panel2.PerformLayout()
        CType(Me.spltShapeFill, System.ComponentModel.ISupportInitialize).EndInit()
        Me.spltShapeFill.ResumeLayout(False)
        Me.tab2ShapeTextOptions.ResumeLayout(False)
        Me.tab2ShapeTextOptions.PerformLayout()
        Me.spltAdvancedOptions.Panel1.ResumeLayout(False)
        Me.spltAdvancedOptions.Panel2.ResumeLayout(False)
        CType(Me.spltAdvancedOptions, System.ComponentModel.ISupportInitialize).EndInit()
        Me.spltAdvancedOptions.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class

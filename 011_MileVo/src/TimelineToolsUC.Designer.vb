<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TimelineToolsUC
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.chkContrastingShades = New System.Windows.Forms.CheckBox()
        Me.chkYearLabels = New System.Windows.Forms.CheckBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cboIncrementHeight = New System.Windows.Forms.ComboBox()
        Me.cboRight = New System.Windows.Forms.ComboBox()
        Me.cboLeft = New System.Windows.Forms.ComboBox()
        Me.cboTop = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.dtStart = New System.Windows.Forms.DateTimePicker()
        Me.chkAddVerticalGrid = New System.Windows.Forms.CheckBox()
        Me.btnMake = New System.Windows.Forms.Button()
        Me.cboTimelineFormat = New System.Windows.Forms.ComboBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.lblGridHeight = New System.Windows.Forms.Label()
        Me.cboGridHeight = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cboQuarterFormat = New System.Windows.Forms.ComboBox()
        Me.cboMonthFormat = New System.Windows.Forms.ComboBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.cboDayFormat = New System.Windows.Forms.ComboBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.cboHourFormat = New System.Windows.Forms.ComboBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.spltIncrementFormatting = New System.Windows.Forms.SplitContainer()
        Me.lblIncrementFormatting = New System.Windows.Forms.Label()
        Me.spltBasics = New System.Windows.Forms.SplitContainer()
        Me.lblBasics = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.dtFinish = New System.Windows.Forms.DateTimePicker()
        Me.spltMarginsAndHeight = New System.Windows.Forms.SplitContainer()
        Me.lblMarginsAndHeight = New System.Windows.Forms.Label()
        Me.spltVerticalGrid = New System.Windows.Forms.SplitContainer()
        Me.lblVerticalGrid = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.lblGridLineColor = New System.Windows.Forms.Label()
        Me.btnSelectGridLineColor = New System.Windows.Forms.Button()
        Me.spltShapeStyles = New System.Windows.Forms.SplitContainer()
        Me.lblShapeStyle = New System.Windows.Forms.Label()
        Me.chkFollowLegend = New System.Windows.Forms.CheckBox()
        Me.chkAddLegend = New System.Windows.Forms.CheckBox()
        Me.tabShapeStyles = New System.Windows.Forms.TabControl()
        Me.tab1ShapeOptions = New System.Windows.Forms.TabPage()
        Me.spltShapeEffects = New System.Windows.Forms.SplitContainer()
        Me.lblShapeEffects = New System.Windows.Forms.Label()
        Me.chkAddTopBevel = New System.Windows.Forms.CheckBox()
        Me.chkAddshadow = New System.Windows.Forms.CheckBox()
        Me.spltShapeOutline = New System.Windows.Forms.SplitContainer()
        Me.lblShapeOutline = New System.Windows.Forms.Label()
        Me.upDownOutlineWidth = New System.Windows.Forms.NumericUpDown()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.radIncludeOutline = New System.Windows.Forms.RadioButton()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.lblOutlineColor = New System.Windows.Forms.Label()
        Me.btnSelectOutlineColor = New System.Windows.Forms.Button()
        Me.radNoOutline = New System.Windows.Forms.RadioButton()
        Me.spltShapeFill = New System.Windows.Forms.SplitContainer()
        Me.lblShapeFill = New System.Windows.Forms.Label()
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
        CType(Me.spltIncrementFormatting, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.spltIncrementFormatting.Panel1.SuspendLayout()
        Me.spltIncrementFormatting.Panel2.SuspendLayout()
        Me.spltIncrementFormatting.SuspendLayout()
        CType(Me.spltBasics, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.spltBasics.Panel1.SuspendLayout()
        Me.spltBasics.Panel2.SuspendLayout()
        Me.spltBasics.SuspendLayout()
        CType(Me.spltMarginsAndHeight, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.spltMarginsAndHeight.Panel1.SuspendLayout()
        Me.spltMarginsAndHeight.Panel2.SuspendLayout()
        Me.spltMarginsAndHeight.SuspendLayout()
        CType(Me.spltVerticalGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.spltVerticalGrid.Panel1.SuspendLayout()
        Me.spltVerticalGrid.Panel2.SuspendLayout()
        Me.spltVerticalGrid.SuspendLayout()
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
        CType(Me.upDownOutlineWidth, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.spltShapeFill, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.spltShapeFill.Panel1.SuspendLayout()
        Me.spltShapeFill.Panel2.SuspendLayout()
        Me.spltShapeFill.SuspendLayout()
        Me.tab2ShapeTextOptions.SuspendLayout()
        Me.SuspendLayout()
        '
        'chkContrastingShades
        '
        Me.chkContrastingShades.AutoSize = True
        Me.chkContrastingShades.Location = New System.Drawing.Point(15, 465)
        Me.chkContrastingShades.Name = "chkContrastingShades"
        Me.chkContrastingShades.Size = New System.Drawing.Size(137, 17)
        Me.chkContrastingShades.TabIndex = 10
        Me.chkContrastingShades.Text = "Use contrasting shades"
        Me.chkContrastingShades.UseVisualStyleBackColor = True
        '
        'chkYearLabels
        '
        Me.chkYearLabels.AutoSize = True
        Me.chkYearLabels.Location = New System.Drawing.Point(18, 104)
        Me.chkYearLabels.Name = "chkYearLabels"
        Me.chkYearLabels.Size = New System.Drawing.Size(150, 17)
        Me.chkYearLabels.TabIndex = 5
        Me.chkYearLabels.Text = "Add year labels as top row"
        Me.chkYearLabels.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.Location = New System.Drawing.Point(15, 100)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(129, 13)
        Me.Label6.TabIndex = 7
        Me.Label6.Text = "Increment height (inches):"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Location = New System.Drawing.Point(15, 70)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(103, 13)
        Me.Label5.TabIndex = 6
        Me.Label5.Text = "Top margin (inches):"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Location = New System.Drawing.Point(15, 40)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(109, 13)
        Me.Label4.TabIndex = 5
        Me.Label4.Text = "Right margin (inches):"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Location = New System.Drawing.Point(15, 10)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(102, 13)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Left margin (inches):"
        '
        'cboIncrementHeight
        '
        Me.cboIncrementHeight.FormattingEnabled = True
        Me.cboIncrementHeight.Location = New System.Drawing.Point(160, 100)
        Me.cboIncrementHeight.Name = "cboIncrementHeight"
        Me.cboIncrementHeight.Size = New System.Drawing.Size(85, 21)
        Me.cboIncrementHeight.TabIndex = 3
        '
        'cboRight
        '
        Me.cboRight.FormattingEnabled = True
        Me.cboRight.Location = New System.Drawing.Point(160, 40)
        Me.cboRight.Name = "cboRight"
        Me.cboRight.Size = New System.Drawing.Size(85, 21)
        Me.cboRight.TabIndex = 1
        '
        'cboLeft
        '
        Me.cboLeft.FormattingEnabled = True
        Me.cboLeft.Location = New System.Drawing.Point(160, 10)
        Me.cboLeft.Name = "cboLeft"
        Me.cboLeft.Size = New System.Drawing.Size(85, 21)
        Me.cboLeft.TabIndex = 0
        '
        'cboTop
        '
        Me.cboTop.FormattingEnabled = True
        Me.cboTop.Location = New System.Drawing.Point(160, 70)
        Me.cboTop.Name = "cboTop"
        Me.cboTop.Size = New System.Drawing.Size(85, 21)
        Me.cboTop.TabIndex = 2
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Location = New System.Drawing.Point(15, 40)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(72, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Timeline start:"
        '
        'dtStart
        '
        Me.dtStart.AllowDrop = True
        Me.dtStart.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtStart.Location = New System.Drawing.Point(107, 39)
        Me.dtStart.Name = "dtStart"
        Me.dtStart.Size = New System.Drawing.Size(138, 20)
        Me.dtStart.TabIndex = 2
        '
        'chkAddVerticalGrid
        '
        Me.chkAddVerticalGrid.AutoSize = True
        Me.chkAddVerticalGrid.Location = New System.Drawing.Point(15, 10)
        Me.chkAddVerticalGrid.Name = "chkAddVerticalGrid"
        Me.chkAddVerticalGrid.Size = New System.Drawing.Size(152, 17)
        Me.chkAddVerticalGrid.TabIndex = 9
        Me.chkAddVerticalGrid.Text = "Add vertical grid to timeline"
        Me.chkAddVerticalGrid.UseVisualStyleBackColor = True
        '
        'btnMake
        '
        Me.btnMake.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnMake.Location = New System.Drawing.Point(18, 1211)
        Me.btnMake.Name = "btnMake"
        Me.btnMake.Size = New System.Drawing.Size(235, 38)
        Me.btnMake.TabIndex = 12
        Me.btnMake.Text = "Make Timeline"
        Me.btnMake.UseVisualStyleBackColor = True
        '
        'cboTimelineFormat
        '
        Me.cboTimelineFormat.FormattingEnabled = True
        Me.cboTimelineFormat.Location = New System.Drawing.Point(107, 9)
        Me.cboTimelineFormat.Name = "cboTimelineFormat"
        Me.cboTimelineFormat.Size = New System.Drawing.Size(138, 21)
        Me.cboTimelineFormat.TabIndex = 15
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(15, 10)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(81, 13)
        Me.Label13.TabIndex = 16
        Me.Label13.Text = "Timeline format:"
        '
        'lblGridHeight
        '
        Me.lblGridHeight.Location = New System.Drawing.Point(15, 45)
        Me.lblGridHeight.Name = "lblGridHeight"
        Me.lblGridHeight.Size = New System.Drawing.Size(63, 30)
        Me.lblGridHeight.TabIndex = 17
        Me.lblGridHeight.Text = "Grid height (inches):"
        '
        'cboGridHeight
        '
        Me.cboGridHeight.FormattingEnabled = True
        Me.cboGridHeight.Location = New System.Drawing.Point(88, 48)
        Me.cboGridHeight.Name = "cboGridHeight"
        Me.cboGridHeight.Size = New System.Drawing.Size(157, 21)
        Me.cboGridHeight.TabIndex = 18
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(15, 10)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(77, 13)
        Me.Label1.TabIndex = 19
        Me.Label1.Text = "Quarter format:"
        '
        'cboQuarterFormat
        '
        Me.cboQuarterFormat.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboQuarterFormat.FormattingEnabled = True
        Me.cboQuarterFormat.Location = New System.Drawing.Point(112, 9)
        Me.cboQuarterFormat.Name = "cboQuarterFormat"
        Me.cboQuarterFormat.Size = New System.Drawing.Size(133, 21)
        Me.cboQuarterFormat.TabIndex = 20
        '
        'cboMonthFormat
        '
        Me.cboMonthFormat.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboMonthFormat.FormattingEnabled = True
        Me.cboMonthFormat.Location = New System.Drawing.Point(112, 39)
        Me.cboMonthFormat.Name = "cboMonthFormat"
        Me.cboMonthFormat.Size = New System.Drawing.Size(133, 21)
        Me.cboMonthFormat.TabIndex = 22
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(15, 40)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(72, 13)
        Me.Label7.TabIndex = 21
        Me.Label7.Text = "Month format:"
        '
        'cboDayFormat
        '
        Me.cboDayFormat.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboDayFormat.FormattingEnabled = True
        Me.cboDayFormat.Location = New System.Drawing.Point(112, 69)
        Me.cboDayFormat.Name = "cboDayFormat"
        Me.cboDayFormat.Size = New System.Drawing.Size(133, 21)
        Me.cboDayFormat.TabIndex = 26
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(15, 70)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(61, 13)
        Me.Label9.TabIndex = 25
        Me.Label9.Text = "Day format:"
        '
        'cboHourFormat
        '
        Me.cboHourFormat.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboHourFormat.FormattingEnabled = True
        Me.cboHourFormat.Location = New System.Drawing.Point(112, 99)
        Me.cboHourFormat.Name = "cboHourFormat"
        Me.cboHourFormat.Size = New System.Drawing.Size(133, 21)
        Me.cboHourFormat.TabIndex = 28
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(15, 100)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(65, 13)
        Me.Label10.TabIndex = 27
        Me.Label10.Text = "Hour format:"
        '
        'spltIncrementFormatting
        '
        Me.spltIncrementFormatting.BackColor = System.Drawing.Color.Transparent
        Me.spltIncrementFormatting.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.spltIncrementFormatting.IsSplitterFixed = True
        Me.spltIncrementFormatting.Location = New System.Drawing.Point(3, 165)
        Me.spltIncrementFormatting.Name = "spltIncrementFormatting"
        Me.spltIncrementFormatting.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'spltIncrementFormatting.Panel1
        '
        Me.spltIncrementFormatting.Panel1.Controls.Add(Me.lblIncrementFormatting)
        '
        'spltIncrementFormatting.Panel2
        '
        Me.spltIncrementFormatting.Panel2.Controls.Add(Me.Label1)
        Me.spltIncrementFormatting.Panel2.Controls.Add(Me.cboHourFormat)
        Me.spltIncrementFormatting.Panel2.Controls.Add(Me.Label9)
        Me.spltIncrementFormatting.Panel2.Controls.Add(Me.cboQuarterFormat)
        Me.spltIncrementFormatting.Panel2.Controls.Add(Me.cboMonthFormat)
        Me.spltIncrementFormatting.Panel2.Controls.Add(Me.Label10)
        Me.spltIncrementFormatting.Panel2.Controls.Add(Me.cboDayFormat)
        Me.spltIncrementFormatting.Panel2.Controls.Add(Me.Label7)
        Me.spltIncrementFormatting.Panel2MinSize = 10
        Me.spltIncrementFormatting.Size = New System.Drawing.Size(259, 163)
        Me.spltIncrementFormatting.SplitterDistance = 27
        Me.spltIncrementFormatting.TabIndex = 33
        '
        'lblIncrementFormatting
        '
        Me.lblIncrementFormatting.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblIncrementFormatting.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblIncrementFormatting.Location = New System.Drawing.Point(4, 4)
        Me.lblIncrementFormatting.Name = "lblIncrementFormatting"
        Me.lblIncrementFormatting.Size = New System.Drawing.Size(252, 20)
        Me.lblIncrementFormatting.TabIndex = 0
        Me.lblIncrementFormatting.Text = "+ Increment Formatting"
        Me.lblIncrementFormatting.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'spltBasics
        '
        Me.spltBasics.BackColor = System.Drawing.Color.Transparent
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
        Me.spltBasics.Panel2.Controls.Add(Me.Label16)
        Me.spltBasics.Panel2.Controls.Add(Me.dtFinish)
        Me.spltBasics.Panel2.Controls.Add(Me.Label2)
        Me.spltBasics.Panel2.Controls.Add(Me.cboTimelineFormat)
        Me.spltBasics.Panel2.Controls.Add(Me.dtStart)
        Me.spltBasics.Panel2.Controls.Add(Me.chkYearLabels)
        Me.spltBasics.Panel2.Controls.Add(Me.Label13)
        Me.spltBasics.Panel2MinSize = 10
        Me.spltBasics.Size = New System.Drawing.Size(259, 156)
        Me.spltBasics.SplitterDistance = 25
        Me.spltBasics.TabIndex = 34
        '
        'lblBasics
        '
        Me.lblBasics.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblBasics.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBasics.Location = New System.Drawing.Point(4, 4)
        Me.lblBasics.Name = "lblBasics"
        Me.lblBasics.Size = New System.Drawing.Size(252, 20)
        Me.lblBasics.TabIndex = 1
        Me.lblBasics.Text = "- Timeline Basics"
        Me.lblBasics.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.BackColor = System.Drawing.Color.Transparent
        Me.Label16.Location = New System.Drawing.Point(15, 70)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(76, 13)
        Me.Label16.TabIndex = 18
        Me.Label16.Text = "Timeline finish:"
        '
        'dtFinish
        '
        Me.dtFinish.AllowDrop = True
        Me.dtFinish.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtFinish.Location = New System.Drawing.Point(107, 69)
        Me.dtFinish.Name = "dtFinish"
        Me.dtFinish.Size = New System.Drawing.Size(138, 20)
        Me.dtFinish.TabIndex = 17
        '
        'spltMarginsAndHeight
        '
        Me.spltMarginsAndHeight.BackColor = System.Drawing.Color.Transparent
        Me.spltMarginsAndHeight.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.spltMarginsAndHeight.IsSplitterFixed = True
        Me.spltMarginsAndHeight.Location = New System.Drawing.Point(3, 334)
        Me.spltMarginsAndHeight.Name = "spltMarginsAndHeight"
        Me.spltMarginsAndHeight.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'spltMarginsAndHeight.Panel1
        '
        Me.spltMarginsAndHeight.Panel1.Controls.Add(Me.lblMarginsAndHeight)
        '
        'spltMarginsAndHeight.Panel2
        '
        Me.spltMarginsAndHeight.Panel2.Controls.Add(Me.Label6)
        Me.spltMarginsAndHeight.Panel2.Controls.Add(Me.Label3)
        Me.spltMarginsAndHeight.Panel2.Controls.Add(Me.Label5)
        Me.spltMarginsAndHeight.Panel2.Controls.Add(Me.cboTop)
        Me.spltMarginsAndHeight.Panel2.Controls.Add(Me.Label4)
        Me.spltMarginsAndHeight.Panel2.Controls.Add(Me.cboLeft)
        Me.spltMarginsAndHeight.Panel2.Controls.Add(Me.cboRight)
        Me.spltMarginsAndHeight.Panel2.Controls.Add(Me.cboIncrementHeight)
        Me.spltMarginsAndHeight.Panel2MinSize = 10
        Me.spltMarginsAndHeight.Size = New System.Drawing.Size(259, 160)
        Me.spltMarginsAndHeight.SplitterDistance = 25
        Me.spltMarginsAndHeight.TabIndex = 35
        '
        'lblMarginsAndHeight
        '
        Me.lblMarginsAndHeight.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblMarginsAndHeight.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMarginsAndHeight.Location = New System.Drawing.Point(4, 4)
        Me.lblMarginsAndHeight.Name = "lblMarginsAndHeight"
        Me.lblMarginsAndHeight.Size = New System.Drawing.Size(252, 20)
        Me.lblMarginsAndHeight.TabIndex = 0
        Me.lblMarginsAndHeight.Text = "+ Margins and Height"
        Me.lblMarginsAndHeight.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'spltVerticalGrid
        '
        Me.spltVerticalGrid.BackColor = System.Drawing.Color.Transparent
        Me.spltVerticalGrid.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.spltVerticalGrid.IsSplitterFixed = True
        Me.spltVerticalGrid.Location = New System.Drawing.Point(3, 500)
        Me.spltVerticalGrid.Name = "spltVerticalGrid"
        Me.spltVerticalGrid.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'spltVerticalGrid.Panel1
        '
        Me.spltVerticalGrid.Panel1.Controls.Add(Me.lblVerticalGrid)
        '
        'spltVerticalGrid.Panel2
        '
        Me.spltVerticalGrid.Panel2.Controls.Add(Me.Label8)
        Me.spltVerticalGrid.Panel2.Controls.Add(Me.lblGridLineColor)
        Me.spltVerticalGrid.Panel2.Controls.Add(Me.btnSelectGridLineColor)
        Me.spltVerticalGrid.Panel2.Controls.Add(Me.chkAddVerticalGrid)
        Me.spltVerticalGrid.Panel2.Controls.Add(Me.lblGridHeight)
        Me.spltVerticalGrid.Panel2.Controls.Add(Me.cboGridHeight)
        Me.spltVerticalGrid.Panel2MinSize = 10
        Me.spltVerticalGrid.Size = New System.Drawing.Size(259, 147)
        Me.spltVerticalGrid.SplitterDistance = 25
        Me.spltVerticalGrid.TabIndex = 36
        '
        'lblVerticalGrid
        '
        Me.lblVerticalGrid.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblVerticalGrid.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblVerticalGrid.Location = New System.Drawing.Point(4, 4)
        Me.lblVerticalGrid.Name = "lblVerticalGrid"
        Me.lblVerticalGrid.Size = New System.Drawing.Size(252, 20)
        Me.lblVerticalGrid.TabIndex = 0
        Me.lblVerticalGrid.Text = "+ Vertical Grid"
        Me.lblVerticalGrid.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(15, 85)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(74, 13)
        Me.Label8.TabIndex = 19
        Me.Label8.Text = "Grid line color:"
        '
        'lblGridLineColor
        '
        Me.lblGridLineColor.BackColor = System.Drawing.Color.Black
        Me.lblGridLineColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblGridLineColor.Location = New System.Drawing.Point(143, 80)
        Me.lblGridLineColor.Name = "lblGridLineColor"
        Me.lblGridLineColor.Size = New System.Drawing.Size(22, 22)
        Me.lblGridLineColor.TabIndex = 20
        Me.lblGridLineColor.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnSelectGridLineColor
        '
        Me.btnSelectGridLineColor.Location = New System.Drawing.Point(171, 80)
        Me.btnSelectGridLineColor.Name = "btnSelectGridLineColor"
        Me.btnSelectGridLineColor.Size = New System.Drawing.Size(74, 23)
        Me.btnSelectGridLineColor.TabIndex = 21
        Me.btnSelectGridLineColor.Text = "Select Color"
        Me.btnSelectGridLineColor.UseVisualStyleBackColor = True
        '
        'spltShapeStyles
        '
        Me.spltShapeStyles.BackColor = System.Drawing.Color.Transparent
        Me.spltShapeStyles.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.spltShapeStyles.IsSplitterFixed = True
        Me.spltShapeStyles.Location = New System.Drawing.Point(3, 653)
        Me.spltShapeStyles.Name = "spltShapeStyles"
        Me.spltShapeStyles.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'spltShapeStyles.Panel1
        '
        Me.spltShapeStyles.Panel1.Controls.Add(Me.lblShapeStyle)
        '
        'spltShapeStyles.Panel2
        '
        Me.spltShapeStyles.Panel2.Controls.Add(Me.chkFollowLegend)
        Me.spltShapeStyles.Panel2.Controls.Add(Me.chkAddLegend)
        Me.spltShapeStyles.Panel2.Controls.Add(Me.tabShapeStyles)
        Me.spltShapeStyles.Panel2.Controls.Add(Me.chkContrastingShades)
        Me.spltShapeStyles.Panel2MinSize = 10
        Me.spltShapeStyles.Size = New System.Drawing.Size(259, 552)
        Me.spltShapeStyles.SplitterDistance = 25
        Me.spltShapeStyles.TabIndex = 37
        '
        'lblShapeStyle
        '
        Me.lblShapeStyle.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblShapeStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblShapeStyle.Location = New System.Drawing.Point(4, 4)
        Me.lblShapeStyle.Name = "lblShapeStyle"
        Me.lblShapeStyle.Size = New System.Drawing.Size(252, 20)
        Me.lblShapeStyle.TabIndex = 0
        Me.lblShapeStyle.Text = "+ Timeline Shapes Style"
        Me.lblShapeStyle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'chkFollowLegend
        '
        Me.chkFollowLegend.AutoSize = True
        Me.chkFollowLegend.Location = New System.Drawing.Point(15, 10)
        Me.chkFollowLegend.Name = "chkFollowLegend"
        Me.chkFollowLegend.Size = New System.Drawing.Size(153, 17)
        Me.chkFollowLegend.TabIndex = 2
        Me.chkFollowLegend.Text = "Follow timeline legend style"
        Me.chkFollowLegend.UseVisualStyleBackColor = True
        '
        'chkAddLegend
        '
        Me.chkAddLegend.AutoSize = True
        Me.chkAddLegend.Location = New System.Drawing.Point(15, 495)
        Me.chkAddLegend.Name = "chkAddLegend"
        Me.chkAddLegend.Size = New System.Drawing.Size(177, 17)
        Me.chkAddLegend.TabIndex = 1
        Me.chkAddLegend.Text = "Add new timeline legend to slide"
        Me.chkAddLegend.UseVisualStyleBackColor = True
        '
        'tabShapeStyles
        '
        Me.tabShapeStyles.Controls.Add(Me.tab1ShapeOptions)
        Me.tabShapeStyles.Controls.Add(Me.tab2ShapeTextOptions)
        Me.tabShapeStyles.Location = New System.Drawing.Point(15, 43)
        Me.tabShapeStyles.Name = "tabShapeStyles"
        Me.tabShapeStyles.SelectedIndex = 0
        Me.tabShapeStyles.Size = New System.Drawing.Size(235, 416)
        Me.tabShapeStyles.TabIndex = 0
        '
        'tab1ShapeOptions
        '
        Me.tab1ShapeOptions.Controls.Add(Me.spltShapeEffects)
        Me.tab1ShapeOptions.Controls.Add(Me.spltShapeOutline)
        Me.tab1ShapeOptions.Controls.Add(Me.spltShapeFill)
        Me.tab1ShapeOptions.Location = New System.Drawing.Point(4, 22)
        Me.tab1ShapeOptions.Name = "tab1ShapeOptions"
        Me.tab1ShapeOptions.Padding = New System.Windows.Forms.Padding(3)
        Me.tab1ShapeOptions.Size = New System.Drawing.Size(227, 390)
        Me.tab1ShapeOptions.TabIndex = 0
        Me.tab1ShapeOptions.Text = "Shape Options"
        Me.tab1ShapeOptions.UseVisualStyleBackColor = True
        '
        'spltShapeEffects
        '
        Me.spltShapeEffects.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.spltShapeEffects.IsSplitterFixed = True
        Me.spltShapeEffects.Location = New System.Drawing.Point(5, 283)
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
        Me.spltShapeEffects.Size = New System.Drawing.Size(216, 95)
        Me.spltShapeEffects.SplitterDistance = 25
        Me.spltShapeEffects.TabIndex = 2
        '
        'lblShapeEffects
        '
        Me.lblShapeEffects.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblShapeEffects.Location = New System.Drawing.Point(4, 4)
        Me.lblShapeEffects.Name = "lblShapeEffects"
        Me.lblShapeEffects.Size = New System.Drawing.Size(199, 19)
        Me.lblShapeEffects.TabIndex = 0
        Me.lblShapeEffects.Text = "- Timeline Shape Effects"
        Me.lblShapeEffects.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'chkAddTopBevel
        '
        Me.chkAddTopBevel.AutoSize = True
        Me.chkAddTopBevel.Location = New System.Drawing.Point(15, 13)
        Me.chkAddTopBevel.Name = "chkAddTopBevel"
        Me.chkAddTopBevel.Size = New System.Drawing.Size(92, 17)
        Me.chkAddTopBevel.TabIndex = 1
        Me.chkAddTopBevel.Text = "Add top bevel"
        Me.chkAddTopBevel.UseVisualStyleBackColor = True
        '
        'chkAddshadow
        '
        Me.chkAddshadow.AutoSize = True
        Me.chkAddshadow.Location = New System.Drawing.Point(15, 43)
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
        Me.spltShapeOutline.Location = New System.Drawing.Point(5, 131)
        Me.spltShapeOutline.Name = "spltShapeOutline"
        Me.spltShapeOutline.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'spltShapeOutline.Panel1
        '
        Me.spltShapeOutline.Panel1.Controls.Add(Me.lblShapeOutline)
        '
        'spltShapeOutline.Panel2
        '
        Me.spltShapeOutline.Panel2.Controls.Add(Me.upDownOutlineWidth)
        Me.spltShapeOutline.Panel2.Controls.Add(Me.Label20)
        Me.spltShapeOutline.Panel2.Controls.Add(Me.radIncludeOutline)
        Me.spltShapeOutline.Panel2.Controls.Add(Me.Label18)
        Me.spltShapeOutline.Panel2.Controls.Add(Me.lblOutlineColor)
        Me.spltShapeOutline.Panel2.Controls.Add(Me.btnSelectOutlineColor)
        Me.spltShapeOutline.Panel2.Controls.Add(Me.radNoOutline)
        Me.spltShapeOutline.Size = New System.Drawing.Size(216, 150)
        Me.spltShapeOutline.SplitterDistance = 25
        Me.spltShapeOutline.TabIndex = 1
        '
        'lblShapeOutline
        '
        Me.lblShapeOutline.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblShapeOutline.Location = New System.Drawing.Point(4, 4)
        Me.lblShapeOutline.Name = "lblShapeOutline"
        Me.lblShapeOutline.Size = New System.Drawing.Size(199, 19)
        Me.lblShapeOutline.TabIndex = 0
        Me.lblShapeOutline.Text = "- Timeline Shape Outline"
        Me.lblShapeOutline.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'upDownOutlineWidth
        '
        Me.upDownOutlineWidth.DecimalPlaces = 2
        Me.upDownOutlineWidth.Increment = New Decimal(New Integer() {25, 0, 0, 131072})
        Me.upDownOutlineWidth.Location = New System.Drawing.Point(156, 98)
        Me.upDownOutlineWidth.Maximum = New Decimal(New Integer() {6, 0, 0, 0})
        Me.upDownOutlineWidth.Minimum = New Decimal(New Integer() {25, 0, 0, 131072})
        Me.upDownOutlineWidth.Name = "upDownOutlineWidth"
        Me.upDownOutlineWidth.Size = New System.Drawing.Size(42, 20)
        Me.upDownOutlineWidth.TabIndex = 10
        Me.upDownOutlineWidth.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(13, 100)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(77, 13)
        Me.Label20.TabIndex = 9
        Me.Label20.Text = "Outline weight:"
        '
        'radIncludeOutline
        '
        Me.radIncludeOutline.AutoSize = True
        Me.radIncludeOutline.Checked = True
        Me.radIncludeOutline.Location = New System.Drawing.Point(15, 40)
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
        Me.Label18.Location = New System.Drawing.Point(13, 70)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(34, 13)
        Me.Label18.TabIndex = 0
        Me.Label18.Text = "Color:"
        '
        'lblOutlineColor
        '
        Me.lblOutlineColor.BackColor = System.Drawing.Color.Black
        Me.lblOutlineColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblOutlineColor.Location = New System.Drawing.Point(95, 65)
        Me.lblOutlineColor.Name = "lblOutlineColor"
        Me.lblOutlineColor.Size = New System.Drawing.Size(22, 22)
        Me.lblOutlineColor.TabIndex = 5
        Me.lblOutlineColor.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnSelectOutlineColor
        '
        Me.btnSelectOutlineColor.Location = New System.Drawing.Point(124, 65)
        Me.btnSelectOutlineColor.Name = "btnSelectOutlineColor"
        Me.btnSelectOutlineColor.Size = New System.Drawing.Size(75, 23)
        Me.btnSelectOutlineColor.TabIndex = 6
        Me.btnSelectOutlineColor.Text = "Select Color"
        Me.btnSelectOutlineColor.UseVisualStyleBackColor = True
        '
        'radNoOutline
        '
        Me.radNoOutline.AutoSize = True
        Me.radNoOutline.Location = New System.Drawing.Point(15, 10)
        Me.radNoOutline.Name = "radNoOutline"
        Me.radNoOutline.Size = New System.Drawing.Size(73, 17)
        Me.radNoOutline.TabIndex = 7
        Me.radNoOutline.Text = "No outline"
        Me.radNoOutline.UseVisualStyleBackColor = True
        '
        'spltShapeFill
        '
        Me.spltShapeFill.IsSplitterFixed = True
        Me.spltShapeFill.Location = New System.Drawing.Point(5, 6)
        Me.spltShapeFill.Name = "spltShapeFill"
        Me.spltShapeFill.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'spltShapeFill.Panel1
        '
        Me.spltShapeFill.Panel1.Controls.Add(Me.lblShapeFill)
        '
        'spltShapeFill.Panel2
        '
        Me.spltShapeFill.Panel2.Controls.Add(Me.radGradientFill)
        Me.spltShapeFill.Panel2.Controls.Add(Me.Label12)
        Me.spltShapeFill.Panel2.Controls.Add(Me.radSolidFill)
        Me.spltShapeFill.Panel2.Controls.Add(Me.lblFillColor)
        Me.spltShapeFill.Panel2.Controls.Add(Me.btnSelectFillColor)
        Me.spltShapeFill.Size = New System.Drawing.Size(216, 123)
        Me.spltShapeFill.SplitterDistance = 25
        Me.spltShapeFill.TabIndex = 0
        '
        'lblShapeFill
        '
        Me.lblShapeFill.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblShapeFill.Location = New System.Drawing.Point(4, 4)
        Me.lblShapeFill.Name = "lblShapeFill"
        Me.lblShapeFill.Size = New System.Drawing.Size(199, 18)
        Me.lblShapeFill.TabIndex = 0
        Me.lblShapeFill.Text = "- Timeline Shape Fill"
        Me.lblShapeFill.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'radGradientFill
        '
        Me.radGradientFill.AutoSize = True
        Me.radGradientFill.Location = New System.Drawing.Point(15, 40)
        Me.radGradientFill.Name = "radGradientFill"
        Me.radGradientFill.Size = New System.Drawing.Size(77, 17)
        Me.radGradientFill.TabIndex = 3
        Me.radGradientFill.Text = "Gradient fill"
        Me.radGradientFill.UseVisualStyleBackColor = True
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(15, 70)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(34, 13)
        Me.Label12.TabIndex = 0
        Me.Label12.Text = "Color:"
        '
        'radSolidFill
        '
        Me.radSolidFill.AutoSize = True
        Me.radSolidFill.Checked = True
        Me.radSolidFill.Location = New System.Drawing.Point(15, 10)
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
        Me.lblFillColor.Location = New System.Drawing.Point(95, 65)
        Me.lblFillColor.Name = "lblFillColor"
        Me.lblFillColor.Size = New System.Drawing.Size(22, 22)
        Me.lblFillColor.TabIndex = 5
        Me.lblFillColor.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnSelectFillColor
        '
        Me.btnSelectFillColor.Location = New System.Drawing.Point(123, 65)
        Me.btnSelectFillColor.Name = "btnSelectFillColor"
        Me.btnSelectFillColor.Size = New System.Drawing.Size(75, 23)
        Me.btnSelectFillColor.TabIndex = 6
        Me.btnSelectFillColor.Text = "Select Color"
        Me.btnSelectFillColor.UseVisualStyleBackColor = True
        '
        'tab2ShapeTextOptions
        '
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
        Me.tab2ShapeTextOptions.Size = New System.Drawing.Size(227, 390)
        Me.tab2ShapeTextOptions.TabIndex = 1
        Me.tab2ShapeTextOptions.Text = "Text Options"
        Me.tab2ShapeTextOptions.UseVisualStyleBackColor = True
        '
        'cboFontSize
        '
        Me.cboFontSize.FormattingEnabled = True
        Me.cboFontSize.Location = New System.Drawing.Point(94, 42)
        Me.cboFontSize.Name = "cboFontSize"
        Me.cboFontSize.Size = New System.Drawing.Size(75, 21)
        Me.cboFontSize.TabIndex = 14
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(17, 42)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(52, 13)
        Me.Label22.TabIndex = 13
        Me.Label22.Text = "Font size:"
        '
        'chkUnderline
        '
        Me.chkUnderline.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkUnderline.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkUnderline.Location = New System.Drawing.Point(83, 72)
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
        Me.chkItalic.Location = New System.Drawing.Point(52, 72)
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
        Me.chkBold.Location = New System.Drawing.Point(21, 72)
        Me.chkBold.Name = "chkBold"
        Me.chkBold.Size = New System.Drawing.Size(25, 25)
        Me.chkBold.TabIndex = 10
        Me.chkBold.Text = "B"
        Me.chkBold.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.chkBold.UseVisualStyleBackColor = True
        '
        'btnSelectFontColor
        '
        Me.btnSelectFontColor.Location = New System.Drawing.Point(94, 7)
        Me.btnSelectFontColor.Name = "btnSelectFontColor"
        Me.btnSelectFontColor.Size = New System.Drawing.Size(75, 23)
        Me.btnSelectFontColor.TabIndex = 9
        Me.btnSelectFontColor.Text = "Select Color"
        Me.btnSelectFontColor.UseVisualStyleBackColor = True
        '
        'lblFontColor
        '
        Me.lblFontColor.BackColor = System.Drawing.Color.Black
        Me.lblFontColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblFontColor.Location = New System.Drawing.Point(64, 7)
        Me.lblFontColor.Name = "lblFontColor"
        Me.lblFontColor.Size = New System.Drawing.Size(22, 22)
        Me.lblFontColor.TabIndex = 8
        Me.lblFontColor.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(17, 12)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(34, 13)
        Me.Label15.TabIndex = 7
        Me.Label15.Text = "Color:"
        '
        'TimelineToolsUC
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Controls.Add(Me.spltShapeStyles)
        Me.Controls.Add(Me.spltVerticalGrid)
        Me.Controls.Add(Me.spltMarginsAndHeight)
        Me.Controls.Add(Me.spltBasics)
        Me.Controls.Add(Me.spltIncrementFormatting)
        Me.Controls.Add(Me.btnMake)
        Me.Margin = New System.Windows.Forms.Padding(0)
        Me.Name = "TimelineToolsUC"
        Me.Size = New System.Drawing.Size(275, 1259)
        Me.spltIncrementFormatting.Panel1.ResumeLayout(False)
        Me.spltIncrementFormatting.Panel2.ResumeLayout(False)
        Me.spltIncrementFormatting.Panel2.PerformLayout()
        CType(Me.spltIncrementFormatting, System.ComponentModel.ISupportInitialize).EndInit()
        Me.spltIncrementFormatting.ResumeLayout(False)
        Me.spltBasics.Panel1.ResumeLayout(False)
        Me.spltBasics.Panel2.ResumeLayout(False)
        Me.spltBasics.Panel2.PerformLayout()
        CType(Me.spltBasics, System.ComponentModel.ISupportInitialize).EndInit()
        Me.spltBasics.ResumeLayout(False)
        Me.spltMarginsAndHeight.Panel1.ResumeLayout(False)
        Me.spltMarginsAndHeight.Panel2.ResumeLayout(False)
        Me.spltMarginsAndHeight.Panel2.PerformLayout()
        CType(Me.spltMarginsAndHeight, System.ComponentModel.ISupportInitialize).EndInit()
        Me.spltMarginsAndHeight.ResumeLayout(False)
        Me.spltVerticalGrid.Panel1.ResumeLayout(False)
        Me.spltVerticalGrid.Panel2.ResumeLayout(False)
        Me.spltVerticalGrid.Panel2.PerformLayout()
        CType(Me.spltVerticalGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.spltVerticalGrid.ResumeLayout(False)
        Me.spltShapeStyles.Panel1.ResumeLayout(False)
        Me.spltShapeStyles.Panel2.ResumeLayout(False)
        Me.spltShapeStyles.Panel2.PerformLayout()
        CType(Me.spltShapeStyles, System.ComponentModel.ISupportInitialize).EndInit()
        Me.spltShapeStyles.ResumeLayout(False)
        Me.tabShapeStyles.ResumeLayout(False)
        Me.tab1ShapeOptions.ResumeLayout(False)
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
        CType(Me.upDownOutlineWidth, System.ComponentModel.ISupportInitialize).EndInit()
        Me.spltShapeFill.Panel1.ResumeLayout(False)
        Me.spltShapeFill.Panel2.ResumeLayout(False)
        Me.spltShapeFill.Panel2.PerformLayout()
        CType(Me.spltShapeFill, System.ComponentModel.ISupportInitialize).EndInit()
        Me.spltShapeFill.ResumeLayout(False)
        Me.tab2ShapeTextOptions.ResumeLayout(False)
        Me.tab2ShapeTextOptions.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents chkContrastingShades As CheckBox
    Friend WithEvents chkYearLabels As CheckBox
    Friend WithEvents Label6 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents cboIncrementHeight As ComboBox
    Friend WithEvents cboTop As ComboBox
    Friend WithEvents cboRight As ComboBox
    Friend WithEvents cboLeft As ComboBox
    Friend WithEvents Label2 As Label
    Friend WithEvents dtStart As DateTimePicker
    Friend WithEvents chkAddVerticalGrid As CheckBox
    Friend WithEvents btnMake As Button
    Friend WithEvents cboTimelineFormat As ComboBox
    Friend WithEvents Label13 As Label
    Friend WithEvents cboGridHeight As ComboBox
    Friend WithEvents lblGridHeight As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents cboQuarterFormat As ComboBox
    Friend WithEvents cboMonthFormat As ComboBox
    Friend WithEvents Label7 As Label
    Friend WithEvents cboDayFormat As ComboBox
    Friend WithEvents Label9 As Label
    Friend WithEvents cboHourFormat As ComboBox
    Friend WithEvents Label10 As Label
    Friend WithEvents spltIncrementFormatting As SplitContainer
    Friend WithEvents lblIncrementFormatting As Label
    Friend WithEvents spltBasics As SplitContainer
    Friend WithEvents lblBasics As Label
    Friend WithEvents spltMarginsAndHeight As SplitContainer
    Friend WithEvents lblMarginsAndHeight As Label
    Friend WithEvents spltVerticalGrid As SplitContainer
    Friend WithEvents lblVerticalGrid As Label
    Friend WithEvents spltShapeStyles As SplitContainer
    Friend WithEvents lblShapeStyle As Label
    Friend WithEvents chkAddLegend As CheckBox
    Friend WithEvents tabShapeStyles As TabControl
    Friend WithEvents tab1ShapeOptions As TabPage
    Friend WithEvents btnSelectFillColor As Button
    Friend WithEvents lblFillColor As Label
    Friend WithEvents chkAddshadow As CheckBox
    Friend WithEvents radGradientFill As RadioButton
    Friend WithEvents radSolidFill As RadioButton
    Friend WithEvents chkAddTopBevel As CheckBox
    Friend WithEvents Label12 As Label
    Friend WithEvents tab2ShapeTextOptions As TabPage
    Friend WithEvents btnSelectFontColor As Button
    Friend WithEvents lblFontColor As Label
    Friend WithEvents Label15 As Label
    Friend WithEvents radIncludeOutline As RadioButton
    Friend WithEvents spltShapeFill As SplitContainer
    Friend WithEvents lblShapeFill As Label
    Friend WithEvents radNoOutline As RadioButton
    Friend WithEvents Label16 As Label
    Friend WithEvents dtFinish As DateTimePicker
    Friend WithEvents spltShapeEffects As SplitContainer
    Friend WithEvents lblShapeEffects As Label
    Friend WithEvents spltShapeOutline As SplitContainer
    Friend WithEvents lblShapeOutline As Label
    Friend WithEvents upDownOutlineWidth As NumericUpDown
    Friend WithEvents Label20 As Label
    Friend WithEvents Label18 As Label
    Friend WithEvents lblOutlineColor As Label
    Friend WithEvents btnSelectOutlineColor As Button
    Friend WithEvents cboFontSize As ComboBox
    Friend WithEvents Label22 As Label
    Friend WithEvents chkUnderline As CheckBox
    Friend WithEvents chkItalic As CheckBox
    Friend WithEvents chkBold As CheckBox
    Friend WithEvents chkFollowLegend As CheckBox
    Friend WithEvents Label8 As Label
    Friend WithEvents lblGridLineColor As Label
    Friend WithEvents btnSelectGridLineColor As Button
End Class

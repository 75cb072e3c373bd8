<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class SwimlaneToolsUC
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.spltShapeStyles = New System.Windows.Forms.SplitContainer()
        Me.lblShapeStyle = New System.Windows.Forms.Label()
        Me.tabShapeStyles = New System.Windows.Forms.TabControl()
        Me.tab1ShapeOptions = New System.Windows.Forms.TabPage()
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
        Me.btnMake = New System.Windows.Forms.Button()
        Me.spltBasics = New System.Windows.Forms.SplitContainer()
        Me.lblBasics = New System.Windows.Forms.Label()
        Me.radVerticalText = New System.Windows.Forms.RadioButton()
        Me.radHorizontalText = New System.Windows.Forms.RadioButton()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtSwimlaneText = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.spltMarginAndHeight = New System.Windows.Forms.SplitContainer()
        Me.lblTopMarginAndHeight = New System.Windows.Forms.Label()
        Me.chkUseSelectedTasksForSwimlane = New System.Windows.Forms.CheckBox()
        Me.numUpDownHeight = New System.Windows.Forms.NumericUpDown()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.numUpDownTopMargin = New System.Windows.Forms.NumericUpDown()
        Me.Label23 = New System.Windows.Forms.Label()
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
        CType(Me.spltBasics, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.spltBasics.Panel1.SuspendLayout()
        Me.spltBasics.Panel2.SuspendLayout()
        Me.spltBasics.SuspendLayout()
        CType(Me.spltMarginAndHeight, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.spltMarginAndHeight.Panel1.SuspendLayout()
        Me.spltMarginAndHeight.Panel2.SuspendLayout()
        Me.spltMarginAndHeight.SuspendLayout()
        CType(Me.numUpDownHeight, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numUpDownTopMargin, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'spltShapeStyles
        '
        Me.spltShapeStyles.BackColor = System.Drawing.Color.Transparent
        Me.spltShapeStyles.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.spltShapeStyles.IsSplitterFixed = True
        Me.spltShapeStyles.Location = New System.Drawing.Point(3, 298)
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
        Me.spltShapeStyles.Panel2MinSize = 10
        Me.spltShapeStyles.Size = New System.Drawing.Size(259, 470)
        Me.spltShapeStyles.SplitterDistance = 25
        Me.spltShapeStyles.TabIndex = 55
        '
        'lblShapeStyle
        '
        Me.lblShapeStyle.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblShapeStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblShapeStyle.Location = New System.Drawing.Point(4, 4)
        Me.lblShapeStyle.Name = "lblShapeStyle"
        Me.lblShapeStyle.Size = New System.Drawing.Size(252, 20)
        Me.lblShapeStyle.TabIndex = 0
        Me.lblShapeStyle.Text = "+ Swimlane Shape Style"
        Me.lblShapeStyle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tabShapeStyles
        '
        Me.tabShapeStyles.Controls.Add(Me.tab1ShapeOptions)
        Me.tabShapeStyles.Controls.Add(Me.tab2ShapeTextOptions)
        Me.tabShapeStyles.Location = New System.Drawing.Point(15, 10)
        Me.tabShapeStyles.Name = "tabShapeStyles"
        Me.tabShapeStyles.SelectedIndex = 0
        Me.tabShapeStyles.Size = New System.Drawing.Size(232, 420)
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
        Me.tab1ShapeOptions.Size = New System.Drawing.Size(224, 394)
        Me.tab1ShapeOptions.TabIndex = 0
        Me.tab1ShapeOptions.Text = "Shape Options"
        Me.tab1ShapeOptions.UseVisualStyleBackColor = True
        '
        'spltShapeEffects
        '
        Me.spltShapeEffects.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.spltShapeEffects.IsSplitterFixed = True
        Me.spltShapeEffects.Location = New System.Drawing.Point(3, 291)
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
        Me.spltShapeEffects.Size = New System.Drawing.Size(214, 93)
        Me.spltShapeEffects.SplitterDistance = 25
        Me.spltShapeEffects.TabIndex = 2
        '
        'lblShapeEffects
        '
        Me.lblShapeEffects.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblShapeEffects.Location = New System.Drawing.Point(4, 4)
        Me.lblShapeEffects.Name = "lblShapeEffects"
        Me.lblShapeEffects.Size = New System.Drawing.Size(208, 19)
        Me.lblShapeEffects.TabIndex = 0
        Me.lblShapeEffects.Text = "- Swimlane Shape Effects"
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
        Me.spltShapeOutline.Location = New System.Drawing.Point(3, 135)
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
        Me.spltShapeOutline.Size = New System.Drawing.Size(214, 150)
        Me.spltShapeOutline.SplitterDistance = 25
        Me.spltShapeOutline.TabIndex = 1
        '
        'lblShapeOutline
        '
        Me.lblShapeOutline.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblShapeOutline.Location = New System.Drawing.Point(4, 4)
        Me.lblShapeOutline.Name = "lblShapeOutline"
        Me.lblShapeOutline.Size = New System.Drawing.Size(208, 19)
        Me.lblShapeOutline.TabIndex = 0
        Me.lblShapeOutline.Text = "- Swimlane Shape Outline"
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
        Me.spltShapeFill.ForeColor = System.Drawing.Color.Black
        Me.spltShapeFill.IsSplitterFixed = True
        Me.spltShapeFill.Location = New System.Drawing.Point(3, 6)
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
        Me.spltShapeFill.Size = New System.Drawing.Size(214, 123)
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
        Me.lblShapeFill.Text = "- Swimlane Shape Fill"
        Me.lblShapeFill.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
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
        Me.Label12.Size = New System.Drawing.Size(81, 13)
        Me.Label12.TabIndex = 0
        Me.Label12.Text = "Swimlane color:"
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
        Me.tab2ShapeTextOptions.Size = New System.Drawing.Size(224, 394)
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
        Me.chkUnderline.Location = New System.Drawing.Point(80, 76)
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
        Me.chkItalic.Location = New System.Drawing.Point(49, 76)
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
        Me.chkBold.Location = New System.Drawing.Point(18, 76)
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
        'btnMake
        '
        Me.btnMake.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnMake.Location = New System.Drawing.Point(15, 779)
        Me.btnMake.Name = "btnMake"
        Me.btnMake.Size = New System.Drawing.Size(244, 38)
        Me.btnMake.TabIndex = 59
        Me.btnMake.Text = "Make Swimlane"
        Me.btnMake.UseVisualStyleBackColor = True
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
        Me.spltBasics.Panel2.Controls.Add(Me.radVerticalText)
        Me.spltBasics.Panel2.Controls.Add(Me.radHorizontalText)
        Me.spltBasics.Panel2.Controls.Add(Me.Label2)
        Me.spltBasics.Panel2.Controls.Add(Me.txtSwimlaneText)
        Me.spltBasics.Panel2.Controls.Add(Me.Label1)
        Me.spltBasics.Panel2MinSize = 10
        Me.spltBasics.Size = New System.Drawing.Size(259, 130)
        Me.spltBasics.SplitterDistance = 25
        Me.spltBasics.TabIndex = 60
        '
        'lblBasics
        '
        Me.lblBasics.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblBasics.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBasics.Location = New System.Drawing.Point(4, 1)
        Me.lblBasics.Name = "lblBasics"
        Me.lblBasics.Size = New System.Drawing.Size(252, 23)
        Me.lblBasics.TabIndex = 1
        Me.lblBasics.Text = "- Swimlane Basics"
        Me.lblBasics.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'radVerticalText
        '
        Me.radVerticalText.AutoSize = True
        Me.radVerticalText.Location = New System.Drawing.Point(183, 70)
        Me.radVerticalText.Name = "radVerticalText"
        Me.radVerticalText.Size = New System.Drawing.Size(60, 17)
        Me.radVerticalText.TabIndex = 24
        Me.radVerticalText.TabStop = True
        Me.radVerticalText.Text = "Vertical"
        Me.radVerticalText.UseVisualStyleBackColor = True
        '
        'radHorizontalText
        '
        Me.radHorizontalText.AutoSize = True
        Me.radHorizontalText.Location = New System.Drawing.Point(108, 70)
        Me.radHorizontalText.Name = "radHorizontalText"
        Me.radHorizontalText.Size = New System.Drawing.Size(72, 17)
        Me.radHorizontalText.TabIndex = 23
        Me.radHorizontalText.TabStop = True
        Me.radHorizontalText.Text = "Horizontal"
        Me.radHorizontalText.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(15, 72)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(76, 13)
        Me.Label2.TabIndex = 22
        Me.Label2.Text = "Text Direction:"
        '
        'txtSwimlaneText
        '
        Me.txtSwimlaneText.Location = New System.Drawing.Point(108, 10)
        Me.txtSwimlaneText.Multiline = True
        Me.txtSwimlaneText.Name = "txtSwimlaneText"
        Me.txtSwimlaneText.Size = New System.Drawing.Size(135, 53)
        Me.txtSwimlaneText.TabIndex = 21
        Me.txtSwimlaneText.Text = "This is the text that will appear on the shape."
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(15, 10)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(79, 13)
        Me.Label1.TabIndex = 20
        Me.Label1.Text = "Swimlane Text:"
        '
        'spltMarginAndHeight
        '
        Me.spltMarginAndHeight.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.spltMarginAndHeight.IsSplitterFixed = True
        Me.spltMarginAndHeight.Location = New System.Drawing.Point(3, 139)
        Me.spltMarginAndHeight.Name = "spltMarginAndHeight"
        Me.spltMarginAndHeight.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'spltMarginAndHeight.Panel1
        '
        Me.spltMarginAndHeight.Panel1.Controls.Add(Me.lblTopMarginAndHeight)
        '
        'spltMarginAndHeight.Panel2
        '
        Me.spltMarginAndHeight.Panel2.Controls.Add(Me.chkUseSelectedTasksForSwimlane)
        Me.spltMarginAndHeight.Panel2.Controls.Add(Me.numUpDownHeight)
        Me.spltMarginAndHeight.Panel2.Controls.Add(Me.Label24)
        Me.spltMarginAndHeight.Panel2.Controls.Add(Me.numUpDownTopMargin)
        Me.spltMarginAndHeight.Panel2.Controls.Add(Me.Label23)
        Me.spltMarginAndHeight.Size = New System.Drawing.Size(259, 153)
        Me.spltMarginAndHeight.SplitterDistance = 25
        Me.spltMarginAndHeight.TabIndex = 61
        '
        'lblTopMarginAndHeight
        '
        Me.lblTopMarginAndHeight.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblTopMarginAndHeight.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTopMarginAndHeight.Location = New System.Drawing.Point(4, 4)
        Me.lblTopMarginAndHeight.Name = "lblTopMarginAndHeight"
        Me.lblTopMarginAndHeight.Size = New System.Drawing.Size(253, 20)
        Me.lblTopMarginAndHeight.TabIndex = 0
        Me.lblTopMarginAndHeight.Text = "+ Margin and Height"
        Me.lblTopMarginAndHeight.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'chkUseSelectedTasksForSwimlane
        '
        Me.chkUseSelectedTasksForSwimlane.Checked = True
        Me.chkUseSelectedTasksForSwimlane.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkUseSelectedTasksForSwimlane.Location = New System.Drawing.Point(15, 10)
        Me.chkUseSelectedTasksForSwimlane.Name = "chkUseSelectedTasksForSwimlane"
        Me.chkUseSelectedTasksForSwimlane.Size = New System.Drawing.Size(232, 48)
        Me.chkUseSelectedTasksForSwimlane.TabIndex = 54
        Me.chkUseSelectedTasksForSwimlane.Text = "Use selected tasks to determine top margin and height"
        Me.chkUseSelectedTasksForSwimlane.UseVisualStyleBackColor = True
        '
        'numUpDownHeight
        '
        Me.numUpDownHeight.DecimalPlaces = 2
        Me.numUpDownHeight.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.numUpDownHeight.Location = New System.Drawing.Point(180, 91)
        Me.numUpDownHeight.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.numUpDownHeight.Minimum = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.numUpDownHeight.Name = "numUpDownHeight"
        Me.numUpDownHeight.Size = New System.Drawing.Size(62, 20)
        Me.numUpDownHeight.TabIndex = 53
        Me.numUpDownHeight.Value = New Decimal(New Integer() {3, 0, 0, 0})
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.BackColor = System.Drawing.Color.Transparent
        Me.Label24.Location = New System.Drawing.Point(12, 63)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(124, 13)
        Me.Label24.TabIndex = 50
        Me.Label24.Text = "Top margin from timeline:"
        '
        'numUpDownTopMargin
        '
        Me.numUpDownTopMargin.DecimalPlaces = 2
        Me.numUpDownTopMargin.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.numUpDownTopMargin.Location = New System.Drawing.Point(180, 61)
        Me.numUpDownTopMargin.Minimum = New Decimal(New Integer() {100, 0, 0, -2147483648})
        Me.numUpDownTopMargin.Name = "numUpDownTopMargin"
        Me.numUpDownTopMargin.Size = New System.Drawing.Size(62, 20)
        Me.numUpDownTopMargin.TabIndex = 52
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.BackColor = System.Drawing.Color.Transparent
        Me.Label23.Location = New System.Drawing.Point(12, 93)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(127, 13)
        Me.Label23.TabIndex = 51
        Me.Label23.Text = "Swimlane height (inches):"
        '
        'SwimlaneToolsUC
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.Controls.Add(Me.spltMarginAndHeight)
        Me.Controls.Add(Me.spltBasics)
        Me.Controls.Add(Me.btnMake)
        Me.Controls.Add(Me.spltShapeStyles)
        Me.Name = "SwimlaneToolsUC"
        Me.Size = New System.Drawing.Size(275, 845)
        Me.spltShapeStyles.Panel1.ResumeLayout(False)
        Me.spltShapeStyles.Panel2.ResumeLayout(False)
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
        CType(Me.numUpDownOutlineWidth, System.ComponentModel.ISupportInitialize).EndInit()
        Me.spltShapeFill.Panel1.ResumeLayout(False)
        Me.spltShapeFill.Panel2.ResumeLayout(False)
        Me.spltShapeFill.Panel2.PerformLayout()
        CType(Me.spltShapeFill, System.ComponentModel.ISupportInitialize).EndInit()
        Me.spltShapeFill.ResumeLayout(False)
        Me.tab2ShapeTextOptions.ResumeLayout(False)
        Me.tab2ShapeTextOptions.PerformLayout()
        Me.spltBasics.Panel1.ResumeLayout(False)
        Me.spltBasics.Panel2.ResumeLayout(False)
        Me.spltBasics.Panel2.PerformLayout()
        CType(Me.spltBasics, System.ComponentModel.ISupportInitialize).EndInit()
        Me.spltBasics.ResumeLayout(False)
        Me.spltMarginAndHeight.Panel1.ResumeLayout(False)
        Me.spltMarginAndHeight.Panel2.ResumeLayout(False)
        Me.spltMarginAndHeight.Panel2.PerformLayout()
        CType(Me.spltMarginAndHeight, System.ComponentModel.ISupportInitialize).EndInit()
        Me.spltMarginAndHeight.ResumeLayout(False)
        CType(Me.numUpDownHeight, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numUpDownTopMargin, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents spltShapeStyles As SplitContainer
    Friend WithEvents lblShapeStyle As Label
    Friend WithEvents tabShapeStyles As TabControl
    Friend WithEvents tab1ShapeOptions As TabPage
    Friend WithEvents spltShapeEffects As SplitContainer
    Friend WithEvents lblShapeEffects As Label
    Friend WithEvents chkAddTopBevel As CheckBox
    Friend WithEvents chkAddshadow As CheckBox
    Friend WithEvents spltShapeOutline As SplitContainer
    Friend WithEvents lblShapeOutline As Label
    Friend WithEvents numUpDownOutlineWidth As NumericUpDown
    Friend WithEvents Label20 As Label
    Friend WithEvents radIncludeOutline As RadioButton
    Friend WithEvents Label18 As Label
    Friend WithEvents lblOutlineColor As Label
    Friend WithEvents btnSelectOutlineColor As Button
    Friend WithEvents radNoOutline As RadioButton
    Friend WithEvents spltShapeFill As SplitContainer
    Friend WithEvents lblShapeFill As Label
    Friend WithEvents radGradientFill As RadioButton
    Friend WithEvents Label12 As Label
    Friend WithEvents radSolidFill As RadioButton
    Friend WithEvents lblFillColor As Label
    Friend WithEvents btnSelectFillColor As Button
    Friend WithEvents tab2ShapeTextOptions As TabPage
    Friend WithEvents cboFontSize As ComboBox
    Friend WithEvents Label22 As Label
    Friend WithEvents chkUnderline As CheckBox
    Friend WithEvents chkItalic As CheckBox
    Friend WithEvents chkBold As CheckBox
    Friend WithEvents btnSelectFontColor As Button
    Friend WithEvents lblFontColor As Label
    Friend WithEvents Label15 As Label
    Friend WithEvents btnMake As Button
    Friend WithEvents spltBasics As SplitContainer
    Friend WithEvents lblBasics As Label
    Friend WithEvents txtSwimlaneText As TextBox
    Friend WithEvents Label1 As Label
    Friend WithEvents spltMarginAndHeight As SplitContainer
    Friend WithEvents lblTopMarginAndHeight As Label
    Friend WithEvents chkUseSelectedTasksForSwimlane As CheckBox
    Friend WithEvents numUpDownHeight As NumericUpDown
    Friend WithEvents Label24 As Label
    Friend WithEvents numUpDownTopMargin As NumericUpDown
    Friend WithEvents Label23 As Label
    Friend WithEvents radVerticalText As RadioButton
    Friend WithEvents radHorizontalText As RadioButton
    Friend WithEvents Label2 As Label
End Class

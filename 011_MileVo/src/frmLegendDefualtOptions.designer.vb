<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmLegendDefualtOptions
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmLegendDefualtOptions))
        Me.tabOptions = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.ElementHost3 = New System.Windows.Forms.Integration.ElementHost()
        Me.cpRightShapeFill = New CyraVik.WPF.Extended.LanviZo()
        Me.ElementHost2 = New System.Windows.Forms.Integration.ElementHost()
        Me.cpLeftShapeFill = New CyraVik.WPF.Extended.LanviZo()
        Me.ElementHost1 = New System.Windows.Forms.Integration.ElementHost()
        Me.cpMainShapeFill = New CyraVik.WPF.Extended.LanviZo()
        Me.lblRightShapeColorText = New System.Windows.Forms.Label()
        Me.radSolidFill = New System.Windows.Forms.RadioButton()
        Me.lblLeftShapeColorText = New System.Windows.Forms.Label()
        Me.lblMainShapeFill = New System.Windows.Forms.Label()
        Me.radGradientFill = New System.Windows.Forms.RadioButton()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.ElementHost4 = New System.Windows.Forms.Integration.ElementHost()
        Me.cpOutlineColor = New CyraVik.WPF.Extended.LanviZo()
        Me.numUpDownOutlineWidth = New System.Windows.Forms.NumericUpDown()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.radIncludeOutline = New System.Windows.Forms.RadioButton()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.radNoOutline = New System.Windows.Forms.RadioButton()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.chkAddTopBevel = New System.Windows.Forms.CheckBox()
        Me.chkAddshadow = New System.Windows.Forms.CheckBox()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.ElementHost5 = New System.Windows.Forms.Integration.ElementHost()
        Me.cpFontColor = New CyraVik.WPF.Extended.LanviZo()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cboTextAlignment = New System.Windows.Forms.ComboBox()
        Me.cboFontSize = New System.Windows.Forms.ComboBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.chkUnderline = New System.Windows.Forms.CheckBox()
        Me.chkItalic = New System.Windows.Forms.CheckBox()
        Me.chkBold = New System.Windows.Forms.CheckBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.tpShapeStyle = New System.Windows.Forms.TabPage()
        Me.numRightShapeRotation = New System.Windows.Forms.NumericUpDown()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.numLeftShapeRotation = New System.Windows.Forms.NumericUpDown()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.numCenterShapeRelativeSize = New System.Windows.Forms.NumericUpDown()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cboLegendType = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnAccept = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.btnAddNewLegendType = New System.Windows.Forms.Button()
        Me.btnRemoveLegendType = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cboLegendShapeStyle = New System.Windows.Forms.ComboBox()
        Me.tabOptions.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        CType(Me.numUpDownOutlineWidth, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage3.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.tpShapeStyle.SuspendLayout()
        CType(Me.numRightShapeRotation, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numLeftShapeRotation, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numCenterShapeRelativeSize, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'tabOptions
        '
        Me.tabOptions.Controls.Add(Me.TabPage1)
        Me.tabOptions.Controls.Add(Me.TabPage2)
        Me.tabOptions.Controls.Add(Me.TabPage3)
        Me.tabOptions.Controls.Add(Me.TabPage4)
        Me.tabOptions.Controls.Add(Me.tpShapeStyle)
        Me.tabOptions.Location = New System.Drawing.Point(15, 45)
        Me.tabOptions.Name = "tabOptions"
        Me.tabOptions.SelectedIndex = 0
        Me.tabOptions.Size = New System.Drawing.Size(298, 165)
        Me.tabOptions.TabIndex = 16
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.ElementHost3)
        Me.TabPage1.Controls.Add(Me.ElementHost2)
        Me.TabPage1.Controls.Add(Me.ElementHost1)
        Me.TabPage1.Controls.Add(Me.lblRightShapeColorText)
        Me.TabPage1.Controls.Add(Me.radSolidFill)
        Me.TabPage1.Controls.Add(Me.lblLeftShapeColorText)
        Me.TabPage1.Controls.Add(Me.lblMainShapeFill)
        Me.TabPage1.Controls.Add(Me.radGradientFill)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(290, 139)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Default Fill"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'ElementHost3
        '
        Me.ElementHost3.Location = New System.Drawing.Point(121, 100)
        Me.ElementHost3.Name = "ElementHost3"
        Me.ElementHost3.Size = New System.Drawing.Size(99, 22)
        Me.ElementHost3.TabIndex = 26
        Me.ElementHost3.Text = "ElementHost3"
        Me.ElementHost3.Child = Me.cpRightShapeFill
        '
        'ElementHost2
        '
        Me.ElementHost2.Location = New System.Drawing.Point(121, 71)
        Me.ElementHost2.Name = "ElementHost2"
        Me.ElementHost2.Size = New System.Drawing.Size(99, 22)
        Me.ElementHost2.TabIndex = 25
        Me.ElementHost2.Text = "ElementHost2"
        Me.ElementHost2.Child = Me.cpLeftShapeFill
        '
        'ElementHost1
        '
        Me.ElementHost1.Location = New System.Drawing.Point(121, 42)
        Me.ElementHost1.Name = "ElementHost1"
        Me.ElementHost1.Size = New System.Drawing.Size(99, 22)
        Me.ElementHost1.TabIndex = 24
        Me.ElementHost1.Text = "ElementHost1"
        Me.ElementHost1.Child = Me.cpMainShapeFill
        '
        'lblRightShapeColorText
        '
        Me.lblRightShapeColorText.AutoSize = True
        Me.lblRightShapeColorText.Location = New System.Drawing.Point(15, 105)
        Me.lblRightShapeColorText.Name = "lblRightShapeColorText"
        Me.lblRightShapeColorText.Size = New System.Drawing.Size(93, 13)
        Me.lblRightShapeColorText.TabIndex = 21
        Me.lblRightShapeColorText.Text = "Right shape color:"
        '
        'radSolidFill
        '
        Me.radSolidFill.AutoSize = True
        Me.radSolidFill.Checked = True
        Me.radSolidFill.Location = New System.Drawing.Point(15, 15)
        Me.radSolidFill.Name = "radSolidFill"
        Me.radSolidFill.Size = New System.Drawing.Size(60, 17)
        Me.radSolidFill.TabIndex = 14
        Me.radSolidFill.TabStop = True
        Me.radSolidFill.Text = "Solid fill"
        Me.radSolidFill.UseVisualStyleBackColor = True
        '
        'lblLeftShapeColorText
        '
        Me.lblLeftShapeColorText.AutoSize = True
        Me.lblLeftShapeColorText.Location = New System.Drawing.Point(15, 75)
        Me.lblLeftShapeColorText.Name = "lblLeftShapeColorText"
        Me.lblLeftShapeColorText.Size = New System.Drawing.Size(86, 13)
        Me.lblLeftShapeColorText.TabIndex = 18
        Me.lblLeftShapeColorText.Text = "Left shape color:"
        '
        'lblMainShapeFill
        '
        Me.lblMainShapeFill.AutoSize = True
        Me.lblMainShapeFill.Location = New System.Drawing.Point(15, 45)
        Me.lblMainShapeFill.Name = "lblMainShapeFill"
        Me.lblMainShapeFill.Size = New System.Drawing.Size(91, 13)
        Me.lblMainShapeFill.TabIndex = 13
        Me.lblMainShapeFill.Text = "Main shape color:"
        '
        'radGradientFill
        '
        Me.radGradientFill.AutoSize = True
        Me.radGradientFill.Location = New System.Drawing.Point(121, 15)
        Me.radGradientFill.Name = "radGradientFill"
        Me.radGradientFill.Size = New System.Drawing.Size(77, 17)
        Me.radGradientFill.TabIndex = 15
        Me.radGradientFill.Text = "Gradient fill"
        Me.radGradientFill.UseVisualStyleBackColor = True
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.ElementHost4)
        Me.TabPage2.Controls.Add(Me.numUpDownOutlineWidth)
        Me.TabPage2.Controls.Add(Me.Label14)
        Me.TabPage2.Controls.Add(Me.radIncludeOutline)
        Me.TabPage2.Controls.Add(Me.Label15)
        Me.TabPage2.Controls.Add(Me.radNoOutline)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(290, 139)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Default Outline"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'ElementHost4
        '
        Me.ElementHost4.Location = New System.Drawing.Point(115, 42)
        Me.ElementHost4.Name = "ElementHost4"
        Me.ElementHost4.Size = New System.Drawing.Size(99, 22)
        Me.ElementHost4.TabIndex = 25
        Me.ElementHost4.Text = "ElementHost4"
        Me.ElementHost4.Child = Me.cpOutlineColor
        '
        'numUpDownOutlineWidth
        '
        Me.numUpDownOutlineWidth.DecimalPlaces = 2
        Me.numUpDownOutlineWidth.Increment = New Decimal(New Integer() {25, 0, 0, 131072})
        Me.numUpDownOutlineWidth.Location = New System.Drawing.Point(115, 74)
        Me.numUpDownOutlineWidth.Maximum = New Decimal(New Integer() {6, 0, 0, 0})
        Me.numUpDownOutlineWidth.Minimum = New Decimal(New Integer() {25, 0, 0, 131072})
        Me.numUpDownOutlineWidth.Name = "numUpDownOutlineWidth"
        Me.numUpDownOutlineWidth.Size = New System.Drawing.Size(99, 20)
        Me.numUpDownOutlineWidth.TabIndex = 24
        Me.numUpDownOutlineWidth.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label14
        '
        Me.Label14.Location = New System.Drawing.Point(15, 75)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(86, 18)
        Me.Label14.TabIndex = 23
        Me.Label14.Text = "Outline weight:"
        '
        'radIncludeOutline
        '
        Me.radIncludeOutline.AutoSize = True
        Me.radIncludeOutline.Checked = True
        Me.radIncludeOutline.Location = New System.Drawing.Point(15, 15)
        Me.radIncludeOutline.Name = "radIncludeOutline"
        Me.radIncludeOutline.Size = New System.Drawing.Size(94, 17)
        Me.radIncludeOutline.TabIndex = 22
        Me.radIncludeOutline.TabStop = True
        Me.radIncludeOutline.Text = "Include outline"
        Me.radIncludeOutline.UseVisualStyleBackColor = True
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(15, 45)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(69, 13)
        Me.Label15.TabIndex = 18
        Me.Label15.Text = "Outline color:"
        '
        'radNoOutline
        '
        Me.radNoOutline.AutoSize = True
        Me.radNoOutline.Location = New System.Drawing.Point(115, 16)
        Me.radNoOutline.Name = "radNoOutline"
        Me.radNoOutline.Size = New System.Drawing.Size(73, 17)
        Me.radNoOutline.TabIndex = 21
        Me.radNoOutline.Text = "No outline"
        Me.radNoOutline.UseVisualStyleBackColor = True
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.chkAddTopBevel)
        Me.TabPage3.Controls.Add(Me.chkAddshadow)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(290, 139)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Default Effects"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'chkAddTopBevel
        '
        Me.chkAddTopBevel.AutoSize = True
        Me.chkAddTopBevel.Location = New System.Drawing.Point(15, 15)
        Me.chkAddTopBevel.Name = "chkAddTopBevel"
        Me.chkAddTopBevel.Size = New System.Drawing.Size(92, 17)
        Me.chkAddTopBevel.TabIndex = 7
        Me.chkAddTopBevel.Text = "Add top bevel"
        Me.chkAddTopBevel.UseVisualStyleBackColor = True
        '
        'chkAddshadow
        '
        Me.chkAddshadow.AutoSize = True
        Me.chkAddshadow.Location = New System.Drawing.Point(15, 45)
        Me.chkAddshadow.Name = "chkAddshadow"
        Me.chkAddshadow.Size = New System.Drawing.Size(85, 17)
        Me.chkAddshadow.TabIndex = 8
        Me.chkAddshadow.Text = "Add shadow"
        Me.chkAddshadow.UseVisualStyleBackColor = True
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.ElementHost5)
        Me.TabPage4.Controls.Add(Me.Label4)
        Me.TabPage4.Controls.Add(Me.cboTextAlignment)
        Me.TabPage4.Controls.Add(Me.cboFontSize)
        Me.TabPage4.Controls.Add(Me.Label17)
        Me.TabPage4.Controls.Add(Me.chkUnderline)
        Me.TabPage4.Controls.Add(Me.chkItalic)
        Me.TabPage4.Controls.Add(Me.chkBold)
        Me.TabPage4.Controls.Add(Me.Label19)
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Size = New System.Drawing.Size(290, 139)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "Default Text"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'ElementHost5
        '
        Me.ElementHost5.Location = New System.Drawing.Point(90, 43)
        Me.ElementHost5.Name = "ElementHost5"
        Me.ElementHost5.Size = New System.Drawing.Size(108, 22)
        Me.ElementHost5.TabIndex = 52
        Me.ElementHost5.Text = "ElementHost5"
        Me.ElementHost5.Child = Me.cpFontColor
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(15, 15)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(56, 13)
        Me.Label4.TabIndex = 51
        Me.Label4.Text = "Alignment:"
        '
        'cboTextAlignment
        '
        Me.cboTextAlignment.FormattingEnabled = True
        Me.cboTextAlignment.Items.AddRange(New Object() {"Center", "Top", "Bottom", "Left", "Right"})
        Me.cboTextAlignment.Location = New System.Drawing.Point(90, 12)
        Me.cboTextAlignment.Name = "cboTextAlignment"
        Me.cboTextAlignment.Size = New System.Drawing.Size(108, 21)
        Me.cboTextAlignment.TabIndex = 50
        Me.cboTextAlignment.Text = "Center"
        '
        'cboFontSize
        '
        Me.cboFontSize.FormattingEnabled = True
        Me.cboFontSize.Location = New System.Drawing.Point(88, 75)
        Me.cboFontSize.Name = "cboFontSize"
        Me.cboFontSize.Size = New System.Drawing.Size(108, 21)
        Me.cboFontSize.TabIndex = 30
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(15, 75)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(52, 13)
        Me.Label17.TabIndex = 29
        Me.Label17.Text = "Font size:"
        '
        'chkUnderline
        '
        Me.chkUnderline.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkUnderline.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkUnderline.Location = New System.Drawing.Point(80, 105)
        Me.chkUnderline.Name = "chkUnderline"
        Me.chkUnderline.Size = New System.Drawing.Size(25, 25)
        Me.chkUnderline.TabIndex = 28
        Me.chkUnderline.Text = "U"
        Me.chkUnderline.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.chkUnderline.UseVisualStyleBackColor = True
        '
        'chkItalic
        '
        Me.chkItalic.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkItalic.Font = New System.Drawing.Font("Times New Roman", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkItalic.Location = New System.Drawing.Point(49, 105)
        Me.chkItalic.Name = "chkItalic"
        Me.chkItalic.Size = New System.Drawing.Size(25, 25)
        Me.chkItalic.TabIndex = 27
        Me.chkItalic.Text = "I"
        Me.chkItalic.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.chkItalic.UseVisualStyleBackColor = True
        '
        'chkBold
        '
        Me.chkBold.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkBold.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkBold.Location = New System.Drawing.Point(18, 105)
        Me.chkBold.Name = "chkBold"
        Me.chkBold.Size = New System.Drawing.Size(25, 25)
        Me.chkBold.TabIndex = 26
        Me.chkBold.Text = "B"
        Me.chkBold.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.chkBold.UseVisualStyleBackColor = True
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(15, 45)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(34, 13)
        Me.Label19.TabIndex = 23
        Me.Label19.Text = "Color:"
        '
        'tpShapeStyle
        '
        Me.tpShapeStyle.Controls.Add(Me.numRightShapeRotation)
        Me.tpShapeStyle.Controls.Add(Me.Label6)
        Me.tpShapeStyle.Controls.Add(Me.numLeftShapeRotation)
        Me.tpShapeStyle.Controls.Add(Me.Label5)
        Me.tpShapeStyle.Controls.Add(Me.numCenterShapeRelativeSize)
        Me.tpShapeStyle.Controls.Add(Me.Label3)
        Me.tpShapeStyle.Location = New System.Drawing.Point(4, 22)
        Me.tpShapeStyle.Name = "tpShapeStyle"
        Me.tpShapeStyle.Size = New System.Drawing.Size(290, 139)
        Me.tpShapeStyle.TabIndex = 4
        Me.tpShapeStyle.Text = "Group Options"
        Me.tpShapeStyle.UseVisualStyleBackColor = True
        '
        'numRightShapeRotation
        '
        Me.numRightShapeRotation.Location = New System.Drawing.Point(173, 84)
        Me.numRightShapeRotation.Maximum = New Decimal(New Integer() {359, 0, 0, 0})
        Me.numRightShapeRotation.Name = "numRightShapeRotation"
        Me.numRightShapeRotation.Size = New System.Drawing.Size(99, 20)
        Me.numRightShapeRotation.TabIndex = 5
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(15, 86)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(152, 13)
        Me.Label6.TabIndex = 4
        Me.Label6.Text = "Right shape rotation (degrees):"
        '
        'numLeftShapeRotation
        '
        Me.numLeftShapeRotation.Location = New System.Drawing.Point(173, 48)
        Me.numLeftShapeRotation.Maximum = New Decimal(New Integer() {359, 0, 0, 0})
        Me.numLeftShapeRotation.Name = "numLeftShapeRotation"
        Me.numLeftShapeRotation.Size = New System.Drawing.Size(99, 20)
        Me.numLeftShapeRotation.TabIndex = 3
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(15, 50)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(145, 13)
        Me.Label5.TabIndex = 2
        Me.Label5.Text = "Left shape rotation (degrees):"
        '
        'numCenterShapeRelativeSize
        '
        Me.numCenterShapeRelativeSize.DecimalPlaces = 2
        Me.numCenterShapeRelativeSize.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.numCenterShapeRelativeSize.Location = New System.Drawing.Point(173, 13)
        Me.numCenterShapeRelativeSize.Maximum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numCenterShapeRelativeSize.Minimum = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.numCenterShapeRelativeSize.Name = "numCenterShapeRelativeSize"
        Me.numCenterShapeRelativeSize.Size = New System.Drawing.Size(99, 20)
        Me.numCenterShapeRelativeSize.TabIndex = 1
        Me.numCenterShapeRelativeSize.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(15, 15)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(134, 13)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "Center shape relative size: "
        '
        'cboLegendType
        '
        Me.cboLegendType.FormattingEnabled = True
        Me.cboLegendType.Location = New System.Drawing.Point(90, 12)
        Me.cboLegendType.Name = "cboLegendType"
        Me.cboLegendType.Size = New System.Drawing.Size(96, 21)
        Me.cboLegendType.TabIndex = 17
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(15, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(69, 13)
        Me.Label1.TabIndex = 18
        Me.Label1.Text = "Legend type:"
        '
        'btnAccept
        '
        Me.btnAccept.Location = New System.Drawing.Point(19, 250)
        Me.btnAccept.Name = "btnAccept"
        Me.btnAccept.Size = New System.Drawing.Size(143, 23)
        Me.btnAccept.TabIndex = 19
        Me.btnAccept.Text = "Save Settings"
        Me.btnAccept.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(168, 250)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(141, 23)
        Me.btnClose.TabIndex = 20
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'btnAddNewLegendType
        '
        Me.btnAddNewLegendType.Location = New System.Drawing.Point(192, 10)
        Me.btnAddNewLegendType.Name = "btnAddNewLegendType"
        Me.btnAddNewLegendType.Size = New System.Drawing.Size(60, 23)
        Me.btnAddNewLegendType.TabIndex = 21
        Me.btnAddNewLegendType.Text = "Add New"
        Me.btnAddNewLegendType.UseVisualStyleBackColor = True
        '
        'btnRemoveLegendType
        '
        Me.btnRemoveLegendType.Location = New System.Drawing.Point(256, 10)
        Me.btnRemoveLegendType.Name = "btnRemoveLegendType"
        Me.btnRemoveLegendType.Size = New System.Drawing.Size(60, 23)
        Me.btnRemoveLegendType.TabIndex = 22
        Me.btnRemoveLegendType.Text = "Remove"
        Me.btnRemoveLegendType.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(16, 220)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(104, 13)
        Me.Label2.TabIndex = 23
        Me.Label2.Text = "Deafult Shape Style:"
        '
        'cboLegendShapeStyle
        '
        Me.cboLegendShapeStyle.FormattingEnabled = True
        Me.cboLegendShapeStyle.Location = New System.Drawing.Point(126, 217)
        Me.cboLegendShapeStyle.Name = "cboLegendShapeStyle"
        Me.cboLegendShapeStyle.Size = New System.Drawing.Size(183, 21)
        Me.cboLegendShapeStyle.TabIndex = 24
        '
        'frmLegendDefualtOptions
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(325, 284)
        Me.Controls.Add(Me.cboLegendShapeStyle)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.btnRemoveLegendType)
        Me.Controls.Add(Me.btnAddNewLegendType)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnAccept)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cboLegendType)
        Me.Controls.Add(Me.tabOptions)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmLegendDefualtOptions"
        Me.Text = "Set Legend Default Options"
        Me.tabOptions.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        CType(Me.numUpDownOutlineWidth, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        Me.TabPage4.ResumeLayout(False)
        Me.TabPage4.PerformLayout()
        Me.tpShapeStyle.ResumeLayout(False)
        Me.tpShapeStyle.PerformLayout()
        CType(Me.numRightShapeRotation, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numLeftShapeRotation, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numCenterShapeRelativeSize, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tabOptions As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents lblRightShapeColorText As System.Windows.Forms.Label
    Friend WithEvents radSolidFill As System.Windows.Forms.RadioButton
    Friend WithEvents lblLeftShapeColorText As System.Windows.Forms.Label
    Friend WithEvents lblMainShapeFill As System.Windows.Forms.Label
    Friend WithEvents radGradientFill As System.Windows.Forms.RadioButton
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents numUpDownOutlineWidth As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents radIncludeOutline As System.Windows.Forms.RadioButton
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents radNoOutline As System.Windows.Forms.RadioButton
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents chkAddTopBevel As System.Windows.Forms.CheckBox
    Friend WithEvents chkAddshadow As System.Windows.Forms.CheckBox
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents cboFontSize As System.Windows.Forms.ComboBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents chkUnderline As System.Windows.Forms.CheckBox
    Friend WithEvents chkItalic As System.Windows.Forms.CheckBox
    Friend WithEvents chkBold As System.Windows.Forms.CheckBox
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents cboLegendType As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cboTextAlignment As ComboBox
    Friend WithEvents btnAccept As Button
    Friend WithEvents btnClose As Button
    Friend WithEvents btnAddNewLegendType As Button
    Friend WithEvents btnRemoveLegendType As Button
    Friend WithEvents Label2 As Label
    Friend WithEvents cboLegendShapeStyle As ComboBox
    Friend WithEvents ElementHost3 As Integration.ElementHost
    Friend cpRightShapeFill As CyraVik.WPF.Extended.LanviZo
    Friend WithEvents ElementHost2 As Integration.ElementHost
    Friend cpLeftShapeFill As CyraVik.WPF.Extended.LanviZo
    Friend WithEvents ElementHost1 As Integration.ElementHost
    Friend cpMainShapeFill As CyraVik.WPF.Extended.LanviZo
    Friend WithEvents ElementHost4 As Integration.ElementHost
    Friend cpOutlineColor As CyraVik.WPF.Extended.LanviZo
    Friend WithEvents ElementHost5 As Integration.ElementHost
    Friend cpFontColor As CyraVik.WPF.Extended.LanviZo
    Friend WithEvents tpShapeStyle As TabPage
    Friend WithEvents numRightShapeRotation As NumericUpDown
    Friend WithEvents Label6 As Label
    Friend WithEvents numLeftShapeRotation As NumericUpDown
    Friend WithEvents Label5 As Label
    Friend WithEvents numCenterShapeRelativeSize As NumericUpDown
    Friend WithEvents Label3 As Label
End Class

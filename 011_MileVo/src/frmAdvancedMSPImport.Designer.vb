<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAdvancedMSPImport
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAdvancedMSPImport))
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.chkImportOnSamePlane = New System.Windows.Forms.CheckBox()
        Me.chkAutoSpace = New System.Windows.Forms.CheckBox()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.cboMilestoneText = New System.Windows.Forms.ComboBox()
        Me.cboTaskText = New System.Windows.Forms.ComboBox()
        Me.cboSummaryText = New System.Windows.Forms.ComboBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.ElementHost1 = New System.Windows.Forms.Integration.ElementHost()
        Me.cpGanttLineColor = New CyraVik.WPF.Extended.LanviZo()
        Me.cboGanttTextBoxText = New System.Windows.Forms.ComboBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.radDisplayWaterfall = New System.Windows.Forms.RadioButton()
        Me.radDisplayGantt = New System.Windows.Forms.RadioButton()
        Me.btnExamples = New System.Windows.Forms.Button()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.numGanttLineWidth = New System.Windows.Forms.NumericUpDown()
        Me.cboGanttLineStyle = New System.Windows.Forms.ComboBox()
        Me.numTopMargin = New System.Windows.Forms.NumericUpDown()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.numShapeHeight = New System.Windows.Forms.NumericUpDown()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.txtBaselineRefTaskText = New System.Windows.Forms.TextBox()
        Me.chkAddBaselineRefTasks = New System.Windows.Forms.CheckBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.txtOtherRefMSText = New System.Windows.Forms.TextBox()
        Me.cboOtherRefMSDateField = New System.Windows.Forms.ComboBox()
        Me.chkAddOtherRefMSs = New System.Windows.Forms.CheckBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.txtDeadlineRefMSText = New System.Windows.Forms.TextBox()
        Me.chkAddDeadlineRefMSs = New System.Windows.Forms.CheckBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label46 = New System.Windows.Forms.Label()
        Me.txtBaselineRefMSText = New System.Windows.Forms.TextBox()
        Me.Label45 = New System.Windows.Forms.Label()
        Me.txtOtherRefTaskText = New System.Windows.Forms.TextBox()
        Me.chkAddBaselineRefMSs = New System.Windows.Forms.CheckBox()
        Me.cboRefTaskStartFinishFields = New System.Windows.Forms.ComboBox()
        Me.chkAddOtherRefTasks = New System.Windows.Forms.CheckBox()
        Me.cboPctCompleteField = New System.Windows.Forms.ComboBox()
        Me.chkAddProgressBars = New System.Windows.Forms.CheckBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.cboOverridingTaskTypes = New System.Windows.Forms.ComboBox()
        Me.chkOverrideTaskTypes = New System.Windows.Forms.CheckBox()
        Me.cboMilestoneDate = New System.Windows.Forms.ComboBox()
        Me.chkAddCompleteLegends = New System.Windows.Forms.CheckBox()
        Me.lblMilestoneDate = New System.Windows.Forms.Label()
        Me.chkAddLegends = New System.Windows.Forms.CheckBox()
        Me.chkImportAsMilestones = New System.Windows.Forms.CheckBox()
        Me.radImportNewSlide = New System.Windows.Forms.RadioButton()
        Me.radImportCurrentSlide = New System.Windows.Forms.RadioButton()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.numPageCount = New System.Windows.Forms.NumericUpDown()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.chkOneShape = New System.Windows.Forms.CheckBox()
        Me.cboMatchField = New System.Windows.Forms.ComboBox()
        Me.cboCodeField = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.cboMilestoneDateField = New System.Windows.Forms.ComboBox()
        Me.cboTaskDateFields = New System.Windows.Forms.ComboBox()
        Me.cboSummaryDateFields = New System.Windows.Forms.ComboBox()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.btnImport = New System.Windows.Forms.Button()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        CType(Me.numGanttLineWidth, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numTopMargin, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numShapeHeight, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.numPageCount, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.chkImportOnSamePlane)
        Me.GroupBox3.Controls.Add(Me.chkAutoSpace)
        Me.GroupBox3.Controls.Add(Me.GroupBox5)
        Me.GroupBox3.Controls.Add(Me.GroupBox4)
        Me.GroupBox3.Controls.Add(Me.numTopMargin)
        Me.GroupBox3.Controls.Add(Me.Label11)
        Me.GroupBox3.Controls.Add(Me.numShapeHeight)
        Me.GroupBox3.Controls.Add(Me.Label3)
        Me.GroupBox3.Location = New System.Drawing.Point(3, 336)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(418, 344)
        Me.GroupBox3.TabIndex = 10
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Import Display Options"
        '
        'chkImportOnSamePlane
        '
        Me.chkImportOnSamePlane.AutoSize = True
        Me.chkImportOnSamePlane.Location = New System.Drawing.Point(7, 75)
        Me.chkImportOnSamePlane.Name = "chkImportOnSamePlane"
        Me.chkImportOnSamePlane.Size = New System.Drawing.Size(176, 17)
        Me.chkImportOnSamePlane.TabIndex = 55
        Me.chkImportOnSamePlane.Text = "Vertically align all imported items"
        Me.chkImportOnSamePlane.UseVisualStyleBackColor = True
        '
        'chkAutoSpace
        '
        Me.chkAutoSpace.AutoSize = True
        Me.chkAutoSpace.Location = New System.Drawing.Point(7, 100)
        Me.chkAutoSpace.Margin = New System.Windows.Forms.Padding(2)
        Me.chkAutoSpace.Name = "chkAutoSpace"
        Me.chkAutoSpace.Size = New System.Drawing.Size(117, 17)
        Me.chkAutoSpace.TabIndex = 54
        Me.chkAutoSpace.Text = "Auto space shapes"
        Me.chkAutoSpace.UseVisualStyleBackColor = True
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.Label4)
        Me.GroupBox5.Controls.Add(Me.Label5)
        Me.GroupBox5.Controls.Add(Me.Label6)
        Me.GroupBox5.Controls.Add(Me.cboMilestoneText)
        Me.GroupBox5.Controls.Add(Me.cboTaskText)
        Me.GroupBox5.Controls.Add(Me.cboSummaryText)
        Me.GroupBox5.Location = New System.Drawing.Point(5, 128)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(404, 70)
        Me.GroupBox5.TabIndex = 53
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Shape Text"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(7, 23)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(74, 13)
        Me.Label4.TabIndex = 5
        Me.Label4.Text = "Text on tasks:"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(146, 23)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(100, 13)
        Me.Label5.TabIndex = 6
        Me.Label5.Text = "Text on Summaries:"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(284, 23)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(98, 13)
        Me.Label6.TabIndex = 7
        Me.Label6.Text = "Text on milestones:"
        '
        'cboMilestoneText
        '
        Me.cboMilestoneText.FormattingEnabled = True
        Me.cboMilestoneText.Location = New System.Drawing.Point(287, 40)
        Me.cboMilestoneText.Name = "cboMilestoneText"
        Me.cboMilestoneText.Size = New System.Drawing.Size(111, 21)
        Me.cboMilestoneText.TabIndex = 10
        '
        'cboTaskText
        '
        Me.cboTaskText.FormattingEnabled = True
        Me.cboTaskText.Location = New System.Drawing.Point(11, 40)
        Me.cboTaskText.Name = "cboTaskText"
        Me.cboTaskText.Size = New System.Drawing.Size(111, 21)
        Me.cboTaskText.TabIndex = 12
        '
        'cboSummaryText
        '
        Me.cboSummaryText.FormattingEnabled = True
        Me.cboSummaryText.Location = New System.Drawing.Point(148, 40)
        Me.cboSummaryText.Name = "cboSummaryText"
        Me.cboSummaryText.Size = New System.Drawing.Size(111, 21)
        Me.cboSummaryText.TabIndex = 11
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.ElementHost1)
        Me.GroupBox4.Controls.Add(Me.cboGanttTextBoxText)
        Me.GroupBox4.Controls.Add(Me.Label15)
        Me.GroupBox4.Controls.Add(Me.radDisplayWaterfall)
        Me.GroupBox4.Controls.Add(Me.radDisplayGantt)
        Me.GroupBox4.Controls.Add(Me.btnExamples)
        Me.GroupBox4.Controls.Add(Me.Label7)
        Me.GroupBox4.Controls.Add(Me.Label8)
        Me.GroupBox4.Controls.Add(Me.numGanttLineWidth)
        Me.GroupBox4.Controls.Add(Me.cboGanttLineStyle)
        Me.GroupBox4.Location = New System.Drawing.Point(5, 204)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(404, 126)
        Me.GroupBox4.TabIndex = 52
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Display Style"
        '
        'ElementHost1
        '
        Me.ElementHost1.Location = New System.Drawing.Point(283, 62)
        Me.ElementHost1.Name = "ElementHost1"
        Me.ElementHost1.Size = New System.Drawing.Size(110, 22)
        Me.ElementHost1.TabIndex = 54
        Me.ElementHost1.Text = "ElementHost1"
        Me.ElementHost1.Child = Me.cpGanttLineColor
        '
        'cboGanttTextBoxText
        '
        Me.cboGanttTextBoxText.FormattingEnabled = True
        Me.cboGanttTextBoxText.Location = New System.Drawing.Point(145, 95)
        Me.cboGanttTextBoxText.Margin = New System.Windows.Forms.Padding(2)
        Me.cboGanttTextBoxText.Name = "cboGanttTextBoxText"
        Me.cboGanttTextBoxText.Size = New System.Drawing.Size(112, 21)
        Me.cboGanttTextBoxText.TabIndex = 53
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(7, 97)
        Me.Label15.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(108, 13)
        Me.Label15.TabIndex = 52
        Me.Label15.Text = "Additional shape text:"
        '
        'radDisplayWaterfall
        '
        Me.radDisplayWaterfall.AutoSize = True
        Me.radDisplayWaterfall.Location = New System.Drawing.Point(7, 21)
        Me.radDisplayWaterfall.Name = "radDisplayWaterfall"
        Me.radDisplayWaterfall.Size = New System.Drawing.Size(110, 17)
        Me.radDisplayWaterfall.TabIndex = 0
        Me.radDisplayWaterfall.TabStop = True
        Me.radDisplayWaterfall.Text = "Import as waterfall"
        Me.radDisplayWaterfall.UseVisualStyleBackColor = True
        '
        'radDisplayGantt
        '
        Me.radDisplayGantt.AutoSize = True
        Me.radDisplayGantt.Location = New System.Drawing.Point(145, 21)
        Me.radDisplayGantt.Name = "radDisplayGantt"
        Me.radDisplayGantt.Size = New System.Drawing.Size(93, 17)
        Me.radDisplayGantt.TabIndex = 1
        Me.radDisplayGantt.TabStop = True
        Me.radDisplayGantt.Text = "Import at gantt"
        Me.radDisplayGantt.UseVisualStyleBackColor = True
        '
        'btnExamples
        '
        Me.btnExamples.Location = New System.Drawing.Point(283, 18)
        Me.btnExamples.Name = "btnExamples"
        Me.btnExamples.Size = New System.Drawing.Size(110, 23)
        Me.btnExamples.TabIndex = 2
        Me.btnExamples.Text = "See Examples"
        Me.btnExamples.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(7, 47)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(79, 13)
        Me.Label7.TabIndex = 13
        Me.Label7.Text = "Gantt line style:"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(144, 47)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(83, 13)
        Me.Label8.TabIndex = 14
        Me.Label8.Text = "Gantt line width:"
        '
        'numGanttLineWidth
        '
        Me.numGanttLineWidth.DecimalPlaces = 2
        Me.numGanttLineWidth.Increment = New Decimal(New Integer() {25, 0, 0, 131072})
        Me.numGanttLineWidth.Location = New System.Drawing.Point(147, 64)
        Me.numGanttLineWidth.Maximum = New Decimal(New Integer() {6, 0, 0, 0})
        Me.numGanttLineWidth.Minimum = New Decimal(New Integer() {25, 0, 0, 131072})
        Me.numGanttLineWidth.Name = "numGanttLineWidth"
        Me.numGanttLineWidth.Size = New System.Drawing.Size(111, 20)
        Me.numGanttLineWidth.TabIndex = 17
        Me.numGanttLineWidth.Value = New Decimal(New Integer() {5, 0, 0, 65536})
        '
        'cboGanttLineStyle
        '
        Me.cboGanttLineStyle.FormattingEnabled = True
        Me.cboGanttLineStyle.Location = New System.Drawing.Point(7, 64)
        Me.cboGanttLineStyle.Name = "cboGanttLineStyle"
        Me.cboGanttLineStyle.Size = New System.Drawing.Size(111, 21)
        Me.cboGanttLineStyle.TabIndex = 16
        '
        'numTopMargin
        '
        Me.numTopMargin.DecimalPlaces = 2
        Me.numTopMargin.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.numTopMargin.Location = New System.Drawing.Point(282, 48)
        Me.numTopMargin.Maximum = New Decimal(New Integer() {5, 0, 0, 0})
        Me.numTopMargin.Name = "numTopMargin"
        Me.numTopMargin.Size = New System.Drawing.Size(117, 20)
        Me.numTopMargin.TabIndex = 7
        Me.numTopMargin.Value = New Decimal(New Integer() {25, 0, 0, 131072})
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(7, 50)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(200, 13)
        Me.Label11.TabIndex = 6
        Me.Label11.Text = "Vertical margin between imported shapes"
        '
        'numShapeHeight
        '
        Me.numShapeHeight.DecimalPlaces = 2
        Me.numShapeHeight.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.numShapeHeight.Location = New System.Drawing.Point(282, 23)
        Me.numShapeHeight.Maximum = New Decimal(New Integer() {15, 0, 0, 65536})
        Me.numShapeHeight.Minimum = New Decimal(New Integer() {5, 0, 0, 131072})
        Me.numShapeHeight.Name = "numShapeHeight"
        Me.numShapeHeight.Size = New System.Drawing.Size(117, 20)
        Me.numShapeHeight.TabIndex = 4
        Me.numShapeHeight.Value = New Decimal(New Integer() {25, 0, 0, 131072})
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(7, 25)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(73, 13)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "Shape height:"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label10)
        Me.GroupBox2.Controls.Add(Me.txtBaselineRefTaskText)
        Me.GroupBox2.Controls.Add(Me.chkAddBaselineRefTasks)
        Me.GroupBox2.Controls.Add(Me.Label18)
        Me.GroupBox2.Controls.Add(Me.Label19)
        Me.GroupBox2.Controls.Add(Me.txtOtherRefMSText)
        Me.GroupBox2.Controls.Add(Me.cboOtherRefMSDateField)
        Me.GroupBox2.Controls.Add(Me.chkAddOtherRefMSs)
        Me.GroupBox2.Controls.Add(Me.Label17)
        Me.GroupBox2.Controls.Add(Me.txtDeadlineRefMSText)
        Me.GroupBox2.Controls.Add(Me.chkAddDeadlineRefMSs)
        Me.GroupBox2.Controls.Add(Me.Label13)
        Me.GroupBox2.Controls.Add(Me.Label14)
        Me.GroupBox2.Controls.Add(Me.Label46)
        Me.GroupBox2.Controls.Add(Me.txtBaselineRefMSText)
        Me.GroupBox2.Controls.Add(Me.Label45)
        Me.GroupBox2.Controls.Add(Me.txtOtherRefTaskText)
        Me.GroupBox2.Controls.Add(Me.chkAddBaselineRefMSs)
        Me.GroupBox2.Controls.Add(Me.cboRefTaskStartFinishFields)
        Me.GroupBox2.Controls.Add(Me.chkAddOtherRefTasks)
        Me.GroupBox2.Controls.Add(Me.cboPctCompleteField)
        Me.GroupBox2.Controls.Add(Me.chkAddProgressBars)
        Me.GroupBox2.Location = New System.Drawing.Point(3, 686)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(416, 236)
        Me.GroupBox2.TabIndex = 9
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Add Additional Shapes"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(242, 53)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(31, 13)
        Me.Label10.TabIndex = 62
        Me.Label10.Text = "Text:"
        '
        'txtBaselineRefTaskText
        '
        Me.txtBaselineRefTaskText.Enabled = False
        Me.txtBaselineRefTaskText.Location = New System.Drawing.Point(279, 50)
        Me.txtBaselineRefTaskText.Name = "txtBaselineRefTaskText"
        Me.txtBaselineRefTaskText.Size = New System.Drawing.Size(115, 20)
        Me.txtBaselineRefTaskText.TabIndex = 61
        '
        'chkAddBaselineRefTasks
        '
        Me.chkAddBaselineRefTasks.AutoSize = True
        Me.chkAddBaselineRefTasks.Location = New System.Drawing.Point(7, 52)
        Me.chkAddBaselineRefTasks.Name = "chkAddBaselineRefTasks"
        Me.chkAddBaselineRefTasks.Size = New System.Drawing.Size(173, 17)
        Me.chkAddBaselineRefTasks.TabIndex = 60
        Me.chkAddBaselineRefTasks.Text = "Add Baseline Reference Tasks"
        Me.chkAddBaselineRefTasks.UseVisualStyleBackColor = True
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(217, 182)
        Me.Label18.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(55, 13)
        Me.Label18.TabIndex = 59
        Me.Label18.Text = "Date field:"
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(241, 206)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(31, 13)
        Me.Label19.TabIndex = 58
        Me.Label19.Text = "Text:"
        '
        'txtOtherRefMSText
        '
        Me.txtOtherRefMSText.Enabled = False
        Me.txtOtherRefMSText.Location = New System.Drawing.Point(278, 203)
        Me.txtOtherRefMSText.Name = "txtOtherRefMSText"
        Me.txtOtherRefMSText.Size = New System.Drawing.Size(115, 20)
        Me.txtOtherRefMSText.TabIndex = 57
        '
        'cboOtherRefMSDateField
        '
        Me.cboOtherRefMSDateField.Enabled = False
        Me.cboOtherRefMSDateField.FormattingEnabled = True
        Me.cboOtherRefMSDateField.Location = New System.Drawing.Point(278, 179)
        Me.cboOtherRefMSDateField.Name = "cboOtherRefMSDateField"
        Me.cboOtherRefMSDateField.Size = New System.Drawing.Size(115, 21)
        Me.cboOtherRefMSDateField.TabIndex = 56
        '
        'chkAddOtherRefMSs
        '
        Me.chkAddOtherRefMSs.AutoSize = True
        Me.chkAddOtherRefMSs.Location = New System.Drawing.Point(8, 181)
        Me.chkAddOtherRefMSs.Name = "chkAddOtherRefMSs"
        Me.chkAddOtherRefMSs.Size = New System.Drawing.Size(180, 17)
        Me.chkAddOtherRefMSs.TabIndex = 55
        Me.chkAddOtherRefMSs.Text = "Add Other Reference Milestones"
        Me.chkAddOtherRefMSs.UseVisualStyleBackColor = True
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(241, 156)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(31, 13)
        Me.Label17.TabIndex = 53
        Me.Label17.Text = "Text:"
        '
        'txtDeadlineRefMSText
        '
        Me.txtDeadlineRefMSText.Enabled = False
        Me.txtDeadlineRefMSText.Location = New System.Drawing.Point(278, 153)
        Me.txtDeadlineRefMSText.Name = "txtDeadlineRefMSText"
        Me.txtDeadlineRefMSText.Size = New System.Drawing.Size(115, 20)
        Me.txtDeadlineRefMSText.TabIndex = 52
        '
        'chkAddDeadlineRefMSs
        '
        Me.chkAddDeadlineRefMSs.AutoSize = True
        Me.chkAddDeadlineRefMSs.Location = New System.Drawing.Point(8, 155)
        Me.chkAddDeadlineRefMSs.Name = "chkAddDeadlineRefMSs"
        Me.chkAddDeadlineRefMSs.Size = New System.Drawing.Size(196, 17)
        Me.chkAddDeadlineRefMSs.TabIndex = 50
        Me.chkAddDeadlineRefMSs.Text = "Add Deadline Reference Milestones"
        Me.chkAddDeadlineRefMSs.UseVisualStyleBackColor = True
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(182, 79)
        Me.Label13.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(91, 13)
        Me.Label13.TabIndex = 48
        Me.Label13.Text = "Start/Finish fields:"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(186, 26)
        Me.Label14.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(86, 13)
        Me.Label14.TabIndex = 49
        Me.Label14.Text = "% complete field:"
        '
        'Label46
        '
        Me.Label46.AutoSize = True
        Me.Label46.Location = New System.Drawing.Point(242, 130)
        Me.Label46.Name = "Label46"
        Me.Label46.Size = New System.Drawing.Size(31, 13)
        Me.Label46.TabIndex = 46
        Me.Label46.Text = "Text:"
        '
        'txtBaselineRefMSText
        '
        Me.txtBaselineRefMSText.Enabled = False
        Me.txtBaselineRefMSText.Location = New System.Drawing.Point(279, 127)
        Me.txtBaselineRefMSText.Name = "txtBaselineRefMSText"
        Me.txtBaselineRefMSText.Size = New System.Drawing.Size(115, 20)
        Me.txtBaselineRefMSText.TabIndex = 45
        '
        'Label45
        '
        Me.Label45.AutoSize = True
        Me.Label45.Location = New System.Drawing.Point(242, 104)
        Me.Label45.Name = "Label45"
        Me.Label45.Size = New System.Drawing.Size(31, 13)
        Me.Label45.TabIndex = 44
        Me.Label45.Text = "Text:"
        '
        'txtOtherRefTaskText
        '
        Me.txtOtherRefTaskText.Enabled = False
        Me.txtOtherRefTaskText.Location = New System.Drawing.Point(279, 101)
        Me.txtOtherRefTaskText.Name = "txtOtherRefTaskText"
        Me.txtOtherRefTaskText.Size = New System.Drawing.Size(115, 20)
        Me.txtOtherRefTaskText.TabIndex = 43
        '
        'chkAddBaselineRefMSs
        '
        Me.chkAddBaselineRefMSs.AutoSize = True
        Me.chkAddBaselineRefMSs.Location = New System.Drawing.Point(8, 129)
        Me.chkAddBaselineRefMSs.Name = "chkAddBaselineRefMSs"
        Me.chkAddBaselineRefMSs.Size = New System.Drawing.Size(194, 17)
        Me.chkAddBaselineRefMSs.TabIndex = 41
        Me.chkAddBaselineRefMSs.Text = "Add Baseline Reference Milestones"
        Me.chkAddBaselineRefMSs.UseVisualStyleBackColor = True
        '
        'cboRefTaskStartFinishFields
        '
        Me.cboRefTaskStartFinishFields.DropDownWidth = 170
        Me.cboRefTaskStartFinishFields.Enabled = False
        Me.cboRefTaskStartFinishFields.FormattingEnabled = True
        Me.cboRefTaskStartFinishFields.Location = New System.Drawing.Point(279, 76)
        Me.cboRefTaskStartFinishFields.Name = "cboRefTaskStartFinishFields"
        Me.cboRefTaskStartFinishFields.Size = New System.Drawing.Size(115, 21)
        Me.cboRefTaskStartFinishFields.TabIndex = 40
        '
        'chkAddOtherRefTasks
        '
        Me.chkAddOtherRefTasks.AutoSize = True
        Me.chkAddOtherRefTasks.Location = New System.Drawing.Point(7, 78)
        Me.chkAddOtherRefTasks.Name = "chkAddOtherRefTasks"
        Me.chkAddOtherRefTasks.Size = New System.Drawing.Size(159, 17)
        Me.chkAddOtherRefTasks.TabIndex = 39
        Me.chkAddOtherRefTasks.Text = "Add Other Reference Tasks"
        Me.chkAddOtherRefTasks.UseVisualStyleBackColor = True
        '
        'cboPctCompleteField
        '
        Me.cboPctCompleteField.Enabled = False
        Me.cboPctCompleteField.FormattingEnabled = True
        Me.cboPctCompleteField.Location = New System.Drawing.Point(279, 23)
        Me.cboPctCompleteField.Name = "cboPctCompleteField"
        Me.cboPctCompleteField.Size = New System.Drawing.Size(115, 21)
        Me.cboPctCompleteField.TabIndex = 38
        '
        'chkAddProgressBars
        '
        Me.chkAddProgressBars.AutoSize = True
        Me.chkAddProgressBars.Location = New System.Drawing.Point(7, 26)
        Me.chkAddProgressBars.Name = "chkAddProgressBars"
        Me.chkAddProgressBars.Size = New System.Drawing.Size(112, 17)
        Me.chkAddProgressBars.TabIndex = 37
        Me.chkAddProgressBars.Text = "Add Progress bars"
        Me.chkAddProgressBars.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.cboOverridingTaskTypes)
        Me.GroupBox1.Controls.Add(Me.chkOverrideTaskTypes)
        Me.GroupBox1.Controls.Add(Me.cboMilestoneDate)
        Me.GroupBox1.Controls.Add(Me.chkAddCompleteLegends)
        Me.GroupBox1.Controls.Add(Me.lblMilestoneDate)
        Me.GroupBox1.Controls.Add(Me.chkAddLegends)
        Me.GroupBox1.Controls.Add(Me.chkImportAsMilestones)
        Me.GroupBox1.Controls.Add(Me.radImportNewSlide)
        Me.GroupBox1.Controls.Add(Me.radImportCurrentSlide)
        Me.GroupBox1.Controls.Add(Me.Label12)
        Me.GroupBox1.Controls.Add(Me.numPageCount)
        Me.GroupBox1.Controls.Add(Me.Label9)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.chkOneShape)
        Me.GroupBox1.Controls.Add(Me.cboMatchField)
        Me.GroupBox1.Controls.Add(Me.cboCodeField)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Location = New System.Drawing.Point(3, 3)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(417, 251)
        Me.GroupBox1.TabIndex = 8
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Advanced Import Basic Options"
        '
        'cboOverridingTaskTypes
        '
        Me.cboOverridingTaskTypes.FormattingEnabled = True
        Me.cboOverridingTaskTypes.Location = New System.Drawing.Point(256, 72)
        Me.cboOverridingTaskTypes.Name = "cboOverridingTaskTypes"
        Me.cboOverridingTaskTypes.Size = New System.Drawing.Size(143, 21)
        Me.cboOverridingTaskTypes.TabIndex = 60
        '
        'chkOverrideTaskTypes
        '
        Me.chkOverrideTaskTypes.AutoSize = True
        Me.chkOverrideTaskTypes.Location = New System.Drawing.Point(10, 74)
        Me.chkOverrideTaskTypes.Name = "chkOverrideTaskTypes"
        Me.chkOverrideTaskTypes.Size = New System.Drawing.Size(132, 17)
        Me.chkOverrideTaskTypes.TabIndex = 59
        Me.chkOverrideTaskTypes.Text = "Override task types to:"
        Me.chkOverrideTaskTypes.UseVisualStyleBackColor = True
        '
        'cboMilestoneDate
        '
        Me.cboMilestoneDate.FormattingEnabled = True
        Me.cboMilestoneDate.Items.AddRange(New Object() {"Start", "Finish"})
        Me.cboMilestoneDate.Location = New System.Drawing.Point(289, 148)
        Me.cboMilestoneDate.Name = "cboMilestoneDate"
        Me.cboMilestoneDate.Size = New System.Drawing.Size(110, 21)
        Me.cboMilestoneDate.TabIndex = 58
        '
        'chkAddCompleteLegends
        '
        Me.chkAddCompleteLegends.AutoSize = True
        Me.chkAddCompleteLegends.Location = New System.Drawing.Point(10, 201)
        Me.chkAddCompleteLegends.Margin = New System.Windows.Forms.Padding(2)
        Me.chkAddCompleteLegends.Name = "chkAddCompleteLegends"
        Me.chkAddCompleteLegends.Size = New System.Drawing.Size(248, 17)
        Me.chkAddCompleteLegends.TabIndex = 11
        Me.chkAddCompleteLegends.Text = "Add legend for completed tasks and milestones"
        Me.chkAddCompleteLegends.UseVisualStyleBackColor = True
        '
        'lblMilestoneDate
        '
        Me.lblMilestoneDate.AutoSize = True
        Me.lblMilestoneDate.Location = New System.Drawing.Point(204, 152)
        Me.lblMilestoneDate.Name = "lblMilestoneDate"
        Me.lblMilestoneDate.Size = New System.Drawing.Size(79, 13)
        Me.lblMilestoneDate.TabIndex = 57
        Me.lblMilestoneDate.Text = "Milestone date:"
        '
        'chkAddLegends
        '
        Me.chkAddLegends.AutoSize = True
        Me.chkAddLegends.Location = New System.Drawing.Point(10, 176)
        Me.chkAddLegends.Margin = New System.Windows.Forms.Padding(2)
        Me.chkAddLegends.Name = "chkAddLegends"
        Me.chkAddLegends.Size = New System.Drawing.Size(117, 17)
        Me.chkAddLegends.TabIndex = 10
        Me.chkAddLegends.Text = "Add legend shapes"
        Me.chkAddLegends.UseVisualStyleBackColor = True
        '
        'chkImportAsMilestones
        '
        Me.chkImportAsMilestones.AutoSize = True
        Me.chkImportAsMilestones.Location = New System.Drawing.Point(10, 151)
        Me.chkImportAsMilestones.Margin = New System.Windows.Forms.Padding(2)
        Me.chkImportAsMilestones.Name = "chkImportAsMilestones"
        Me.chkImportAsMilestones.Size = New System.Drawing.Size(175, 17)
        Me.chkImportAsMilestones.TabIndex = 56
        Me.chkImportAsMilestones.Text = "Make imported items milestones"
        Me.chkImportAsMilestones.UseVisualStyleBackColor = True
        '
        'radImportNewSlide
        '
        Me.radImportNewSlide.AutoSize = True
        Me.radImportNewSlide.Location = New System.Drawing.Point(154, 226)
        Me.radImportNewSlide.Margin = New System.Windows.Forms.Padding(2)
        Me.radImportNewSlide.Name = "radImportNewSlide"
        Me.radImportNewSlide.Size = New System.Drawing.Size(125, 17)
        Me.radImportNewSlide.TabIndex = 9
        Me.radImportNewSlide.TabStop = True
        Me.radImportNewSlide.Text = "Import onto new slide"
        Me.radImportNewSlide.UseVisualStyleBackColor = True
        '
        'radImportCurrentSlide
        '
        Me.radImportCurrentSlide.AutoSize = True
        Me.radImportCurrentSlide.Location = New System.Drawing.Point(10, 226)
        Me.radImportCurrentSlide.Margin = New System.Windows.Forms.Padding(2)
        Me.radImportCurrentSlide.Name = "radImportCurrentSlide"
        Me.radImportCurrentSlide.Size = New System.Drawing.Size(138, 17)
        Me.radImportCurrentSlide.TabIndex = 8
        Me.radImportCurrentSlide.TabStop = True
        Me.radImportCurrentSlide.Text = "Import onto current slide"
        Me.radImportCurrentSlide.UseVisualStyleBackColor = True
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(356, 101)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(42, 13)
        Me.Label12.TabIndex = 7
        Me.Label12.Text = "page(s)"
        '
        'numPageCount
        '
        Me.numPageCount.Location = New System.Drawing.Point(256, 99)
        Me.numPageCount.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.numPageCount.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numPageCount.Name = "numPageCount"
        Me.numPageCount.Size = New System.Drawing.Size(94, 20)
        Me.numPageCount.TabIndex = 6
        Me.numPageCount.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(7, 101)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(63, 13)
        Me.Label9.TabIndex = 5
        Me.Label9.Text = "Import onto:"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(7, 25)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(229, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Tag = "Test"
        Me.Label1.Text = "Project field used to match PowerPoint shapes:"
        '
        'chkOneShape
        '
        Me.chkOneShape.AutoSize = True
        Me.chkOneShape.Location = New System.Drawing.Point(10, 126)
        Me.chkOneShape.Name = "chkOneShape"
        Me.chkOneShape.Size = New System.Drawing.Size(192, 17)
        Me.chkOneShape.TabIndex = 4
        Me.chkOneShape.Text = "Import selected items as one shape"
        Me.chkOneShape.UseVisualStyleBackColor = True
        '
        'cboMatchField
        '
        Me.cboMatchField.DropDownWidth = 130
        Me.cboMatchField.FormattingEnabled = True
        Me.cboMatchField.Location = New System.Drawing.Point(256, 22)
        Me.cboMatchField.Name = "cboMatchField"
        Me.cboMatchField.Size = New System.Drawing.Size(143, 21)
        Me.cboMatchField.TabIndex = 1
        '
        'cboCodeField
        '
        Me.cboCodeField.FormattingEnabled = True
        Me.cboCodeField.Location = New System.Drawing.Point(256, 47)
        Me.cboCodeField.Name = "cboCodeField"
        Me.cboCodeField.Size = New System.Drawing.Size(143, 21)
        Me.cboCodeField.TabIndex = 3
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(7, 50)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(181, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Project field used to code task types:"
        '
        'Panel1
        '
        Me.Panel1.AutoScroll = True
        Me.Panel1.Controls.Add(Me.GroupBox6)
        Me.Panel1.Controls.Add(Me.GroupBox1)
        Me.Panel1.Controls.Add(Me.GroupBox3)
        Me.Panel1.Controls.Add(Me.GroupBox2)
        Me.Panel1.Location = New System.Drawing.Point(12, 12)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(441, 451)
        Me.Panel1.TabIndex = 11
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.Label16)
        Me.GroupBox6.Controls.Add(Me.Label20)
        Me.GroupBox6.Controls.Add(Me.Label21)
        Me.GroupBox6.Controls.Add(Me.cboMilestoneDateField)
        Me.GroupBox6.Controls.Add(Me.cboTaskDateFields)
        Me.GroupBox6.Controls.Add(Me.cboSummaryDateFields)
        Me.GroupBox6.Location = New System.Drawing.Point(3, 260)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(417, 70)
        Me.GroupBox6.TabIndex = 59
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Shape Dates"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(7, 23)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(103, 13)
        Me.Label16.TabIndex = 5
        Me.Label16.Text = "Date fields for tasks:"
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(137, 23)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(127, 13)
        Me.Label20.TabIndex = 6
        Me.Label20.Text = "Date fields for summaries:"
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(284, 23)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(122, 13)
        Me.Label21.TabIndex = 7
        Me.Label21.Text = "Date field for milestones:"
        '
        'cboMilestoneDateField
        '
        Me.cboMilestoneDateField.FormattingEnabled = True
        Me.cboMilestoneDateField.Location = New System.Drawing.Point(287, 40)
        Me.cboMilestoneDateField.Name = "cboMilestoneDateField"
        Me.cboMilestoneDateField.Size = New System.Drawing.Size(119, 21)
        Me.cboMilestoneDateField.TabIndex = 10
        '
        'cboTaskDateFields
        '
        Me.cboTaskDateFields.DropDownWidth = 170
        Me.cboTaskDateFields.FormattingEnabled = True
        Me.cboTaskDateFields.Location = New System.Drawing.Point(11, 40)
        Me.cboTaskDateFields.Name = "cboTaskDateFields"
        Me.cboTaskDateFields.Size = New System.Drawing.Size(111, 21)
        Me.cboTaskDateFields.TabIndex = 12
        '
        'cboSummaryDateFields
        '
        Me.cboSummaryDateFields.DropDownWidth = 170
        Me.cboSummaryDateFields.FormattingEnabled = True
        Me.cboSummaryDateFields.Location = New System.Drawing.Point(140, 40)
        Me.cboSummaryDateFields.Name = "cboSummaryDateFields"
        Me.cboSummaryDateFields.Size = New System.Drawing.Size(122, 21)
        Me.cboSummaryDateFields.TabIndex = 11
        '
        'Button5
        '
        Me.Button5.Location = New System.Drawing.Point(12, 713)
        Me.Button5.Margin = New System.Windows.Forms.Padding(2)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(201, 29)
        Me.Button5.TabIndex = 12
        Me.Button5.Text = "Import"
        Me.Button5.UseVisualStyleBackColor = True
        '
        'Button6
        '
        Me.Button6.Location = New System.Drawing.Point(227, 713)
        Me.Button6.Margin = New System.Windows.Forms.Padding(2)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(201, 29)
        Me.Button6.TabIndex = 13
        Me.Button6.Text = "Close"
        Me.Button6.UseVisualStyleBackColor = True
        '
        'btnImport
        '
        Me.btnImport.Location = New System.Drawing.Point(12, 474)
        Me.btnImport.Margin = New System.Windows.Forms.Padding(2)
        Me.btnImport.Name = "btnImport"
        Me.btnImport.Size = New System.Drawing.Size(441, 27)
        Me.btnImport.TabIndex = 14
        Me.btnImport.Text = "Import Selected Microsoft Project Items"
        Me.btnImport.UseVisualStyleBackColor = True
        '
        'frmAdvancedMSPImport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(463, 508)
        Me.Controls.Add(Me.btnImport)
        Me.Controls.Add(Me.Button6)
        Me.Controls.Add(Me.Button5)
        Me.Controls.Add(Me.Panel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAdvancedMSPImport"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Advanced Import"
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        CType(Me.numGanttLineWidth, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numTopMargin, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numShapeHeight, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.numPageCount, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents numTopMargin As NumericUpDown
    Friend WithEvents Label11 As Label
    Friend WithEvents numGanttLineWidth As NumericUpDown
    Friend WithEvents cboGanttLineStyle As ComboBox
    Friend WithEvents Label8 As Label
    Friend WithEvents Label7 As Label
    Friend WithEvents numShapeHeight As NumericUpDown
    Friend WithEvents Label3 As Label
    Friend WithEvents btnExamples As Button
    Friend WithEvents radDisplayGantt As RadioButton
    Friend WithEvents radDisplayWaterfall As RadioButton
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents Label1 As Label
    Friend WithEvents chkOneShape As CheckBox
    Friend WithEvents cboMatchField As ComboBox
    Friend WithEvents cboCodeField As ComboBox
    Friend WithEvents Label2 As Label
    Friend WithEvents Panel1 As Panel
    Friend WithEvents Button5 As Button
    Friend WithEvents Button6 As Button
    Friend WithEvents GroupBox4 As GroupBox
    Friend WithEvents Label12 As Label
    Friend WithEvents numPageCount As NumericUpDown
    Friend WithEvents Label9 As Label
    Friend WithEvents radImportNewSlide As RadioButton
    Friend WithEvents radImportCurrentSlide As RadioButton
    Friend WithEvents Label13 As Label
    Friend WithEvents Label14 As Label
    Friend WithEvents Label46 As Label
    Friend WithEvents txtBaselineRefMSText As TextBox
    Friend WithEvents Label45 As Label
    Friend WithEvents txtOtherRefTaskText As TextBox
    Friend WithEvents chkAddBaselineRefMSs As CheckBox
    Friend WithEvents cboRefTaskStartFinishFields As ComboBox
    Friend WithEvents chkAddOtherRefTasks As CheckBox
    Friend WithEvents cboPctCompleteField As ComboBox
    Friend WithEvents chkAddProgressBars As CheckBox
    Friend WithEvents btnImport As Button
    Friend WithEvents cboGanttTextBoxText As ComboBox
    Friend WithEvents Label15 As Label
    Friend WithEvents chkAutoSpace As CheckBox
    Friend WithEvents chkAddLegends As CheckBox
    Friend WithEvents chkAddCompleteLegends As CheckBox
    Friend WithEvents Label10 As Label
    Friend WithEvents txtBaselineRefTaskText As TextBox
    Friend WithEvents chkAddBaselineRefTasks As CheckBox
    Friend WithEvents Label18 As Label
    Friend WithEvents Label19 As Label
    Friend WithEvents txtOtherRefMSText As TextBox
    Friend WithEvents cboOtherRefMSDateField As ComboBox
    Friend WithEvents chkAddOtherRefMSs As CheckBox
    Friend WithEvents Label17 As Label
    Friend WithEvents txtDeadlineRefMSText As TextBox
    Friend WithEvents chkAddDeadlineRefMSs As CheckBox
    Friend WithEvents chkImportOnSamePlane As CheckBox
    Friend WithEvents ElementHost1 As Integration.ElementHost
    Friend cpGanttLineColor As CyraVik.WPF.Extended.LanviZo
    Friend WithEvents chkImportAsMilestones As CheckBox
    Friend WithEvents cboMilestoneDate As ComboBox
    Friend WithEvents lblMilestoneDate As Label
    Friend WithEvents GroupBox5 As GroupBox
    Friend WithEvents Label4 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents cboMilestoneText As ComboBox
    Friend WithEvents cboTaskText As ComboBox
    Friend WithEvents cboSummaryText As ComboBox
    Friend WithEvents GroupBox6 As GroupBox
    Friend WithEvents Label16 As Label
    Friend WithEvents Label20 As Label
    Friend WithEvents Label21 As Label
    Friend WithEvents cboMilestoneDateField As ComboBox
    Friend WithEvents cboTaskDateFields As ComboBox
    Friend WithEvents cboSummaryDateFields As ComboBox
    Friend WithEvents cboOverridingTaskTypes As ComboBox
    Friend WithEvents chkOverrideTaskTypes As CheckBox
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAdvancedTaskOptionsMSPLink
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAdvancedTaskOptionsMSPLink))
        Me.btnOK = New System.Windows.Forms.Button()
        Me.tabAdvOptions = New System.Windows.Forms.TabControl()
        Me.tabProgressBar = New System.Windows.Forms.TabPage()
        Me.ElementHost1 = New System.Windows.Forms.Integration.ElementHost()
        Me.cpProgressBarColor = New CyraVik.WPF.Extended.LanviZo()
        Me.cboProjectPctCompleteField = New System.Windows.Forms.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.cboPctCompleteTextAlignment = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cboProgressBarPosition = New System.Windows.Forms.ComboBox()
        Me.chkAddProgressBar = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.tabRefDates = New System.Windows.Forms.TabPage()
        Me.grpRefTask = New System.Windows.Forms.GroupBox()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.ElementHost2 = New System.Windows.Forms.Integration.ElementHost()
        Me.cpBLRefTaskColor = New CyraVik.WPF.Extended.LanviZo()
        Me.cboBaselineRefTaskTextAlignment = New System.Windows.Forms.ComboBox()
        Me.numBaselineRefTaskRelSize = New System.Windows.Forms.NumericUpDown()
        Me.chkAddBaselineRefTask = New System.Windows.Forms.CheckBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.txtBaselineRefTaskText = New System.Windows.Forms.TextBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.cboBaselineRefTaskShapeStyle = New System.Windows.Forms.ComboBox()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.ElementHost3 = New System.Windows.Forms.Integration.ElementHost()
        Me.cpOtherRefTaskColor = New CyraVik.WPF.Extended.LanviZo()
        Me.cboOtherRefTaskTextAlignment = New System.Windows.Forms.ComboBox()
        Me.cboOtherRefTaskDateFields = New System.Windows.Forms.ComboBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.numOtherRefTaskRelSize = New System.Windows.Forms.NumericUpDown()
        Me.chkAddOtherRefTask = New System.Windows.Forms.CheckBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.txtOtherRefTaskText = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.cboOtherRefTaskShapeStyle = New System.Windows.Forms.ComboBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.grpRefMS = New System.Windows.Forms.GroupBox()
        Me.TabControl2 = New System.Windows.Forms.TabControl()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.ElementHost4 = New System.Windows.Forms.Integration.ElementHost()
        Me.cpBLRefMSColor = New CyraVik.WPF.Extended.LanviZo()
        Me.chkAddBaselineRefMSConnectingLine = New System.Windows.Forms.CheckBox()
        Me.numBaselineRefMSRelSize = New System.Windows.Forms.NumericUpDown()
        Me.cboBaselineRefMSTextAlignment = New System.Windows.Forms.ComboBox()
        Me.chkAddBaselineRefMilestone = New System.Windows.Forms.CheckBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtBaselineRefMSText = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.cboBaselineRefMSShapeStyle = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.ElementHost5 = New System.Windows.Forms.Integration.ElementHost()
        Me.cpDLRefMSColor = New CyraVik.WPF.Extended.LanviZo()
        Me.chkAddDeadlineRefMSConnectingLine = New System.Windows.Forms.CheckBox()
        Me.numDeadlineRefMSRelSize = New System.Windows.Forms.NumericUpDown()
        Me.cboDeadlineRefMSTextAlignment = New System.Windows.Forms.ComboBox()
        Me.chkAddDeadlineRefMilestone = New System.Windows.Forms.CheckBox()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.txtDeadlineRefMSText = New System.Windows.Forms.TextBox()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.cboDeadlineRefMSShapeStyle = New System.Windows.Forms.ComboBox()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.TabPage5 = New System.Windows.Forms.TabPage()
        Me.ElementHost6 = New System.Windows.Forms.Integration.ElementHost()
        Me.cpOtherRefMSColor = New CyraVik.WPF.Extended.LanviZo()
        Me.cboOtherRefMSDateField = New System.Windows.Forms.ComboBox()
        Me.chkAddOtherRefMSConnectingLine = New System.Windows.Forms.CheckBox()
        Me.numOtherRefMSRelSize = New System.Windows.Forms.NumericUpDown()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.cboOtherRefMSTextAlignment = New System.Windows.Forms.ComboBox()
        Me.chkAddOtherRefMilestone = New System.Windows.Forms.CheckBox()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.txtOtherRefMSText = New System.Windows.Forms.TextBox()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.cboOtherRefMSShapeStyle = New System.Windows.Forms.ComboBox()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.tabAdvOptions.SuspendLayout()
        Me.tabProgressBar.SuspendLayout()
        Me.tabRefDates.SuspendLayout()
        Me.grpRefTask.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        CType(Me.numBaselineRefTaskRelSize, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage2.SuspendLayout()
        CType(Me.numOtherRefTaskRelSize, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpRefMS.SuspendLayout()
        Me.TabControl2.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        CType(Me.numBaselineRefMSRelSize, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage4.SuspendLayout()
        CType(Me.numDeadlineRefMSRelSize, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage5.SuspendLayout()
        CType(Me.numOtherRefMSRelSize, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(6, 340)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 5
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'tabAdvOptions
        '
        Me.tabAdvOptions.Controls.Add(Me.tabProgressBar)
        Me.tabAdvOptions.Controls.Add(Me.tabRefDates)
        Me.tabAdvOptions.Location = New System.Drawing.Point(2, 3)
        Me.tabAdvOptions.Name = "tabAdvOptions"
        Me.tabAdvOptions.SelectedIndex = 0
        Me.tabAdvOptions.Size = New System.Drawing.Size(555, 331)
        Me.tabAdvOptions.TabIndex = 4
        '
        'tabProgressBar
        '
        Me.tabProgressBar.Controls.Add(Me.ElementHost1)
        Me.tabProgressBar.Controls.Add(Me.cboProjectPctCompleteField)
        Me.tabProgressBar.Controls.Add(Me.Label5)
        Me.tabProgressBar.Controls.Add(Me.cboPctCompleteTextAlignment)
        Me.tabProgressBar.Controls.Add(Me.Label2)
        Me.tabProgressBar.Controls.Add(Me.cboProgressBarPosition)
        Me.tabProgressBar.Controls.Add(Me.chkAddProgressBar)
        Me.tabProgressBar.Controls.Add(Me.Label1)
        Me.tabProgressBar.Controls.Add(Me.Label27)
        Me.tabProgressBar.Location = New System.Drawing.Point(4, 22)
        Me.tabProgressBar.Name = "tabProgressBar"
        Me.tabProgressBar.Padding = New System.Windows.Forms.Padding(3)
        Me.tabProgressBar.Size = New System.Drawing.Size(547, 305)
        Me.tabProgressBar.TabIndex = 0
        Me.tabProgressBar.Text = "Progress Bars"
        Me.tabProgressBar.UseVisualStyleBackColor = True
        '
        'ElementHost1
        '
        Me.ElementHost1.Location = New System.Drawing.Point(126, 40)
        Me.ElementHost1.Name = "ElementHost1"
        Me.ElementHost1.Size = New System.Drawing.Size(121, 22)
        Me.ElementHost1.TabIndex = 73
        Me.ElementHost1.Text = "ElementHost1"
        Me.ElementHost1.Child = Me.cpProgressBarColor
        '
        'cboProjectPctCompleteField
        '
        Me.cboProjectPctCompleteField.FormattingEnabled = True
        Me.cboProjectPctCompleteField.Location = New System.Drawing.Point(126, 155)
        Me.cboProjectPctCompleteField.Margin = New System.Windows.Forms.Padding(2)
        Me.cboProjectPctCompleteField.Name = "cboProjectPctCompleteField"
        Me.cboProjectPctCompleteField.Size = New System.Drawing.Size(121, 21)
        Me.cboProjectPctCompleteField.TabIndex = 72
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(12, 151)
        Me.Label5.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(105, 31)
        Me.Label5.TabIndex = 71
        Me.Label5.Text = "Project % complete field:"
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
        'tabRefDates
        '
        Me.tabRefDates.Controls.Add(Me.grpRefTask)
        Me.tabRefDates.Controls.Add(Me.grpRefMS)
        Me.tabRefDates.Location = New System.Drawing.Point(4, 22)
        Me.tabRefDates.Name = "tabRefDates"
        Me.tabRefDates.Size = New System.Drawing.Size(547, 305)
        Me.tabRefDates.TabIndex = 3
        Me.tabRefDates.Text = "Reference Shapes"
        Me.tabRefDates.UseVisualStyleBackColor = True
        '
        'grpRefTask
        '
        Me.grpRefTask.Controls.Add(Me.TabControl1)
        Me.grpRefTask.Location = New System.Drawing.Point(6, 3)
        Me.grpRefTask.Name = "grpRefTask"
        Me.grpRefTask.Size = New System.Drawing.Size(266, 300)
        Me.grpRefTask.TabIndex = 96
        Me.grpRefTask.TabStop = False
        Me.grpRefTask.Text = "Add task reference shape"
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Location = New System.Drawing.Point(6, 19)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(256, 274)
        Me.TabControl1.TabIndex = 6
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.ElementHost2)
        Me.TabPage1.Controls.Add(Me.cboBaselineRefTaskTextAlignment)
        Me.TabPage1.Controls.Add(Me.numBaselineRefTaskRelSize)
        Me.TabPage1.Controls.Add(Me.chkAddBaselineRefTask)
        Me.TabPage1.Controls.Add(Me.Label18)
        Me.TabPage1.Controls.Add(Me.Label23)
        Me.TabPage1.Controls.Add(Me.Label19)
        Me.TabPage1.Controls.Add(Me.txtBaselineRefTaskText)
        Me.TabPage1.Controls.Add(Me.Label20)
        Me.TabPage1.Controls.Add(Me.cboBaselineRefTaskShapeStyle)
        Me.TabPage1.Controls.Add(Me.Label21)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(248, 248)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Baseline"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'ElementHost2
        '
        Me.ElementHost2.Location = New System.Drawing.Point(108, 102)
        Me.ElementHost2.Name = "ElementHost2"
        Me.ElementHost2.Size = New System.Drawing.Size(134, 22)
        Me.ElementHost2.TabIndex = 117
        Me.ElementHost2.Text = "ElementHost2"
        Me.ElementHost2.Child = Me.cpBLRefTaskColor
        '
        'cboBaselineRefTaskTextAlignment
        '
        Me.cboBaselineRefTaskTextAlignment.FormattingEnabled = True
        Me.cboBaselineRefTaskTextAlignment.Items.AddRange(New Object() {"Auto", "Center", "Left", "Right", "Top", "Bottom"})
        Me.cboBaselineRefTaskTextAlignment.Location = New System.Drawing.Point(108, 162)
        Me.cboBaselineRefTaskTextAlignment.Name = "cboBaselineRefTaskTextAlignment"
        Me.cboBaselineRefTaskTextAlignment.Size = New System.Drawing.Size(135, 21)
        Me.cboBaselineRefTaskTextAlignment.TabIndex = 115
        '
        'numBaselineRefTaskRelSize
        '
        Me.numBaselineRefTaskRelSize.Location = New System.Drawing.Point(108, 73)
        Me.numBaselineRefTaskRelSize.Minimum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.numBaselineRefTaskRelSize.Name = "numBaselineRefTaskRelSize"
        Me.numBaselineRefTaskRelSize.Size = New System.Drawing.Size(135, 20)
        Me.numBaselineRefTaskRelSize.TabIndex = 116
        Me.numBaselineRefTaskRelSize.Value = New Decimal(New Integer() {30, 0, 0, 0})
        '
        'chkAddBaselineRefTask
        '
        Me.chkAddBaselineRefTask.AutoSize = True
        Me.chkAddBaselineRefTask.Location = New System.Drawing.Point(15, 15)
        Me.chkAddBaselineRefTask.Name = "chkAddBaselineRefTask"
        Me.chkAddBaselineRefTask.Size = New System.Drawing.Size(158, 17)
        Me.chkAddBaselineRefTask.TabIndex = 104
        Me.chkAddBaselineRefTask.Text = "Add baseline reference task"
        Me.chkAddBaselineRefTask.UseVisualStyleBackColor = True
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(12, 165)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(79, 13)
        Me.Label18.TabIndex = 114
        Me.Label18.Text = "Text alignment:"
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(12, 105)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(67, 13)
        Me.Label23.TabIndex = 105
        Me.Label23.Text = "Shape color:"
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(12, 75)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(87, 13)
        Me.Label19.TabIndex = 112
        Me.Label19.Text = "Relative size (%):"
        '
        'txtBaselineRefTaskText
        '
        Me.txtBaselineRefTaskText.Location = New System.Drawing.Point(108, 132)
        Me.txtBaselineRefTaskText.Name = "txtBaselineRefTaskText"
        Me.txtBaselineRefTaskText.Size = New System.Drawing.Size(135, 20)
        Me.txtBaselineRefTaskText.TabIndex = 111
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(12, 135)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(80, 13)
        Me.Label20.TabIndex = 110
        Me.Label20.Text = "Reference text:"
        '
        'cboBaselineRefTaskShapeStyle
        '
        Me.cboBaselineRefTaskShapeStyle.FormattingEnabled = True
        Me.cboBaselineRefTaskShapeStyle.Items.AddRange(New Object() {"Rectangle", "Rounded Rectangle"})
        Me.cboBaselineRefTaskShapeStyle.Location = New System.Drawing.Point(108, 42)
        Me.cboBaselineRefTaskShapeStyle.Name = "cboBaselineRefTaskShapeStyle"
        Me.cboBaselineRefTaskShapeStyle.Size = New System.Drawing.Size(135, 21)
        Me.cboBaselineRefTaskShapeStyle.TabIndex = 108
        Me.cboBaselineRefTaskShapeStyle.Text = "Rectangle"
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(12, 45)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(65, 13)
        Me.Label21.TabIndex = 109
        Me.Label21.Text = "Shape style:"
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.ElementHost3)
        Me.TabPage2.Controls.Add(Me.cboOtherRefTaskTextAlignment)
        Me.TabPage2.Controls.Add(Me.cboOtherRefTaskDateFields)
        Me.TabPage2.Controls.Add(Me.Label9)
        Me.TabPage2.Controls.Add(Me.numOtherRefTaskRelSize)
        Me.TabPage2.Controls.Add(Me.chkAddOtherRefTask)
        Me.TabPage2.Controls.Add(Me.Label11)
        Me.TabPage2.Controls.Add(Me.Label12)
        Me.TabPage2.Controls.Add(Me.Label13)
        Me.TabPage2.Controls.Add(Me.txtOtherRefTaskText)
        Me.TabPage2.Controls.Add(Me.Label15)
        Me.TabPage2.Controls.Add(Me.cboOtherRefTaskShapeStyle)
        Me.TabPage2.Controls.Add(Me.Label17)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(248, 248)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Other"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'ElementHost3
        '
        Me.ElementHost3.Location = New System.Drawing.Point(108, 131)
        Me.ElementHost3.Name = "ElementHost3"
        Me.ElementHost3.Size = New System.Drawing.Size(134, 22)
        Me.ElementHost3.TabIndex = 134
        Me.ElementHost3.Text = "ElementHost3"
        Me.ElementHost3.Child = Me.cpOtherRefTaskColor
        '
        'cboOtherRefTaskTextAlignment
        '
        Me.cboOtherRefTaskTextAlignment.FormattingEnabled = True
        Me.cboOtherRefTaskTextAlignment.Items.AddRange(New Object() {"Auto", "Center", "Left", "Right", "Top", "Bottom"})
        Me.cboOtherRefTaskTextAlignment.Location = New System.Drawing.Point(108, 192)
        Me.cboOtherRefTaskTextAlignment.Name = "cboOtherRefTaskTextAlignment"
        Me.cboOtherRefTaskTextAlignment.Size = New System.Drawing.Size(135, 21)
        Me.cboOtherRefTaskTextAlignment.TabIndex = 131
        '
        'cboOtherRefTaskDateFields
        '
        Me.cboOtherRefTaskDateFields.FormattingEnabled = True
        Me.cboOtherRefTaskDateFields.Location = New System.Drawing.Point(108, 43)
        Me.cboOtherRefTaskDateFields.Margin = New System.Windows.Forms.Padding(2)
        Me.cboOtherRefTaskDateFields.Name = "cboOtherRefTaskDateFields"
        Me.cboOtherRefTaskDateFields.Size = New System.Drawing.Size(135, 21)
        Me.cboOtherRefTaskDateFields.TabIndex = 133
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.BackColor = System.Drawing.Color.Transparent
        Me.Label9.Location = New System.Drawing.Point(12, 45)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(86, 13)
        Me.Label9.TabIndex = 119
        Me.Label9.Text = "Start/Finish field:"
        '
        'numOtherRefTaskRelSize
        '
        Me.numOtherRefTaskRelSize.Location = New System.Drawing.Point(108, 103)
        Me.numOtherRefTaskRelSize.Minimum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.numOtherRefTaskRelSize.Name = "numOtherRefTaskRelSize"
        Me.numOtherRefTaskRelSize.Size = New System.Drawing.Size(135, 20)
        Me.numOtherRefTaskRelSize.TabIndex = 132
        Me.numOtherRefTaskRelSize.Value = New Decimal(New Integer() {30, 0, 0, 0})
        '
        'chkAddOtherRefTask
        '
        Me.chkAddOtherRefTask.AutoSize = True
        Me.chkAddOtherRefTask.Location = New System.Drawing.Point(15, 15)
        Me.chkAddOtherRefTask.Name = "chkAddOtherRefTask"
        Me.chkAddOtherRefTask.Size = New System.Drawing.Size(143, 17)
        Me.chkAddOtherRefTask.TabIndex = 121
        Me.chkAddOtherRefTask.Text = "Add other reference task"
        Me.chkAddOtherRefTask.UseVisualStyleBackColor = True
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(12, 195)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(79, 13)
        Me.Label11.TabIndex = 130
        Me.Label11.Text = "Text alignment:"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(12, 135)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(67, 13)
        Me.Label12.TabIndex = 122
        Me.Label12.Text = "Shape color:"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(12, 105)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(87, 13)
        Me.Label13.TabIndex = 129
        Me.Label13.Text = "Relative size (%):"
        '
        'txtOtherRefTaskText
        '
        Me.txtOtherRefTaskText.Location = New System.Drawing.Point(108, 161)
        Me.txtOtherRefTaskText.Name = "txtOtherRefTaskText"
        Me.txtOtherRefTaskText.Size = New System.Drawing.Size(135, 20)
        Me.txtOtherRefTaskText.TabIndex = 128
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(12, 165)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(80, 13)
        Me.Label15.TabIndex = 127
        Me.Label15.Text = "Reference text:"
        '
        'cboOtherRefTaskShapeStyle
        '
        Me.cboOtherRefTaskShapeStyle.FormattingEnabled = True
        Me.cboOtherRefTaskShapeStyle.Items.AddRange(New Object() {"Rectangle", "Rounded Rectangle"})
        Me.cboOtherRefTaskShapeStyle.Location = New System.Drawing.Point(108, 72)
        Me.cboOtherRefTaskShapeStyle.Name = "cboOtherRefTaskShapeStyle"
        Me.cboOtherRefTaskShapeStyle.Size = New System.Drawing.Size(135, 21)
        Me.cboOtherRefTaskShapeStyle.TabIndex = 125
        Me.cboOtherRefTaskShapeStyle.Text = "Rectangle"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(12, 75)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(65, 13)
        Me.Label17.TabIndex = 126
        Me.Label17.Text = "Shape style:"
        '
        'grpRefMS
        '
        Me.grpRefMS.Controls.Add(Me.TabControl2)
        Me.grpRefMS.Location = New System.Drawing.Point(278, 3)
        Me.grpRefMS.Name = "grpRefMS"
        Me.grpRefMS.Size = New System.Drawing.Size(266, 300)
        Me.grpRefMS.TabIndex = 4
        Me.grpRefMS.TabStop = False
        Me.grpRefMS.Text = "Add milestone reference shape"
        '
        'TabControl2
        '
        Me.TabControl2.Controls.Add(Me.TabPage3)
        Me.TabControl2.Controls.Add(Me.TabPage4)
        Me.TabControl2.Controls.Add(Me.TabPage5)
        Me.TabControl2.Location = New System.Drawing.Point(10, 19)
        Me.TabControl2.Name = "TabControl2"
        Me.TabControl2.SelectedIndex = 0
        Me.TabControl2.Size = New System.Drawing.Size(256, 274)
        Me.TabControl2.TabIndex = 7
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.ElementHost4)
        Me.TabPage3.Controls.Add(Me.chkAddBaselineRefMSConnectingLine)
        Me.TabPage3.Controls.Add(Me.numBaselineRefMSRelSize)
        Me.TabPage3.Controls.Add(Me.cboBaselineRefMSTextAlignment)
        Me.TabPage3.Controls.Add(Me.chkAddBaselineRefMilestone)
        Me.TabPage3.Controls.Add(Me.Label16)
        Me.TabPage3.Controls.Add(Me.Label6)
        Me.TabPage3.Controls.Add(Me.txtBaselineRefMSText)
        Me.TabPage3.Controls.Add(Me.Label8)
        Me.TabPage3.Controls.Add(Me.cboBaselineRefMSShapeStyle)
        Me.TabPage3.Controls.Add(Me.Label3)
        Me.TabPage3.Controls.Add(Me.Label4)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(248, 248)
        Me.TabPage3.TabIndex = 0
        Me.TabPage3.Text = "Baseline"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'ElementHost4
        '
        Me.ElementHost4.Location = New System.Drawing.Point(108, 102)
        Me.ElementHost4.Name = "ElementHost4"
        Me.ElementHost4.Size = New System.Drawing.Size(135, 22)
        Me.ElementHost4.TabIndex = 118
        Me.ElementHost4.Text = "ElementHost4"
        Me.ElementHost4.Child = Me.cpBLRefMSColor
        '
        'chkAddBaselineRefMSConnectingLine
        '
        Me.chkAddBaselineRefMSConnectingLine.AutoSize = True
        Me.chkAddBaselineRefMSConnectingLine.Location = New System.Drawing.Point(15, 195)
        Me.chkAddBaselineRefMSConnectingLine.Name = "chkAddBaselineRefMSConnectingLine"
        Me.chkAddBaselineRefMSConnectingLine.Size = New System.Drawing.Size(211, 17)
        Me.chkAddBaselineRefMSConnectingLine.TabIndex = 95
        Me.chkAddBaselineRefMSConnectingLine.Text = "Add connecting line to milestone shape"
        Me.chkAddBaselineRefMSConnectingLine.UseVisualStyleBackColor = True
        '
        'numBaselineRefMSRelSize
        '
        Me.numBaselineRefMSRelSize.Location = New System.Drawing.Point(108, 73)
        Me.numBaselineRefMSRelSize.Minimum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.numBaselineRefMSRelSize.Name = "numBaselineRefMSRelSize"
        Me.numBaselineRefMSRelSize.Size = New System.Drawing.Size(135, 20)
        Me.numBaselineRefMSRelSize.TabIndex = 117
        Me.numBaselineRefMSRelSize.Value = New Decimal(New Integer() {30, 0, 0, 0})
        '
        'cboBaselineRefMSTextAlignment
        '
        Me.cboBaselineRefMSTextAlignment.FormattingEnabled = True
        Me.cboBaselineRefMSTextAlignment.Items.AddRange(New Object() {"Auto", "Center", "Left", "Right", "Top", "Bottom"})
        Me.cboBaselineRefMSTextAlignment.Location = New System.Drawing.Point(107, 162)
        Me.cboBaselineRefMSTextAlignment.Name = "cboBaselineRefMSTextAlignment"
        Me.cboBaselineRefMSTextAlignment.Size = New System.Drawing.Size(135, 21)
        Me.cboBaselineRefMSTextAlignment.TabIndex = 97
        '
        'chkAddBaselineRefMilestone
        '
        Me.chkAddBaselineRefMilestone.AutoSize = True
        Me.chkAddBaselineRefMilestone.Location = New System.Drawing.Point(15, 15)
        Me.chkAddBaselineRefMilestone.Name = "chkAddBaselineRefMilestone"
        Me.chkAddBaselineRefMilestone.Size = New System.Drawing.Size(182, 17)
        Me.chkAddBaselineRefMilestone.TabIndex = 85
        Me.chkAddBaselineRefMilestone.Text = "Add baseline reference milestone"
        Me.chkAddBaselineRefMilestone.UseVisualStyleBackColor = True
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(12, 165)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(79, 13)
        Me.Label16.TabIndex = 96
        Me.Label16.Text = "Text alignment:"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(12, 105)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(67, 13)
        Me.Label6.TabIndex = 86
        Me.Label6.Text = "Shape color:"
        '
        'txtBaselineRefMSText
        '
        Me.txtBaselineRefMSText.Location = New System.Drawing.Point(108, 132)
        Me.txtBaselineRefMSText.Name = "txtBaselineRefMSText"
        Me.txtBaselineRefMSText.Size = New System.Drawing.Size(135, 20)
        Me.txtBaselineRefMSText.TabIndex = 81
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(12, 75)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(87, 13)
        Me.Label8.TabIndex = 93
        Me.Label8.Text = "Relative size (%):"
        '
        'cboBaselineRefMSShapeStyle
        '
        Me.cboBaselineRefMSShapeStyle.FormattingEnabled = True
        Me.cboBaselineRefMSShapeStyle.Items.AddRange(New Object() {"Diamond", "Star", "Up Triangle", "Down Triangle", "Circle", "Up Arrow", "Down Arrow"})
        Me.cboBaselineRefMSShapeStyle.Location = New System.Drawing.Point(108, 42)
        Me.cboBaselineRefMSShapeStyle.Name = "cboBaselineRefMSShapeStyle"
        Me.cboBaselineRefMSShapeStyle.Size = New System.Drawing.Size(135, 21)
        Me.cboBaselineRefMSShapeStyle.TabIndex = 89
        Me.cboBaselineRefMSShapeStyle.Text = "Diamond"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 135)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(80, 13)
        Me.Label3.TabIndex = 91
        Me.Label3.Text = "Reference text:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(12, 45)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(65, 13)
        Me.Label4.TabIndex = 90
        Me.Label4.Text = "Shape style:"
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.ElementHost5)
        Me.TabPage4.Controls.Add(Me.chkAddDeadlineRefMSConnectingLine)
        Me.TabPage4.Controls.Add(Me.numDeadlineRefMSRelSize)
        Me.TabPage4.Controls.Add(Me.cboDeadlineRefMSTextAlignment)
        Me.TabPage4.Controls.Add(Me.chkAddDeadlineRefMilestone)
        Me.TabPage4.Controls.Add(Me.Label22)
        Me.TabPage4.Controls.Add(Me.Label24)
        Me.TabPage4.Controls.Add(Me.txtDeadlineRefMSText)
        Me.TabPage4.Controls.Add(Me.Label26)
        Me.TabPage4.Controls.Add(Me.cboDeadlineRefMSShapeStyle)
        Me.TabPage4.Controls.Add(Me.Label28)
        Me.TabPage4.Controls.Add(Me.Label29)
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage4.Size = New System.Drawing.Size(248, 248)
        Me.TabPage4.TabIndex = 1
        Me.TabPage4.Text = "Deadline"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'ElementHost5
        '
        Me.ElementHost5.Location = New System.Drawing.Point(108, 102)
        Me.ElementHost5.Name = "ElementHost5"
        Me.ElementHost5.Size = New System.Drawing.Size(135, 22)
        Me.ElementHost5.TabIndex = 133
        Me.ElementHost5.Text = "ElementHost5"
        Me.ElementHost5.Child = Me.cpDLRefMSColor
        '
        'chkAddDeadlineRefMSConnectingLine
        '
        Me.chkAddDeadlineRefMSConnectingLine.AutoSize = True
        Me.chkAddDeadlineRefMSConnectingLine.Location = New System.Drawing.Point(15, 195)
        Me.chkAddDeadlineRefMSConnectingLine.Name = "chkAddDeadlineRefMSConnectingLine"
        Me.chkAddDeadlineRefMSConnectingLine.Size = New System.Drawing.Size(211, 17)
        Me.chkAddDeadlineRefMSConnectingLine.TabIndex = 129
        Me.chkAddDeadlineRefMSConnectingLine.Text = "Add connecting line to milestone shape"
        Me.chkAddDeadlineRefMSConnectingLine.UseVisualStyleBackColor = True
        '
        'numDeadlineRefMSRelSize
        '
        Me.numDeadlineRefMSRelSize.Location = New System.Drawing.Point(108, 73)
        Me.numDeadlineRefMSRelSize.Minimum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.numDeadlineRefMSRelSize.Name = "numDeadlineRefMSRelSize"
        Me.numDeadlineRefMSRelSize.Size = New System.Drawing.Size(135, 20)
        Me.numDeadlineRefMSRelSize.TabIndex = 132
        Me.numDeadlineRefMSRelSize.Value = New Decimal(New Integer() {30, 0, 0, 0})
        '
        'cboDeadlineRefMSTextAlignment
        '
        Me.cboDeadlineRefMSTextAlignment.FormattingEnabled = True
        Me.cboDeadlineRefMSTextAlignment.Items.AddRange(New Object() {"Auto", "Center", "Left", "Right", "Top", "Bottom"})
        Me.cboDeadlineRefMSTextAlignment.Location = New System.Drawing.Point(108, 162)
        Me.cboDeadlineRefMSTextAlignment.Name = "cboDeadlineRefMSTextAlignment"
        Me.cboDeadlineRefMSTextAlignment.Size = New System.Drawing.Size(135, 21)
        Me.cboDeadlineRefMSTextAlignment.TabIndex = 131
        '
        'chkAddDeadlineRefMilestone
        '
        Me.chkAddDeadlineRefMilestone.AutoSize = True
        Me.chkAddDeadlineRefMilestone.Location = New System.Drawing.Point(15, 15)
        Me.chkAddDeadlineRefMilestone.Name = "chkAddDeadlineRefMilestone"
        Me.chkAddDeadlineRefMilestone.Size = New System.Drawing.Size(183, 17)
        Me.chkAddDeadlineRefMilestone.TabIndex = 121
        Me.chkAddDeadlineRefMilestone.Text = "Add deadline reference milestone"
        Me.chkAddDeadlineRefMilestone.UseVisualStyleBackColor = True
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(12, 165)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(79, 13)
        Me.Label22.TabIndex = 130
        Me.Label22.Text = "Text alignment:"
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Location = New System.Drawing.Point(12, 105)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(67, 13)
        Me.Label24.TabIndex = 122
        Me.Label24.Text = "Shape color:"
        '
        'txtDeadlineRefMSText
        '
        Me.txtDeadlineRefMSText.Location = New System.Drawing.Point(108, 132)
        Me.txtDeadlineRefMSText.Name = "txtDeadlineRefMSText"
        Me.txtDeadlineRefMSText.Size = New System.Drawing.Size(135, 20)
        Me.txtDeadlineRefMSText.TabIndex = 119
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Location = New System.Drawing.Point(12, 75)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(87, 13)
        Me.Label26.TabIndex = 128
        Me.Label26.Text = "Relative size (%):"
        '
        'cboDeadlineRefMSShapeStyle
        '
        Me.cboDeadlineRefMSShapeStyle.FormattingEnabled = True
        Me.cboDeadlineRefMSShapeStyle.Items.AddRange(New Object() {"Diamond", "Star", "Up Triangle", "Down Triangle", "Circle", "Up Arrow", "Down Arrow"})
        Me.cboDeadlineRefMSShapeStyle.Location = New System.Drawing.Point(108, 42)
        Me.cboDeadlineRefMSShapeStyle.Name = "cboDeadlineRefMSShapeStyle"
        Me.cboDeadlineRefMSShapeStyle.Size = New System.Drawing.Size(135, 21)
        Me.cboDeadlineRefMSShapeStyle.TabIndex = 125
        Me.cboDeadlineRefMSShapeStyle.Text = "Diamond"
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Location = New System.Drawing.Point(12, 135)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(80, 13)
        Me.Label28.TabIndex = 127
        Me.Label28.Text = "Reference text:"
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.Location = New System.Drawing.Point(12, 45)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(65, 13)
        Me.Label29.TabIndex = 126
        Me.Label29.Text = "Shape style:"
        '
        'TabPage5
        '
        Me.TabPage5.Controls.Add(Me.ElementHost6)
        Me.TabPage5.Controls.Add(Me.cboOtherRefMSDateField)
        Me.TabPage5.Controls.Add(Me.chkAddOtherRefMSConnectingLine)
        Me.TabPage5.Controls.Add(Me.numOtherRefMSRelSize)
        Me.TabPage5.Controls.Add(Me.Label30)
        Me.TabPage5.Controls.Add(Me.cboOtherRefMSTextAlignment)
        Me.TabPage5.Controls.Add(Me.chkAddOtherRefMilestone)
        Me.TabPage5.Controls.Add(Me.Label31)
        Me.TabPage5.Controls.Add(Me.Label32)
        Me.TabPage5.Controls.Add(Me.txtOtherRefMSText)
        Me.TabPage5.Controls.Add(Me.Label34)
        Me.TabPage5.Controls.Add(Me.cboOtherRefMSShapeStyle)
        Me.TabPage5.Controls.Add(Me.Label35)
        Me.TabPage5.Controls.Add(Me.Label36)
        Me.TabPage5.Location = New System.Drawing.Point(4, 22)
        Me.TabPage5.Name = "TabPage5"
        Me.TabPage5.Size = New System.Drawing.Size(248, 248)
        Me.TabPage5.TabIndex = 2
        Me.TabPage5.Text = "Other"
        Me.TabPage5.UseVisualStyleBackColor = True
        '
        'ElementHost6
        '
        Me.ElementHost6.Location = New System.Drawing.Point(108, 131)
        Me.ElementHost6.Name = "ElementHost6"
        Me.ElementHost6.Size = New System.Drawing.Size(135, 22)
        Me.ElementHost6.TabIndex = 149
        Me.ElementHost6.Text = "ElementHost6"
        Me.ElementHost6.Child = Me.cpOtherRefMSColor
        '
        'cboOtherRefMSDateField
        '
        Me.cboOtherRefMSDateField.FormattingEnabled = True
        Me.cboOtherRefMSDateField.Location = New System.Drawing.Point(108, 43)
        Me.cboOtherRefMSDateField.Margin = New System.Windows.Forms.Padding(2)
        Me.cboOtherRefMSDateField.Name = "cboOtherRefMSDateField"
        Me.cboOtherRefMSDateField.Size = New System.Drawing.Size(135, 21)
        Me.cboOtherRefMSDateField.TabIndex = 148
        '
        'chkAddOtherRefMSConnectingLine
        '
        Me.chkAddOtherRefMSConnectingLine.AutoSize = True
        Me.chkAddOtherRefMSConnectingLine.Location = New System.Drawing.Point(15, 225)
        Me.chkAddOtherRefMSConnectingLine.Name = "chkAddOtherRefMSConnectingLine"
        Me.chkAddOtherRefMSConnectingLine.Size = New System.Drawing.Size(211, 17)
        Me.chkAddOtherRefMSConnectingLine.TabIndex = 144
        Me.chkAddOtherRefMSConnectingLine.Text = "Add connecting line to milestone shape"
        Me.chkAddOtherRefMSConnectingLine.UseVisualStyleBackColor = True
        '
        'numOtherRefMSRelSize
        '
        Me.numOtherRefMSRelSize.Location = New System.Drawing.Point(108, 103)
        Me.numOtherRefMSRelSize.Minimum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.numOtherRefMSRelSize.Name = "numOtherRefMSRelSize"
        Me.numOtherRefMSRelSize.Size = New System.Drawing.Size(135, 20)
        Me.numOtherRefMSRelSize.TabIndex = 147
        Me.numOtherRefMSRelSize.Value = New Decimal(New Integer() {30, 0, 0, 0})
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.BackColor = System.Drawing.Color.Transparent
        Me.Label30.Location = New System.Drawing.Point(12, 45)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(55, 13)
        Me.Label30.TabIndex = 135
        Me.Label30.Text = "Date field:"
        '
        'cboOtherRefMSTextAlignment
        '
        Me.cboOtherRefMSTextAlignment.FormattingEnabled = True
        Me.cboOtherRefMSTextAlignment.Items.AddRange(New Object() {"Auto", "Center", "Left", "Right", "Top", "Bottom"})
        Me.cboOtherRefMSTextAlignment.Location = New System.Drawing.Point(108, 192)
        Me.cboOtherRefMSTextAlignment.Name = "cboOtherRefMSTextAlignment"
        Me.cboOtherRefMSTextAlignment.Size = New System.Drawing.Size(135, 21)
        Me.cboOtherRefMSTextAlignment.TabIndex = 146
        '
        'chkAddOtherRefMilestone
        '
        Me.chkAddOtherRefMilestone.AutoSize = True
        Me.chkAddOtherRefMilestone.Location = New System.Drawing.Point(15, 15)
        Me.chkAddOtherRefMilestone.Name = "chkAddOtherRefMilestone"
        Me.chkAddOtherRefMilestone.Size = New System.Drawing.Size(167, 17)
        Me.chkAddOtherRefMilestone.TabIndex = 136
        Me.chkAddOtherRefMilestone.Text = "Add other reference milestone"
        Me.chkAddOtherRefMilestone.UseVisualStyleBackColor = True
        '
        'Label31
        '
        Me.Label31.AutoSize = True
        Me.Label31.Location = New System.Drawing.Point(12, 195)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(79, 13)
        Me.Label31.TabIndex = 145
        Me.Label31.Text = "Text alignment:"
        '
        'Label32
        '
        Me.Label32.AutoSize = True
        Me.Label32.Location = New System.Drawing.Point(12, 135)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(67, 13)
        Me.Label32.TabIndex = 137
        Me.Label32.Text = "Shape color:"
        '
        'txtOtherRefMSText
        '
        Me.txtOtherRefMSText.Location = New System.Drawing.Point(108, 162)
        Me.txtOtherRefMSText.Name = "txtOtherRefMSText"
        Me.txtOtherRefMSText.Size = New System.Drawing.Size(135, 20)
        Me.txtOtherRefMSText.TabIndex = 134
        '
        'Label34
        '
        Me.Label34.AutoSize = True
        Me.Label34.Location = New System.Drawing.Point(12, 105)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(87, 13)
        Me.Label34.TabIndex = 143
        Me.Label34.Text = "Relative size (%):"
        '
        'cboOtherRefMSShapeStyle
        '
        Me.cboOtherRefMSShapeStyle.FormattingEnabled = True
        Me.cboOtherRefMSShapeStyle.Items.AddRange(New Object() {"Diamond", "Star", "Up Triangle", "Down Triangle", "Circle", "Up Arrow", "Down Arrow"})
        Me.cboOtherRefMSShapeStyle.Location = New System.Drawing.Point(108, 72)
        Me.cboOtherRefMSShapeStyle.Name = "cboOtherRefMSShapeStyle"
        Me.cboOtherRefMSShapeStyle.Size = New System.Drawing.Size(135, 21)
        Me.cboOtherRefMSShapeStyle.TabIndex = 140
        Me.cboOtherRefMSShapeStyle.Text = "Diamond"
        '
        'Label35
        '
        Me.Label35.AutoSize = True
        Me.Label35.Location = New System.Drawing.Point(12, 165)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(80, 13)
        Me.Label35.TabIndex = 142
        Me.Label35.Text = "Reference text:"
        '
        'Label36
        '
        Me.Label36.AutoSize = True
        Me.Label36.Location = New System.Drawing.Point(12, 75)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(65, 13)
        Me.Label36.TabIndex = 141
        Me.Label36.Text = "Shape style:"
        '
        'frmAdvancedTaskOptionsMSPLink
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(558, 374)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.tabAdvOptions)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAdvancedTaskOptionsMSPLink"
        Me.Text = "Advanced Task Options"
        Me.tabAdvOptions.ResumeLayout(False)
        Me.tabProgressBar.ResumeLayout(False)
        Me.tabProgressBar.PerformLayout()
        Me.tabRefDates.ResumeLayout(False)
        Me.grpRefTask.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        CType(Me.numBaselineRefTaskRelSize, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        CType(Me.numOtherRefTaskRelSize, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpRefMS.ResumeLayout(False)
        Me.TabControl2.ResumeLayout(False)
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        CType(Me.numBaselineRefMSRelSize, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage4.ResumeLayout(False)
        Me.TabPage4.PerformLayout()
        CType(Me.numDeadlineRefMSRelSize, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage5.ResumeLayout(False)
        Me.TabPage5.PerformLayout()
        CType(Me.numOtherRefMSRelSize, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents tabAdvOptions As System.Windows.Forms.TabControl
    Friend WithEvents tabProgressBar As System.Windows.Forms.TabPage
    Friend WithEvents cboPctCompleteTextAlignment As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cboProgressBarPosition As System.Windows.Forms.ComboBox
    Friend WithEvents chkAddProgressBar As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents tabRefDates As System.Windows.Forms.TabPage

    Friend WithEvents grpRefTask As System.Windows.Forms.GroupBox

    Friend WithEvents numBaselineRefTaskRelSize As System.Windows.Forms.NumericUpDown
    Friend WithEvents cboBaselineRefTaskTextAlignment As System.Windows.Forms.ComboBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents txtBaselineRefTaskText As System.Windows.Forms.TextBox
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents cboBaselineRefTaskShapeStyle As System.Windows.Forms.ComboBox
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents chkAddBaselineRefTask As System.Windows.Forms.CheckBox
    Friend WithEvents grpRefMS As System.Windows.Forms.GroupBox

    Friend WithEvents numBaselineRefMSRelSize As System.Windows.Forms.NumericUpDown
    Friend WithEvents cboBaselineRefMSTextAlignment As System.Windows.Forms.ComboBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents chkAddBaselineRefMSConnectingLine As System.Windows.Forms.CheckBox
    Friend WithEvents txtBaselineRefMSText As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cboBaselineRefMSShapeStyle As System.Windows.Forms.ComboBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents chkAddBaselineRefMilestone As System.Windows.Forms.CheckBox
    Friend WithEvents cboProjectPctCompleteField As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents cboOtherRefTaskTextAlignment As System.Windows.Forms.ComboBox
    Friend WithEvents cboOtherRefTaskDateFields As System.Windows.Forms.ComboBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents numOtherRefTaskRelSize As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkAddOtherRefTask As System.Windows.Forms.CheckBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents txtOtherRefTaskText As System.Windows.Forms.TextBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents cboOtherRefTaskShapeStyle As System.Windows.Forms.ComboBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents TabControl2 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents chkAddDeadlineRefMSConnectingLine As System.Windows.Forms.CheckBox
    Friend WithEvents numDeadlineRefMSRelSize As System.Windows.Forms.NumericUpDown
    Friend WithEvents cboDeadlineRefMSTextAlignment As System.Windows.Forms.ComboBox
    Friend WithEvents chkAddDeadlineRefMilestone As System.Windows.Forms.CheckBox
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents txtDeadlineRefMSText As System.Windows.Forms.TextBox
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents cboDeadlineRefMSShapeStyle As System.Windows.Forms.ComboBox
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents TabPage5 As System.Windows.Forms.TabPage
    Friend WithEvents cboOtherRefMSDateField As System.Windows.Forms.ComboBox
    Friend WithEvents chkAddOtherRefMSConnectingLine As System.Windows.Forms.CheckBox
    Friend WithEvents numOtherRefMSRelSize As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents cboOtherRefMSTextAlignment As System.Windows.Forms.ComboBox
    Friend WithEvents chkAddOtherRefMilestone As System.Windows.Forms.CheckBox
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents Label32 As System.Windows.Forms.Label
    Friend WithEvents txtOtherRefMSText As System.Windows.Forms.TextBox
    Friend WithEvents Label34 As System.Windows.Forms.Label
    Friend WithEvents cboOtherRefMSShapeStyle As System.Windows.Forms.ComboBox
    Friend WithEvents Label35 As System.Windows.Forms.Label
    Friend WithEvents Label36 As System.Windows.Forms.Label
    Friend WithEvents ElementHost1 As Integration.ElementHost
    Friend cpProgressBarColor As CyraVik.WPF.Extended.LanviZo
    Friend WithEvents ElementHost2 As Integration.ElementHost
    Friend cpBLRefTaskColor As CyraVik.WPF.Extended.LanviZo
    Friend WithEvents ElementHost3 As Integration.ElementHost
    Friend cpOtherRefTaskColor As CyraVik.WPF.Extended.LanviZo
    Friend WithEvents ElementHost4 As Integration.ElementHost
    Friend cpBLRefMSColor As CyraVik.WPF.Extended.LanviZo
    Friend WithEvents ElementHost5 As Integration.ElementHost
    Friend cpDLRefMSColor As CyraVik.WPF.Extended.LanviZo
    Friend WithEvents ElementHost6 As Integration.ElementHost
    Friend cpOtherRefMSColor As CyraVik.WPF.Extended.LanviZo
End Class

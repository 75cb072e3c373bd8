<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAdvancedMSPUpdateOptions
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAdvancedMSPUpdateOptions))
        Me.chkUpdateText = New System.Windows.Forms.CheckBox()
        Me.GroupBox15 = New System.Windows.Forms.GroupBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.cboPctCompleteField = New System.Windows.Forms.ComboBox()
        Me.chkAddProgressBars = New System.Windows.Forms.CheckBox()
        Me.GroupBox14 = New System.Windows.Forms.GroupBox()
        Me.cboMilestoneTextField = New System.Windows.Forms.ComboBox()
        Me.Label44 = New System.Windows.Forms.Label()
        Me.cboSummaryTextField = New System.Windows.Forms.ComboBox()
        Me.Label43 = New System.Windows.Forms.Label()
        Me.Label42 = New System.Windows.Forms.Label()
        Me.cboTaskTextField = New System.Windows.Forms.ComboBox()
        Me.chkUpdateTaskType = New System.Windows.Forms.CheckBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.cboTaskTypeCodeField = New System.Windows.Forms.ComboBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.chkMatchLegendStyles = New System.Windows.Forms.CheckBox()
        Me.chkAddLegends = New System.Windows.Forms.CheckBox()
        Me.btnAccept = New System.Windows.Forms.Button()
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
        Me.Label46 = New System.Windows.Forms.Label()
        Me.txtBaselineRefMSText = New System.Windows.Forms.TextBox()
        Me.Label45 = New System.Windows.Forms.Label()
        Me.txtOtherRefTaskText = New System.Windows.Forms.TextBox()
        Me.chkAddBaselineRefMSs = New System.Windows.Forms.CheckBox()
        Me.cboRefTaskStartFinishFields = New System.Windows.Forms.ComboBox()
        Me.chkAddOtherRefTasks = New System.Windows.Forms.CheckBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.cboMilestoneDateField = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.chkUpdateDateFields = New System.Windows.Forms.CheckBox()
        Me.cboSummaryDateFields = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cboTaskDateFields = New System.Windows.Forms.ComboBox()
        Me.GroupBox15.SuspendLayout()
        Me.GroupBox14.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.SuspendLayout()
        '
        'chkUpdateText
        '
        Me.chkUpdateText.AutoSize = True
        Me.chkUpdateText.Location = New System.Drawing.Point(15, 25)
        Me.chkUpdateText.Margin = New System.Windows.Forms.Padding(2)
        Me.chkUpdateText.Name = "chkUpdateText"
        Me.chkUpdateText.Size = New System.Drawing.Size(204, 17)
        Me.chkUpdateText.TabIndex = 16
        Me.chkUpdateText.Text = "Update text to match selected Project"
        Me.chkUpdateText.UseVisualStyleBackColor = True
        '
        'GroupBox15
        '
        Me.GroupBox15.Controls.Add(Me.Label14)
        Me.GroupBox15.Controls.Add(Me.cboPctCompleteField)
        Me.GroupBox15.Controls.Add(Me.chkAddProgressBars)
        Me.GroupBox15.Location = New System.Drawing.Point(292, 9)
        Me.GroupBox15.Name = "GroupBox15"
        Me.GroupBox15.Size = New System.Drawing.Size(400, 54)
        Me.GroupBox15.TabIndex = 31
        Me.GroupBox15.TabStop = False
        Me.GroupBox15.Text = "Progress Bars"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(188, 26)
        Me.Label14.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(86, 13)
        Me.Label14.TabIndex = 73
        Me.Label14.Text = "% complete field:"
        '
        'cboPctCompleteField
        '
        Me.cboPctCompleteField.Enabled = False
        Me.cboPctCompleteField.FormattingEnabled = True
        Me.cboPctCompleteField.Location = New System.Drawing.Point(279, 22)
        Me.cboPctCompleteField.Name = "cboPctCompleteField"
        Me.cboPctCompleteField.Size = New System.Drawing.Size(115, 21)
        Me.cboPctCompleteField.TabIndex = 64
        '
        'chkAddProgressBars
        '
        Me.chkAddProgressBars.AutoSize = True
        Me.chkAddProgressBars.Location = New System.Drawing.Point(15, 25)
        Me.chkAddProgressBars.Name = "chkAddProgressBars"
        Me.chkAddProgressBars.Size = New System.Drawing.Size(112, 17)
        Me.chkAddProgressBars.TabIndex = 63
        Me.chkAddProgressBars.Text = "Add Progress bars"
        Me.chkAddProgressBars.UseVisualStyleBackColor = True
        '
        'GroupBox14
        '
        Me.GroupBox14.Controls.Add(Me.cboMilestoneTextField)
        Me.GroupBox14.Controls.Add(Me.Label44)
        Me.GroupBox14.Controls.Add(Me.chkUpdateText)
        Me.GroupBox14.Controls.Add(Me.cboSummaryTextField)
        Me.GroupBox14.Controls.Add(Me.Label43)
        Me.GroupBox14.Controls.Add(Me.Label42)
        Me.GroupBox14.Controls.Add(Me.cboTaskTextField)
        Me.GroupBox14.Location = New System.Drawing.Point(7, 149)
        Me.GroupBox14.Name = "GroupBox14"
        Me.GroupBox14.Size = New System.Drawing.Size(251, 147)
        Me.GroupBox14.TabIndex = 30
        Me.GroupBox14.TabStop = False
        Me.GroupBox14.Text = "Fields Used for Text Displayed on Shapes"
        '
        'cboMilestoneTextField
        '
        Me.cboMilestoneTextField.Enabled = False
        Me.cboMilestoneTextField.FormattingEnabled = True
        Me.cboMilestoneTextField.Location = New System.Drawing.Point(145, 112)
        Me.cboMilestoneTextField.Name = "cboMilestoneTextField"
        Me.cboMilestoneTextField.Size = New System.Drawing.Size(97, 21)
        Me.cboMilestoneTextField.TabIndex = 5
        '
        'Label44
        '
        Me.Label44.AutoSize = True
        Me.Label44.Location = New System.Drawing.Point(12, 115)
        Me.Label44.Name = "Label44"
        Me.Label44.Size = New System.Drawing.Size(75, 13)
        Me.Label44.TabIndex = 4
        Me.Label44.Text = "Milestone text:"
        '
        'cboSummaryTextField
        '
        Me.cboSummaryTextField.Enabled = False
        Me.cboSummaryTextField.FormattingEnabled = True
        Me.cboSummaryTextField.Location = New System.Drawing.Point(145, 82)
        Me.cboSummaryTextField.Name = "cboSummaryTextField"
        Me.cboSummaryTextField.Size = New System.Drawing.Size(97, 21)
        Me.cboSummaryTextField.TabIndex = 3
        '
        'Label43
        '
        Me.Label43.AutoSize = True
        Me.Label43.Location = New System.Drawing.Point(12, 85)
        Me.Label43.Name = "Label43"
        Me.Label43.Size = New System.Drawing.Size(73, 13)
        Me.Label43.TabIndex = 2
        Me.Label43.Text = "Summary text:"
        '
        'Label42
        '
        Me.Label42.AutoSize = True
        Me.Label42.Location = New System.Drawing.Point(12, 55)
        Me.Label42.Name = "Label42"
        Me.Label42.Size = New System.Drawing.Size(54, 13)
        Me.Label42.TabIndex = 1
        Me.Label42.Text = "Task text:"
        '
        'cboTaskTextField
        '
        Me.cboTaskTextField.Enabled = False
        Me.cboTaskTextField.FormattingEnabled = True
        Me.cboTaskTextField.Location = New System.Drawing.Point(145, 52)
        Me.cboTaskTextField.Name = "cboTaskTextField"
        Me.cboTaskTextField.Size = New System.Drawing.Size(97, 21)
        Me.cboTaskTextField.TabIndex = 0
        '
        'chkUpdateTaskType
        '
        Me.chkUpdateTaskType.AutoSize = True
        Me.chkUpdateTaskType.Location = New System.Drawing.Point(15, 25)
        Me.chkUpdateTaskType.Margin = New System.Windows.Forms.Padding(2)
        Me.chkUpdateTaskType.Name = "chkUpdateTaskType"
        Me.chkUpdateTaskType.Size = New System.Drawing.Size(112, 17)
        Me.chkUpdateTaskType.TabIndex = 34
        Me.chkUpdateTaskType.Text = "Update task types"
        Me.chkUpdateTaskType.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(12, 55)
        Me.Label6.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(127, 13)
        Me.Label6.TabIndex = 32
        Me.Label6.Text = "Task types are coded by:"
        '
        'cboTaskTypeCodeField
        '
        Me.cboTaskTypeCodeField.DropDownWidth = 150
        Me.cboTaskTypeCodeField.Enabled = False
        Me.cboTaskTypeCodeField.FormattingEnabled = True
        Me.cboTaskTypeCodeField.Location = New System.Drawing.Point(145, 53)
        Me.cboTaskTypeCodeField.Margin = New System.Windows.Forms.Padding(2)
        Me.cboTaskTypeCodeField.Name = "cboTaskTypeCodeField"
        Me.cboTaskTypeCodeField.Size = New System.Drawing.Size(97, 21)
        Me.cboTaskTypeCodeField.TabIndex = 33
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.chkMatchLegendStyles)
        Me.GroupBox1.Controls.Add(Me.chkAddLegends)
        Me.GroupBox1.Controls.Add(Me.chkUpdateTaskType)
        Me.GroupBox1.Controls.Add(Me.cboTaskTypeCodeField)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Location = New System.Drawing.Point(7, 4)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox1.Size = New System.Drawing.Size(251, 140)
        Me.GroupBox1.TabIndex = 35
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Basic"
        '
        'chkMatchLegendStyles
        '
        Me.chkMatchLegendStyles.AutoSize = True
        Me.chkMatchLegendStyles.Location = New System.Drawing.Point(15, 115)
        Me.chkMatchLegendStyles.Name = "chkMatchLegendStyles"
        Me.chkMatchLegendStyles.Size = New System.Drawing.Size(171, 17)
        Me.chkMatchLegendStyles.TabIndex = 36
        Me.chkMatchLegendStyles.Text = "Match legend styles on update"
        Me.chkMatchLegendStyles.UseVisualStyleBackColor = True
        '
        'chkAddLegends
        '
        Me.chkAddLegends.AutoSize = True
        Me.chkAddLegends.Location = New System.Drawing.Point(15, 85)
        Me.chkAddLegends.Name = "chkAddLegends"
        Me.chkAddLegends.Size = New System.Drawing.Size(219, 17)
        Me.chkAddLegends.TabIndex = 35
        Me.chkAddLegends.Text = "Add task type legends if they do not exist"
        Me.chkAddLegends.UseVisualStyleBackColor = True
        '
        'btnAccept
        '
        Me.btnAccept.Location = New System.Drawing.Point(9, 305)
        Me.btnAccept.Margin = New System.Windows.Forms.Padding(2)
        Me.btnAccept.Name = "btnAccept"
        Me.btnAccept.Size = New System.Drawing.Size(85, 25)
        Me.btnAccept.TabIndex = 36
        Me.btnAccept.Text = "Accept"
        Me.btnAccept.UseVisualStyleBackColor = True
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(244, 24)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(31, 13)
        Me.Label10.TabIndex = 84
        Me.Label10.Text = "Text:"
        '
        'txtBaselineRefTaskText
        '
        Me.txtBaselineRefTaskText.Enabled = False
        Me.txtBaselineRefTaskText.Location = New System.Drawing.Point(278, 20)
        Me.txtBaselineRefTaskText.Name = "txtBaselineRefTaskText"
        Me.txtBaselineRefTaskText.Size = New System.Drawing.Size(115, 20)
        Me.txtBaselineRefTaskText.TabIndex = 83
        '
        'chkAddBaselineRefTasks
        '
        Me.chkAddBaselineRefTasks.AutoSize = True
        Me.chkAddBaselineRefTasks.Location = New System.Drawing.Point(15, 25)
        Me.chkAddBaselineRefTasks.Name = "chkAddBaselineRefTasks"
        Me.chkAddBaselineRefTasks.Size = New System.Drawing.Size(173, 17)
        Me.chkAddBaselineRefTasks.TabIndex = 82
        Me.chkAddBaselineRefTasks.Text = "Add Baseline Reference Tasks"
        Me.chkAddBaselineRefTasks.UseVisualStyleBackColor = True
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(217, 76)
        Me.Label18.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(55, 13)
        Me.Label18.TabIndex = 81
        Me.Label18.Text = "Date field:"
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(242, 101)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(31, 13)
        Me.Label19.TabIndex = 80
        Me.Label19.Text = "Text:"
        '
        'txtOtherRefMSText
        '
        Me.txtOtherRefMSText.Enabled = False
        Me.txtOtherRefMSText.Location = New System.Drawing.Point(277, 98)
        Me.txtOtherRefMSText.Name = "txtOtherRefMSText"
        Me.txtOtherRefMSText.Size = New System.Drawing.Size(115, 20)
        Me.txtOtherRefMSText.TabIndex = 79
        '
        'cboOtherRefMSDateField
        '
        Me.cboOtherRefMSDateField.Enabled = False
        Me.cboOtherRefMSDateField.FormattingEnabled = True
        Me.cboOtherRefMSDateField.Location = New System.Drawing.Point(277, 73)
        Me.cboOtherRefMSDateField.Name = "cboOtherRefMSDateField"
        Me.cboOtherRefMSDateField.Size = New System.Drawing.Size(115, 21)
        Me.cboOtherRefMSDateField.TabIndex = 78
        '
        'chkAddOtherRefMSs
        '
        Me.chkAddOtherRefMSs.AutoSize = True
        Me.chkAddOtherRefMSs.Location = New System.Drawing.Point(15, 75)
        Me.chkAddOtherRefMSs.Name = "chkAddOtherRefMSs"
        Me.chkAddOtherRefMSs.Size = New System.Drawing.Size(180, 17)
        Me.chkAddOtherRefMSs.TabIndex = 77
        Me.chkAddOtherRefMSs.Text = "Add Other Reference Milestones"
        Me.chkAddOtherRefMSs.UseVisualStyleBackColor = True
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(241, 51)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(31, 13)
        Me.Label17.TabIndex = 76
        Me.Label17.Text = "Text:"
        '
        'txtDeadlineRefMSText
        '
        Me.txtDeadlineRefMSText.Enabled = False
        Me.txtDeadlineRefMSText.Location = New System.Drawing.Point(277, 48)
        Me.txtDeadlineRefMSText.Name = "txtDeadlineRefMSText"
        Me.txtDeadlineRefMSText.Size = New System.Drawing.Size(115, 20)
        Me.txtDeadlineRefMSText.TabIndex = 75
        '
        'chkAddDeadlineRefMSs
        '
        Me.chkAddDeadlineRefMSs.AutoSize = True
        Me.chkAddDeadlineRefMSs.Location = New System.Drawing.Point(15, 50)
        Me.chkAddDeadlineRefMSs.Name = "chkAddDeadlineRefMSs"
        Me.chkAddDeadlineRefMSs.Size = New System.Drawing.Size(196, 17)
        Me.chkAddDeadlineRefMSs.TabIndex = 74
        Me.chkAddDeadlineRefMSs.Text = "Add Deadline Reference Milestones"
        Me.chkAddDeadlineRefMSs.UseVisualStyleBackColor = True
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(182, 51)
        Me.Label13.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(91, 13)
        Me.Label13.TabIndex = 72
        Me.Label13.Text = "Start/Finish fields:"
        '
        'Label46
        '
        Me.Label46.AutoSize = True
        Me.Label46.Location = New System.Drawing.Point(242, 26)
        Me.Label46.Name = "Label46"
        Me.Label46.Size = New System.Drawing.Size(31, 13)
        Me.Label46.TabIndex = 71
        Me.Label46.Text = "Text:"
        '
        'txtBaselineRefMSText
        '
        Me.txtBaselineRefMSText.Enabled = False
        Me.txtBaselineRefMSText.Location = New System.Drawing.Point(277, 23)
        Me.txtBaselineRefMSText.Name = "txtBaselineRefMSText"
        Me.txtBaselineRefMSText.Size = New System.Drawing.Size(115, 20)
        Me.txtBaselineRefMSText.TabIndex = 70
        '
        'Label45
        '
        Me.Label45.AutoSize = True
        Me.Label45.Location = New System.Drawing.Point(244, 76)
        Me.Label45.Name = "Label45"
        Me.Label45.Size = New System.Drawing.Size(31, 13)
        Me.Label45.TabIndex = 69
        Me.Label45.Text = "Text:"
        '
        'txtOtherRefTaskText
        '
        Me.txtOtherRefTaskText.Enabled = False
        Me.txtOtherRefTaskText.Location = New System.Drawing.Point(278, 73)
        Me.txtOtherRefTaskText.Name = "txtOtherRefTaskText"
        Me.txtOtherRefTaskText.Size = New System.Drawing.Size(115, 20)
        Me.txtOtherRefTaskText.TabIndex = 68
        '
        'chkAddBaselineRefMSs
        '
        Me.chkAddBaselineRefMSs.AutoSize = True
        Me.chkAddBaselineRefMSs.Location = New System.Drawing.Point(15, 25)
        Me.chkAddBaselineRefMSs.Name = "chkAddBaselineRefMSs"
        Me.chkAddBaselineRefMSs.Size = New System.Drawing.Size(194, 17)
        Me.chkAddBaselineRefMSs.TabIndex = 67
        Me.chkAddBaselineRefMSs.Text = "Add Baseline Reference Milestones"
        Me.chkAddBaselineRefMSs.UseVisualStyleBackColor = True
        '
        'cboRefTaskStartFinishFields
        '
        Me.cboRefTaskStartFinishFields.DropDownWidth = 170
        Me.cboRefTaskStartFinishFields.Enabled = False
        Me.cboRefTaskStartFinishFields.FormattingEnabled = True
        Me.cboRefTaskStartFinishFields.Location = New System.Drawing.Point(278, 48)
        Me.cboRefTaskStartFinishFields.Name = "cboRefTaskStartFinishFields"
        Me.cboRefTaskStartFinishFields.Size = New System.Drawing.Size(115, 21)
        Me.cboRefTaskStartFinishFields.TabIndex = 66
        '
        'chkAddOtherRefTasks
        '
        Me.chkAddOtherRefTasks.AutoSize = True
        Me.chkAddOtherRefTasks.Location = New System.Drawing.Point(15, 50)
        Me.chkAddOtherRefTasks.Name = "chkAddOtherRefTasks"
        Me.chkAddOtherRefTasks.Size = New System.Drawing.Size(159, 17)
        Me.chkAddOtherRefTasks.TabIndex = 65
        Me.chkAddOtherRefTasks.Text = "Add Other Reference Tasks"
        Me.chkAddOtherRefTasks.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label10)
        Me.GroupBox2.Controls.Add(Me.chkAddBaselineRefTasks)
        Me.GroupBox2.Controls.Add(Me.txtBaselineRefTaskText)
        Me.GroupBox2.Controls.Add(Me.chkAddOtherRefTasks)
        Me.GroupBox2.Controls.Add(Me.cboRefTaskStartFinishFields)
        Me.GroupBox2.Controls.Add(Me.txtOtherRefTaskText)
        Me.GroupBox2.Controls.Add(Me.Label45)
        Me.GroupBox2.Controls.Add(Me.Label13)
        Me.GroupBox2.Location = New System.Drawing.Point(293, 65)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(400, 105)
        Me.GroupBox2.TabIndex = 37
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Reference Tasks"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.chkAddBaselineRefMSs)
        Me.GroupBox3.Controls.Add(Me.Label18)
        Me.GroupBox3.Controls.Add(Me.txtBaselineRefMSText)
        Me.GroupBox3.Controls.Add(Me.Label19)
        Me.GroupBox3.Controls.Add(Me.Label46)
        Me.GroupBox3.Controls.Add(Me.txtOtherRefMSText)
        Me.GroupBox3.Controls.Add(Me.chkAddDeadlineRefMSs)
        Me.GroupBox3.Controls.Add(Me.cboOtherRefMSDateField)
        Me.GroupBox3.Controls.Add(Me.txtDeadlineRefMSText)
        Me.GroupBox3.Controls.Add(Me.chkAddOtherRefMSs)
        Me.GroupBox3.Controls.Add(Me.Label17)
        Me.GroupBox3.Location = New System.Drawing.Point(293, 176)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(400, 124)
        Me.GroupBox3.TabIndex = 37
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Reference Milestones"
        '
        'Panel1
        '
        Me.Panel1.AutoScroll = True
        Me.Panel1.Controls.Add(Me.GroupBox4)
        Me.Panel1.Controls.Add(Me.GroupBox1)
        Me.Panel1.Controls.Add(Me.GroupBox14)
        Me.Panel1.Location = New System.Drawing.Point(3, 4)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(281, 300)
        Me.Panel1.TabIndex = 38
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.cboMilestoneDateField)
        Me.GroupBox4.Controls.Add(Me.Label1)
        Me.GroupBox4.Controls.Add(Me.chkUpdateDateFields)
        Me.GroupBox4.Controls.Add(Me.cboSummaryDateFields)
        Me.GroupBox4.Controls.Add(Me.Label2)
        Me.GroupBox4.Controls.Add(Me.Label3)
        Me.GroupBox4.Controls.Add(Me.cboTaskDateFields)
        Me.GroupBox4.Location = New System.Drawing.Point(7, 302)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(251, 147)
        Me.GroupBox4.TabIndex = 31
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Date fields used for shape start and finish"
        '
        'cboMilestoneDateField
        '
        Me.cboMilestoneDateField.DropDownWidth = 170
        Me.cboMilestoneDateField.Enabled = False
        Me.cboMilestoneDateField.FormattingEnabled = True
        Me.cboMilestoneDateField.Location = New System.Drawing.Point(145, 112)
        Me.cboMilestoneDateField.Name = "cboMilestoneDateField"
        Me.cboMilestoneDateField.Size = New System.Drawing.Size(97, 21)
        Me.cboMilestoneDateField.TabIndex = 5
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 115)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(106, 13)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Milestone date fields:"
        '
        'chkUpdateDateFields
        '
        Me.chkUpdateDateFields.AutoSize = True
        Me.chkUpdateDateFields.Location = New System.Drawing.Point(15, 25)
        Me.chkUpdateDateFields.Margin = New System.Windows.Forms.Padding(2)
        Me.chkUpdateDateFields.Name = "chkUpdateDateFields"
        Me.chkUpdateDateFields.Size = New System.Drawing.Size(144, 17)
        Me.chkUpdateDateFields.TabIndex = 16
        Me.chkUpdateDateFields.Text = "Update shape date fields"
        Me.chkUpdateDateFields.UseVisualStyleBackColor = True
        '
        'cboSummaryDateFields
        '
        Me.cboSummaryDateFields.DropDownWidth = 170
        Me.cboSummaryDateFields.Enabled = False
        Me.cboSummaryDateFields.FormattingEnabled = True
        Me.cboSummaryDateFields.Location = New System.Drawing.Point(145, 82)
        Me.cboSummaryDateFields.Name = "cboSummaryDateFields"
        Me.cboSummaryDateFields.Size = New System.Drawing.Size(97, 21)
        Me.cboSummaryDateFields.TabIndex = 3
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 85)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(104, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Summary date fields:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 55)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(85, 13)
        Me.Label3.TabIndex = 1
        Me.Label3.Text = "Task date fields:"
        '
        'cboTaskDateFields
        '
        Me.cboTaskDateFields.DropDownWidth = 170
        Me.cboTaskDateFields.Enabled = False
        Me.cboTaskDateFields.FormattingEnabled = True
        Me.cboTaskDateFields.Location = New System.Drawing.Point(145, 52)
        Me.cboTaskDateFields.Name = "cboTaskDateFields"
        Me.cboTaskDateFields.Size = New System.Drawing.Size(97, 21)
        Me.cboTaskDateFields.TabIndex = 0
        '
        'frmAdvancedMSPUpdateOptions
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(699, 336)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.btnAccept)
        Me.Controls.Add(Me.GroupBox15)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAdvancedMSPUpdateOptions"
        Me.Text = "Advanced Microsoft Project Update Options"
        Me.GroupBox15.ResumeLayout(False)
        Me.GroupBox15.PerformLayout()
        Me.GroupBox14.ResumeLayout(False)
        Me.GroupBox14.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents chkUpdateText As CheckBox
    Friend WithEvents GroupBox15 As GroupBox
    Friend WithEvents GroupBox14 As GroupBox
    Friend WithEvents cboMilestoneTextField As ComboBox
    Friend WithEvents Label44 As Label
    Friend WithEvents cboSummaryTextField As ComboBox
    Friend WithEvents Label43 As Label
    Friend WithEvents Label42 As Label
    Friend WithEvents cboTaskTextField As ComboBox
    Friend WithEvents chkUpdateTaskType As CheckBox
    Friend WithEvents Label6 As Label
    Friend WithEvents cboTaskTypeCodeField As ComboBox
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents btnAccept As Button
    Friend WithEvents chkMatchLegendStyles As CheckBox
    Friend WithEvents chkAddLegends As CheckBox
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents chkAddBaselineRefMSs As CheckBox
    Friend WithEvents Label18 As Label
    Friend WithEvents txtBaselineRefMSText As TextBox
    Friend WithEvents Label19 As Label
    Friend WithEvents Label46 As Label
    Friend WithEvents txtOtherRefMSText As TextBox
    Friend WithEvents chkAddDeadlineRefMSs As CheckBox
    Friend WithEvents cboOtherRefMSDateField As ComboBox
    Friend WithEvents txtDeadlineRefMSText As TextBox
    Friend WithEvents chkAddOtherRefMSs As CheckBox
    Friend WithEvents Label17 As Label
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents Label10 As Label
    Friend WithEvents chkAddBaselineRefTasks As CheckBox
    Friend WithEvents txtBaselineRefTaskText As TextBox
    Friend WithEvents chkAddOtherRefTasks As CheckBox
    Friend WithEvents cboRefTaskStartFinishFields As ComboBox
    Friend WithEvents txtOtherRefTaskText As TextBox
    Friend WithEvents Label45 As Label
    Friend WithEvents Label13 As Label
    Friend WithEvents Label14 As Label
    Friend WithEvents cboPctCompleteField As ComboBox
    Friend WithEvents chkAddProgressBars As CheckBox
    Friend WithEvents Panel1 As Panel
    Friend WithEvents GroupBox4 As GroupBox
    Friend WithEvents cboMilestoneDateField As ComboBox
    Friend WithEvents Label1 As Label
    Friend WithEvents chkUpdateDateFields As CheckBox
    Friend WithEvents cboSummaryDateFields As ComboBox
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents cboTaskDateFields As ComboBox
End Class

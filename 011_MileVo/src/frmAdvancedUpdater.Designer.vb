<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAdvancedUpdater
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAdvancedUpdater))
        Me.panelTaskDetails = New System.Windows.Forms.Panel()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnUpdateTaskShapes = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cboMSPFilePath = New System.Windows.Forms.ComboBox()
        Me.lblMSProjectFile = New System.Windows.Forms.Label()
        Me.btnBrowse = New System.Windows.Forms.Button()
        Me.btnShowAdvancedMSPUpdateOptions = New System.Windows.Forms.Button()
        Me.chkReadMSP = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'panelTaskDetails
        '
        Me.panelTaskDetails.AutoScroll = True
        Me.panelTaskDetails.Location = New System.Drawing.Point(12, 22)
        Me.panelTaskDetails.Name = "panelTaskDetails"
        Me.panelTaskDetails.Size = New System.Drawing.Size(599, 176)
        Me.panelTaskDetails.TabIndex = 0
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(451, 4)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(60, 13)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "Finish Date"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(317, 4)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(55, 13)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Start Date"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(15, 4)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(62, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Task Name"
        '
        'btnUpdateTaskShapes
        '
        Me.btnUpdateTaskShapes.Location = New System.Drawing.Point(12, 249)
        Me.btnUpdateTaskShapes.Name = "btnUpdateTaskShapes"
        Me.btnUpdateTaskShapes.Size = New System.Drawing.Size(472, 38)
        Me.btnUpdateTaskShapes.TabIndex = 1
        Me.btnUpdateTaskShapes.Text = "Update Task Shapes"
        Me.btnUpdateTaskShapes.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(217, 4)
        Me.Label2.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(92, 13)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "MSP Linked UIDs"
        '
        'cboMSPFilePath
        '
        Me.cboMSPFilePath.FormattingEnabled = True
        Me.cboMSPFilePath.Location = New System.Drawing.Point(192, 225)
        Me.cboMSPFilePath.Margin = New System.Windows.Forms.Padding(2)
        Me.cboMSPFilePath.Name = "cboMSPFilePath"
        Me.cboMSPFilePath.Size = New System.Drawing.Size(230, 21)
        Me.cboMSPFilePath.TabIndex = 5
        '
        'lblMSProjectFile
        '
        Me.lblMSProjectFile.AutoSize = True
        Me.lblMSProjectFile.Location = New System.Drawing.Point(15, 228)
        Me.lblMSProjectFile.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblMSProjectFile.Name = "lblMSProjectFile"
        Me.lblMSProjectFile.Size = New System.Drawing.Size(155, 13)
        Me.lblMSProjectFile.TabIndex = 6
        Me.lblMSProjectFile.Text = "MS Project file used for update:"
        '
        'btnBrowse
        '
        Me.btnBrowse.Location = New System.Drawing.Point(426, 225)
        Me.btnBrowse.Margin = New System.Windows.Forms.Padding(2)
        Me.btnBrowse.Name = "btnBrowse"
        Me.btnBrowse.Size = New System.Drawing.Size(58, 21)
        Me.btnBrowse.TabIndex = 7
        Me.btnBrowse.Text = "Browse..."
        Me.btnBrowse.UseVisualStyleBackColor = True
        '
        'btnShowAdvancedMSPUpdateOptions
        '
        Me.btnShowAdvancedMSPUpdateOptions.Location = New System.Drawing.Point(489, 226)
        Me.btnShowAdvancedMSPUpdateOptions.Margin = New System.Windows.Forms.Padding(2)
        Me.btnShowAdvancedMSPUpdateOptions.Name = "btnShowAdvancedMSPUpdateOptions"
        Me.btnShowAdvancedMSPUpdateOptions.Size = New System.Drawing.Size(122, 61)
        Me.btnShowAdvancedMSPUpdateOptions.TabIndex = 8
        Me.btnShowAdvancedMSPUpdateOptions.Text = "Advanced Microsoft Project Update Options"
        Me.btnShowAdvancedMSPUpdateOptions.UseVisualStyleBackColor = True
        '
        'chkReadMSP
        '
        Me.chkReadMSP.AutoSize = True
        Me.chkReadMSP.Checked = True
        Me.chkReadMSP.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkReadMSP.Location = New System.Drawing.Point(17, 203)
        Me.chkReadMSP.Name = "chkReadMSP"
        Me.chkReadMSP.Size = New System.Drawing.Size(306, 17)
        Me.chkReadMSP.TabIndex = 9
        Me.chkReadMSP.Text = "Read data from Microsoft Project when update is performed"
        Me.chkReadMSP.UseVisualStyleBackColor = True
        '
        'frmAdvancedUpdater
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(620, 295)
        Me.Controls.Add(Me.chkReadMSP)
        Me.Controls.Add(Me.btnShowAdvancedMSPUpdateOptions)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.btnUpdateTaskShapes)
        Me.Controls.Add(Me.lblMSProjectFile)
        Me.Controls.Add(Me.btnBrowse)
        Me.Controls.Add(Me.panelTaskDetails)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.cboMSPFilePath)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label3)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAdvancedUpdater"
        Me.Text = "Update Shape Dates"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label4 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents btnUpdateTaskShapes As Button
    Friend WithEvents Label2 As Label
    Friend WithEvents lblMSProjectFile As Label
    Friend WithEvents btnBrowse As Button
    Friend WithEvents btnShowAdvancedMSPUpdateOptions As Button
    Public WithEvents panelTaskDetails As Panel
    Public WithEvents cboMSPFilePath As ComboBox
    Friend WithEvents chkReadMSP As CheckBox
End Class

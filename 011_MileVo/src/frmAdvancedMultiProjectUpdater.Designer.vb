<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAdvancedMultiProjectUpdater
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAdvancedMultiProjectUpdater))
        Me.Label2 = New System.Windows.Forms.Label()
        Me.panelTaskDetails = New System.Windows.Forms.Panel()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.btnUpdateDates = New System.Windows.Forms.Button()
        Me.btnClearAll = New System.Windows.Forms.Button()
        Me.btnBrowse = New System.Windows.Forms.Button()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.lstProjectFiles = New System.Windows.Forms.ListBox()
        Me.btnShowAdvancedMSPUpdateOptions = New System.Windows.Forms.Button()
        Me.chkReadMSP = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(292, 4)
        Me.Label2.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(92, 13)
        Me.Label2.TabIndex = 9
        Me.Label2.Text = "MSP Linked UIDs"
        '
        'panelTaskDetails
        '
        Me.panelTaskDetails.AutoScroll = True
        Me.panelTaskDetails.Location = New System.Drawing.Point(12, 22)
        Me.panelTaskDetails.Name = "panelTaskDetails"
        Me.panelTaskDetails.Size = New System.Drawing.Size(670, 175)
        Me.panelTaskDetails.TabIndex = 5
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(526, 4)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(60, 13)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "Finish Date"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(15, 4)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(62, 13)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "Task Name"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(392, 4)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(55, 13)
        Me.Label3.TabIndex = 7
        Me.Label3.Text = "Start Date"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(216, 4)
        Me.Label5.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(75, 13)
        Me.Label5.TabIndex = 10
        Me.Label5.Text = "MSP Category"
        '
        'btnUpdateDates
        '
        Me.btnUpdateDates.Location = New System.Drawing.Point(12, 317)
        Me.btnUpdateDates.Name = "btnUpdateDates"
        Me.btnUpdateDates.Size = New System.Drawing.Size(505, 37)
        Me.btnUpdateDates.TabIndex = 15
        Me.btnUpdateDates.Text = "Update Dates"
        Me.btnUpdateDates.UseVisualStyleBackColor = True
        '
        'btnClearAll
        '
        Me.btnClearAll.Location = New System.Drawing.Point(13, 284)
        Me.btnClearAll.Name = "btnClearAll"
        Me.btnClearAll.Size = New System.Drawing.Size(201, 27)
        Me.btnClearAll.TabIndex = 14
        Me.btnClearAll.Text = "Clear Entire List"
        Me.btnClearAll.UseVisualStyleBackColor = True
        '
        'btnBrowse
        '
        Me.btnBrowse.Location = New System.Drawing.Point(13, 251)
        Me.btnBrowse.Name = "btnBrowse"
        Me.btnBrowse.Size = New System.Drawing.Size(201, 27)
        Me.btnBrowse.TabIndex = 13
        Me.btnBrowse.Text = "Browse for Project Files"
        Me.btnBrowse.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(15, 229)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(199, 13)
        Me.Label6.TabIndex = 12
        Me.Label6.Text = "Project files that will be used for updates:"
        '
        'lstProjectFiles
        '
        Me.lstProjectFiles.FormattingEnabled = True
        Me.lstProjectFiles.HorizontalScrollbar = True
        Me.lstProjectFiles.Location = New System.Drawing.Point(230, 229)
        Me.lstProjectFiles.Name = "lstProjectFiles"
        Me.lstProjectFiles.Size = New System.Drawing.Size(452, 82)
        Me.lstProjectFiles.TabIndex = 11
        '
        'btnShowAdvancedMSPUpdateOptions
        '
        Me.btnShowAdvancedMSPUpdateOptions.Location = New System.Drawing.Point(522, 317)
        Me.btnShowAdvancedMSPUpdateOptions.Margin = New System.Windows.Forms.Padding(2)
        Me.btnShowAdvancedMSPUpdateOptions.Name = "btnShowAdvancedMSPUpdateOptions"
        Me.btnShowAdvancedMSPUpdateOptions.Size = New System.Drawing.Size(160, 37)
        Me.btnShowAdvancedMSPUpdateOptions.TabIndex = 16
        Me.btnShowAdvancedMSPUpdateOptions.Text = "Advanced Microsoft Project Update Options"
        Me.btnShowAdvancedMSPUpdateOptions.UseVisualStyleBackColor = True
        '
        'chkReadMSP
        '
        Me.chkReadMSP.AutoSize = True
        Me.chkReadMSP.Checked = True
        Me.chkReadMSP.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkReadMSP.Location = New System.Drawing.Point(18, 203)
        Me.chkReadMSP.Name = "chkReadMSP"
        Me.chkReadMSP.Size = New System.Drawing.Size(327, 17)
        Me.chkReadMSP.TabIndex = 17
        Me.chkReadMSP.Text = "Read data from Microsoft Project files when update is performed"
        Me.chkReadMSP.UseVisualStyleBackColor = True
        '
        'frmAdvancedMultiProjectUpdater
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(691, 364)
        Me.Controls.Add(Me.chkReadMSP)
        Me.Controls.Add(Me.btnShowAdvancedMSPUpdateOptions)
        Me.Controls.Add(Me.btnUpdateDates)
        Me.Controls.Add(Me.btnClearAll)
        Me.Controls.Add(Me.btnBrowse)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.lstProjectFiles)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.panelTaskDetails)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label3)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmAdvancedMultiProjectUpdater"
        Me.Text = "Update Shape Dates from Multiple Projects"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label2 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents btnUpdateDates As Button
    Friend WithEvents btnClearAll As Button
    Friend WithEvents btnBrowse As Button
    Friend WithEvents Label6 As Label
    Friend WithEvents btnShowAdvancedMSPUpdateOptions As Button
    Public WithEvents panelTaskDetails As Panel
    Public WithEvents lstProjectFiles As ListBox
    Friend WithEvents chkReadMSP As CheckBox
End Class

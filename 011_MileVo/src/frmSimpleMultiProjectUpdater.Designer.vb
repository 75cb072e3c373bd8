<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSimpleMultiProjectUpdater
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSimpleMultiProjectUpdater))
        Me.lstProjectFiles = New System.Windows.Forms.ListBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnBrowse = New System.Windows.Forms.Button()
        Me.btnClearAll = New System.Windows.Forms.Button()
        Me.btnUpdateDates = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lstProjectFiles
        '
        Me.lstProjectFiles.FormattingEnabled = True
        Me.lstProjectFiles.HorizontalScrollbar = True
        Me.lstProjectFiles.Location = New System.Drawing.Point(12, 30)
        Me.lstProjectFiles.Name = "lstProjectFiles"
        Me.lstProjectFiles.Size = New System.Drawing.Size(492, 186)
        Me.lstProjectFiles.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(11, 10)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(183, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Projects that will be used for updates:"
        '
        'btnBrowse
        '
        Me.btnBrowse.Location = New System.Drawing.Point(12, 222)
        Me.btnBrowse.Name = "btnBrowse"
        Me.btnBrowse.Size = New System.Drawing.Size(335, 23)
        Me.btnBrowse.TabIndex = 2
        Me.btnBrowse.Text = "Browse for Project File"
        Me.btnBrowse.UseVisualStyleBackColor = True
        '
        'btnClearAll
        '
        Me.btnClearAll.Location = New System.Drawing.Point(353, 222)
        Me.btnClearAll.Name = "btnClearAll"
        Me.btnClearAll.Size = New System.Drawing.Size(151, 23)
        Me.btnClearAll.TabIndex = 4
        Me.btnClearAll.Text = "Clear Entire List"
        Me.btnClearAll.UseVisualStyleBackColor = True
        '
        'btnUpdateDates
        '
        Me.btnUpdateDates.Location = New System.Drawing.Point(12, 251)
        Me.btnUpdateDates.Name = "btnUpdateDates"
        Me.btnUpdateDates.Size = New System.Drawing.Size(492, 37)
        Me.btnUpdateDates.TabIndex = 5
        Me.btnUpdateDates.Text = "Update Dates"
        Me.btnUpdateDates.UseVisualStyleBackColor = True
        '
        'frmSimpleMultiProjectUpdater
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(517, 299)
        Me.Controls.Add(Me.btnUpdateDates)
        Me.Controls.Add(Me.btnClearAll)
        Me.Controls.Add(Me.btnBrowse)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lstProjectFiles)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSimpleMultiProjectUpdater"
        Me.Text = "Select Project(s) to Use For Update"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents lstProjectFiles As System.Windows.Forms.ListBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnBrowse As System.Windows.Forms.Button
    Friend WithEvents btnClearAll As System.Windows.Forms.Button
    Friend WithEvents btnUpdateDates As System.Windows.Forms.Button
End Class

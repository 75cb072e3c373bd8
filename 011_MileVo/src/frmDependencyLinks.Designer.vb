<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDependencyLinks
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDependencyLinks))
        Me.lsvDependencies = New System.Windows.Forms.ListView()
        Me.fromTaskName = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.toTaskName = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.dependencyType = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.btnFindLinks = New System.Windows.Forms.Button()
        Me.btnMakeLinks = New System.Windows.Forms.Button()
        Me.btnDeleteSelectedLinks = New System.Windows.Forms.Button()
        Me.btnDeleteAllLinks = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.numLinkLineWidth = New System.Windows.Forms.NumericUpDown()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.btnBrowse = New System.Windows.Forms.Button()
        Me.cboMSPFilePath = New System.Windows.Forms.ComboBox()
        Me.ElementHost1 = New System.Windows.Forms.Integration.ElementHost()
        Me.cpLinkColor = New CyraVik.WPF.Extended.LanviZo()
        CType(Me.numLinkLineWidth, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lsvDependencies
        '
        Me.lsvDependencies.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lsvDependencies.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.fromTaskName, Me.toTaskName, Me.dependencyType})
        Me.lsvDependencies.FullRowSelect = True
        Me.lsvDependencies.GridLines = True
        Me.lsvDependencies.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.lsvDependencies.HideSelection = False
        Me.lsvDependencies.Location = New System.Drawing.Point(12, 24)
        Me.lsvDependencies.Name = "lsvDependencies"
        Me.lsvDependencies.Size = New System.Drawing.Size(538, 273)
        Me.lsvDependencies.TabIndex = 12
        Me.lsvDependencies.UseCompatibleStateImageBehavior = False
        Me.lsvDependencies.View = System.Windows.Forms.View.Details
        '
        'fromTaskName
        '
        Me.fromTaskName.Text = ""
        Me.fromTaskName.Width = 214
        '
        'toTaskName
        '
        Me.toTaskName.Text = ""
        Me.toTaskName.Width = 214
        '
        'dependencyType
        '
        Me.dependencyType.Width = 107
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(230, 8)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(85, 13)
        Me.Label4.TabIndex = 11
        Me.Label4.Text = "To Shape Name"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 8)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(95, 13)
        Me.Label3.TabIndex = 10
        Me.Label3.Text = "From Shape Name"
        '
        'btnFindLinks
        '
        Me.btnFindLinks.Location = New System.Drawing.Point(12, 341)
        Me.btnFindLinks.Name = "btnFindLinks"
        Me.btnFindLinks.Size = New System.Drawing.Size(235, 35)
        Me.btnFindLinks.TabIndex = 13
        Me.btnFindLinks.Text = "Find Links Between Shapes"
        Me.btnFindLinks.UseVisualStyleBackColor = True
        '
        'btnMakeLinks
        '
        Me.btnMakeLinks.Location = New System.Drawing.Point(253, 341)
        Me.btnMakeLinks.Name = "btnMakeLinks"
        Me.btnMakeLinks.Size = New System.Drawing.Size(123, 106)
        Me.btnMakeLinks.TabIndex = 14
        Me.btnMakeLinks.Text = "Make Selected Links"
        Me.btnMakeLinks.UseVisualStyleBackColor = True
        '
        'btnDeleteSelectedLinks
        '
        Me.btnDeleteSelectedLinks.Location = New System.Drawing.Point(382, 341)
        Me.btnDeleteSelectedLinks.Name = "btnDeleteSelectedLinks"
        Me.btnDeleteSelectedLinks.Size = New System.Drawing.Size(168, 49)
        Me.btnDeleteSelectedLinks.TabIndex = 15
        Me.btnDeleteSelectedLinks.Text = "Delete Selected Links"
        Me.btnDeleteSelectedLinks.UseVisualStyleBackColor = True
        '
        'btnDeleteAllLinks
        '
        Me.btnDeleteAllLinks.Location = New System.Drawing.Point(382, 397)
        Me.btnDeleteAllLinks.Name = "btnDeleteAllLinks"
        Me.btnDeleteAllLinks.Size = New System.Drawing.Size(168, 49)
        Me.btnDeleteAllLinks.TabIndex = 16
        Me.btnDeleteAllLinks.Text = "Delete All Links"
        Me.btnDeleteAllLinks.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(443, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(95, 13)
        Me.Label1.TabIndex = 17
        Me.Label1.Text = "Dependency Type"
        '
        'numLinkLineWidth
        '
        Me.numLinkLineWidth.DecimalPlaces = 2
        Me.numLinkLineWidth.Increment = New Decimal(New Integer() {25, 0, 0, 131072})
        Me.numLinkLineWidth.Location = New System.Drawing.Point(162, 425)
        Me.numLinkLineWidth.Maximum = New Decimal(New Integer() {6, 0, 0, 0})
        Me.numLinkLineWidth.Minimum = New Decimal(New Integer() {25, 0, 0, 131072})
        Me.numLinkLineWidth.Name = "numLinkLineWidth"
        Me.numLinkLineWidth.Size = New System.Drawing.Size(85, 20)
        Me.numLinkLineWidth.TabIndex = 57
        Me.numLinkLineWidth.Value = New Decimal(New Integer() {15, 0, 0, 65536})
        '
        'Label38
        '
        Me.Label38.AutoSize = True
        Me.Label38.Location = New System.Drawing.Point(12, 427)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(124, 13)
        Me.Label38.TabIndex = 56
        Me.Label38.Text = "Dependency link weight:"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(12, 397)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(116, 13)
        Me.Label14.TabIndex = 53
        Me.Label14.Text = "Dependency link color:"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(12, 309)
        Me.Label5.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(177, 13)
        Me.Label5.TabIndex = 59
        Me.Label5.Text = "MS Project file used for finding links:"
        '
        'btnBrowse
        '
        Me.btnBrowse.Location = New System.Drawing.Point(492, 306)
        Me.btnBrowse.Margin = New System.Windows.Forms.Padding(2)
        Me.btnBrowse.Name = "btnBrowse"
        Me.btnBrowse.Size = New System.Drawing.Size(58, 21)
        Me.btnBrowse.TabIndex = 60
        Me.btnBrowse.Text = "Browse..."
        Me.btnBrowse.UseVisualStyleBackColor = True
        '
        'cboMSPFilePath
        '
        Me.cboMSPFilePath.FormattingEnabled = True
        Me.cboMSPFilePath.Location = New System.Drawing.Point(202, 306)
        Me.cboMSPFilePath.Margin = New System.Windows.Forms.Padding(2)
        Me.cboMSPFilePath.Name = "cboMSPFilePath"
        Me.cboMSPFilePath.Size = New System.Drawing.Size(286, 21)
        Me.cboMSPFilePath.TabIndex = 58
        '
        'ElementHost1
        '
        Me.ElementHost1.Location = New System.Drawing.Point(162, 393)
        Me.ElementHost1.Name = "ElementHost1"
        Me.ElementHost1.Size = New System.Drawing.Size(85, 23)
        Me.ElementHost1.TabIndex = 61
        Me.ElementHost1.Text = "ElementHost1"
        Me.ElementHost1.Child = Me.cpLinkColor
        '
        'frmDependencyLinks
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(562, 459)
        Me.Controls.Add(Me.ElementHost1)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.btnBrowse)
        Me.Controls.Add(Me.cboMSPFilePath)
        Me.Controls.Add(Me.numLinkLineWidth)
        Me.Controls.Add(Me.Label38)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnDeleteAllLinks)
        Me.Controls.Add(Me.btnDeleteSelectedLinks)
        Me.Controls.Add(Me.btnMakeLinks)
        Me.Controls.Add(Me.btnFindLinks)
        Me.Controls.Add(Me.lsvDependencies)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmDependencyLinks"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Dependency Links"
        CType(Me.numLinkLineWidth, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lsvDependencies As System.Windows.Forms.ListView
    Friend WithEvents fromTaskName As System.Windows.Forms.ColumnHeader
    Friend WithEvents toTaskName As System.Windows.Forms.ColumnHeader
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents btnFindLinks As System.Windows.Forms.Button
    Friend WithEvents btnMakeLinks As System.Windows.Forms.Button
    Friend WithEvents btnDeleteSelectedLinks As System.Windows.Forms.Button
    Friend WithEvents btnDeleteAllLinks As System.Windows.Forms.Button
    Friend WithEvents dependencyType As System.Windows.Forms.ColumnHeader
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents numLinkLineWidth As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label38 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents btnBrowse As System.Windows.Forms.Button
    Friend WithEvents cboMSPFilePath As System.Windows.Forms.ComboBox
    Friend WithEvents ElementHost1 As System.Windows.Forms.Integration.ElementHost
    Friend cpLinkColor As CyraVik.WPF.Extended.LanviZo
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmShapeTextTools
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmShapeTextTools))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.btnBottom = New System.Windows.Forms.Button()
        Me.btnTop = New System.Windows.Forms.Button()
        Me.btnRight = New System.Windows.Forms.Button()
        Me.btnCenter = New System.Windows.Forms.Button()
        Me.btnLeft = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.radMoveShape = New System.Windows.Forms.RadioButton()
        Me.radMoveText = New System.Windows.Forms.RadioButton()
        Me.cboMoveIncrement = New System.Windows.Forms.ComboBox()
        Me.cboDisplayOnly = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnFindShapes = New System.Windows.Forms.Button()
        Me.btnDeleteShapes = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.lsvTasks = New System.Windows.Forms.ListView()
        Me.taskName = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.taskType = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.btnBumpLeft = New System.Windows.Forms.Button()
        Me.btnBumpRight = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.btnBottom)
        Me.GroupBox1.Controls.Add(Me.btnTop)
        Me.GroupBox1.Controls.Add(Me.btnRight)
        Me.GroupBox1.Controls.Add(Me.btnCenter)
        Me.GroupBox1.Controls.Add(Me.btnLeft)
        Me.GroupBox1.Location = New System.Drawing.Point(13, 338)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(243, 100)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Align Text on Selected Items"
        '
        'btnBottom
        '
        Me.btnBottom.Location = New System.Drawing.Point(79, 65)
        Me.btnBottom.Name = "btnBottom"
        Me.btnBottom.Size = New System.Drawing.Size(75, 23)
        Me.btnBottom.TabIndex = 4
        Me.btnBottom.Text = "Bottom"
        Me.btnBottom.UseVisualStyleBackColor = True
        '
        'btnTop
        '
        Me.btnTop.Location = New System.Drawing.Point(79, 23)
        Me.btnTop.Name = "btnTop"
        Me.btnTop.Size = New System.Drawing.Size(75, 23)
        Me.btnTop.TabIndex = 3
        Me.btnTop.Text = "Top"
        Me.btnTop.UseVisualStyleBackColor = True
        '
        'btnRight
        '
        Me.btnRight.Location = New System.Drawing.Point(152, 44)
        Me.btnRight.Name = "btnRight"
        Me.btnRight.Size = New System.Drawing.Size(75, 23)
        Me.btnRight.TabIndex = 2
        Me.btnRight.Text = "Right"
        Me.btnRight.UseVisualStyleBackColor = True
        '
        'btnCenter
        '
        Me.btnCenter.Location = New System.Drawing.Point(79, 44)
        Me.btnCenter.Name = "btnCenter"
        Me.btnCenter.Size = New System.Drawing.Size(75, 23)
        Me.btnCenter.TabIndex = 1
        Me.btnCenter.Text = "Center"
        Me.btnCenter.UseVisualStyleBackColor = True
        '
        'btnLeft
        '
        Me.btnLeft.Location = New System.Drawing.Point(6, 44)
        Me.btnLeft.Name = "btnLeft"
        Me.btnLeft.Size = New System.Drawing.Size(75, 23)
        Me.btnLeft.TabIndex = 0
        Me.btnLeft.Text = "Left"
        Me.btnLeft.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Button2)
        Me.GroupBox2.Controls.Add(Me.btnBumpRight)
        Me.GroupBox2.Controls.Add(Me.Button1)
        Me.GroupBox2.Controls.Add(Me.btnBumpLeft)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.radMoveShape)
        Me.GroupBox2.Controls.Add(Me.radMoveText)
        Me.GroupBox2.Controls.Add(Me.cboMoveIncrement)
        Me.GroupBox2.Location = New System.Drawing.Point(262, 338)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(210, 100)
        Me.GroupBox2.TabIndex = 2
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Move Text on Selected Items"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Location = New System.Drawing.Point(113, 52)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(91, 15)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Move Increment"
        '
        'radMoveShape
        '
        Me.radMoveShape.AutoSize = True
        Me.radMoveShape.Location = New System.Drawing.Point(11, 71)
        Me.radMoveShape.Name = "radMoveShape"
        Me.radMoveShape.Size = New System.Drawing.Size(84, 17)
        Me.radMoveShape.TabIndex = 3
        Me.radMoveShape.Text = "Move shape"
        Me.radMoveShape.UseVisualStyleBackColor = True
        '
        'radMoveText
        '
        Me.radMoveText.AutoSize = True
        Me.radMoveText.Checked = True
        Me.radMoveText.Location = New System.Drawing.Point(11, 50)
        Me.radMoveText.Name = "radMoveText"
        Me.radMoveText.Size = New System.Drawing.Size(72, 17)
        Me.radMoveText.TabIndex = 2
        Me.radMoveText.TabStop = True
        Me.radMoveText.Text = "Move text"
        Me.radMoveText.UseVisualStyleBackColor = True
        '
        'cboMoveIncrement
        '
        Me.cboMoveIncrement.FormattingEnabled = True
        Me.cboMoveIncrement.Items.AddRange(New Object() {"Normal", "Coarse", "Fine", "So Fine"})
        Me.cboMoveIncrement.Location = New System.Drawing.Point(118, 67)
        Me.cboMoveIncrement.Name = "cboMoveIncrement"
        Me.cboMoveIncrement.Size = New System.Drawing.Size(71, 21)
        Me.cboMoveIncrement.TabIndex = 1
        Me.cboMoveIncrement.Text = "Normal"
        '
        'cboDisplayOnly
        '
        Me.cboDisplayOnly.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDisplayOnly.FormattingEnabled = True
        Me.cboDisplayOnly.Location = New System.Drawing.Point(81, 301)
        Me.cboDisplayOnly.Name = "cboDisplayOnly"
        Me.cboDisplayOnly.Size = New System.Drawing.Size(153, 21)
        Me.cboDisplayOnly.TabIndex = 3
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(9, 303)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(66, 13)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Display only:"
        '
        'btnFindShapes
        '
        Me.btnFindShapes.Location = New System.Drawing.Point(240, 301)
        Me.btnFindShapes.Name = "btnFindShapes"
        Me.btnFindShapes.Size = New System.Drawing.Size(108, 23)
        Me.btnFindShapes.TabIndex = 5
        Me.btnFindShapes.Text = "Find selected items"
        Me.btnFindShapes.UseVisualStyleBackColor = True
        '
        'btnDeleteShapes
        '
        Me.btnDeleteShapes.Location = New System.Drawing.Point(354, 301)
        Me.btnDeleteShapes.Name = "btnDeleteShapes"
        Me.btnDeleteShapes.Size = New System.Drawing.Size(118, 23)
        Me.btnDeleteShapes.TabIndex = 6
        Me.btnDeleteShapes.Text = "Delete selected items"
        Me.btnDeleteShapes.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 6)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(92, 13)
        Me.Label3.TabIndex = 7
        Me.Label3.Text = "Task shape name"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(245, 6)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(86, 13)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "Task shape type"
        '
        'lsvTasks
        '
        Me.lsvTasks.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lsvTasks.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.taskName, Me.taskType})
        Me.lsvTasks.FullRowSelect = True
        Me.lsvTasks.GridLines = True
        Me.lsvTasks.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.lsvTasks.HideSelection = False
        Me.lsvTasks.Location = New System.Drawing.Point(12, 22)
        Me.lsvTasks.Name = "lsvTasks"
        Me.lsvTasks.Size = New System.Drawing.Size(460, 273)
        Me.lsvTasks.TabIndex = 9
        Me.lsvTasks.UseCompatibleStateImageBehavior = False
        Me.lsvTasks.View = System.Windows.Forms.View.Details
        '
        'taskName
        '
        Me.taskName.Text = ""
        Me.taskName.Width = 230
        '
        'taskType
        '
        Me.taskType.Text = ""
        Me.taskType.Width = 230
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(11, 20)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(31, 28)
        Me.Button1.TabIndex = 7
        Me.Button1.Text = "↑"
        Me.Button1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(55, 20)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(31, 28)
        Me.Button2.TabIndex = 10
        Me.Button2.Text = "↓"
        Me.Button2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.Button2.UseVisualStyleBackColor = True
        '
        'btnBumpLeft
        '
        Me.btnBumpLeft.Location = New System.Drawing.Point(116, 20)
        Me.btnBumpLeft.Name = "btnBumpLeft"
        Me.btnBumpLeft.Size = New System.Drawing.Size(31, 28)
        Me.btnBumpLeft.TabIndex = 11
        Me.btnBumpLeft.Text = "←"
        Me.btnBumpLeft.UseVisualStyleBackColor = True
        '
        'btnBumpRight
        '
        Me.btnBumpRight.Location = New System.Drawing.Point(160, 20)
        Me.btnBumpRight.Name = "btnBumpRight"
        Me.btnBumpRight.Size = New System.Drawing.Size(29, 28)
        Me.btnBumpRight.TabIndex = 12
        Me.btnBumpRight.Text = "→"
        Me.btnBumpRight.UseVisualStyleBackColor = True
        '
        'frmShapeTextTools
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(478, 450)
        Me.Controls.Add(Me.lsvTasks)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.btnDeleteShapes)
        Me.Controls.Add(Me.btnFindShapes)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cboDisplayOnly)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmShapeTextTools"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Shape Text Tools"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents btnBottom As System.Windows.Forms.Button
    Friend WithEvents btnTop As System.Windows.Forms.Button
    Friend WithEvents btnRight As System.Windows.Forms.Button
    Friend WithEvents btnCenter As System.Windows.Forms.Button
    Friend WithEvents btnLeft As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents radMoveShape As System.Windows.Forms.RadioButton
    Friend WithEvents radMoveText As System.Windows.Forms.RadioButton
    Friend WithEvents cboMoveIncrement As System.Windows.Forms.ComboBox
    Friend WithEvents cboDisplayOnly As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnFindShapes As System.Windows.Forms.Button
    Friend WithEvents btnDeleteShapes As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents lsvTasks As System.Windows.Forms.ListView
    Friend WithEvents taskName As System.Windows.Forms.ColumnHeader
    Friend WithEvents taskType As System.Windows.Forms.ColumnHeader
    Friend WithEvents btnBumpRight As System.Windows.Forms.Button
    Friend WithEvents btnBumpLeft As System.Windows.Forms.Button
    Friend WithEvents Button1 As Button
    Friend WithEvents Button2 As Button
End Class

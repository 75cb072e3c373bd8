<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmOldVersionConverterWizard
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmOldVersionConverterWizard))
        Me.btnConvert = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnBrowse = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cboMatchField = New System.Windows.Forms.ComboBox()
        Me.lstPrjFiles = New System.Windows.Forms.ListBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.btnMatchFieldWhatsThis = New System.Windows.Forms.Button()
        Me.cboCodeField = New System.Windows.Forms.ComboBox()
        Me.cboCodeFieldWhatsThis = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'btnConvert
        '
        Me.btnConvert.Location = New System.Drawing.Point(18, 233)
        Me.btnConvert.Name = "btnConvert"
        Me.btnConvert.Size = New System.Drawing.Size(160, 37)
        Me.btnConvert.TabIndex = 0
        Me.btnConvert.Text = "Convert"
        Me.btnConvert.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(184, 233)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(160, 37)
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnBrowse
        '
        Me.btnBrowse.Location = New System.Drawing.Point(18, 201)
        Me.btnBrowse.Name = "btnBrowse"
        Me.btnBrowse.Size = New System.Drawing.Size(326, 23)
        Me.btnBrowse.TabIndex = 2
        Me.btnBrowse.Text = "Browse..."
        Me.btnBrowse.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(15, 10)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(230, 13)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Project field used to match shapes on this slide:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(15, 61)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(248, 13)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Project field used to code shape types on this slide:"
        '
        'cboMatchField
        '
        Me.cboMatchField.FormattingEnabled = True
        Me.cboMatchField.Location = New System.Drawing.Point(18, 26)
        Me.cboMatchField.Name = "cboMatchField"
        Me.cboMatchField.Size = New System.Drawing.Size(245, 21)
        Me.cboMatchField.TabIndex = 5
        '
        'lstPrjFiles
        '
        Me.lstPrjFiles.FormattingEnabled = True
        Me.lstPrjFiles.Location = New System.Drawing.Point(18, 126)
        Me.lstPrjFiles.Name = "lstPrjFiles"
        Me.lstPrjFiles.Size = New System.Drawing.Size(326, 69)
        Me.lstPrjFiles.TabIndex = 6
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(15, 105)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(221, 13)
        Me.Label3.TabIndex = 7
        Me.Label3.Text = "Project file(s) that map to shapes on this slide:"
        '
        'btnMatchFieldWhatsThis
        '
        Me.btnMatchFieldWhatsThis.Location = New System.Drawing.Point(269, 24)
        Me.btnMatchFieldWhatsThis.Name = "btnMatchFieldWhatsThis"
        Me.btnMatchFieldWhatsThis.Size = New System.Drawing.Size(75, 23)
        Me.btnMatchFieldWhatsThis.TabIndex = 8
        Me.btnMatchFieldWhatsThis.Text = "What's this?"
        Me.btnMatchFieldWhatsThis.UseVisualStyleBackColor = True
        '
        'cboCodeField
        '
        Me.cboCodeField.FormattingEnabled = True
        Me.cboCodeField.Location = New System.Drawing.Point(18, 77)
        Me.cboCodeField.Name = "cboCodeField"
        Me.cboCodeField.Size = New System.Drawing.Size(245, 21)
        Me.cboCodeField.TabIndex = 9
        '
        'cboCodeFieldWhatsThis
        '
        Me.cboCodeFieldWhatsThis.Location = New System.Drawing.Point(269, 75)
        Me.cboCodeFieldWhatsThis.Name = "cboCodeFieldWhatsThis"
        Me.cboCodeFieldWhatsThis.Size = New System.Drawing.Size(75, 23)
        Me.cboCodeFieldWhatsThis.TabIndex = 10
        Me.cboCodeFieldWhatsThis.Text = "What's this?"
        Me.cboCodeFieldWhatsThis.UseVisualStyleBackColor = True
        '
        'frmOldVersionConverterWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(356, 284)
        Me.Controls.Add(Me.cboCodeFieldWhatsThis)
        Me.Controls.Add(Me.cboCodeField)
        Me.Controls.Add(Me.btnMatchFieldWhatsThis)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.lstPrjFiles)
        Me.Controls.Add(Me.cboMatchField)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnBrowse)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnConvert)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmOldVersionConverterWizard"
        Me.Text = "Convert Old Presentation Pro Slides"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnConvert As Button
    Friend WithEvents btnCancel As Button
    Friend WithEvents btnBrowse As Button
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents cboMatchField As ComboBox
    Friend WithEvents lstPrjFiles As ListBox
    Friend WithEvents Label3 As Label
    Friend WithEvents btnMatchFieldWhatsThis As Button
    Friend WithEvents cboCodeField As ComboBox
    Friend WithEvents cboCodeFieldWhatsThis As Button
End Class

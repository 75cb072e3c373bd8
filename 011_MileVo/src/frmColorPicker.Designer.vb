<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmColorPicker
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmColorPicker))
        Me.Label4 = New System.Windows.Forms.Label
        Me.lblOriginalColor = New System.Windows.Forms.Label
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnOK = New System.Windows.Forms.Button
        Me.lblSelectedColor = New System.Windows.Forms.Label
        Me.btnMoreColors = New System.Windows.Forms.Button
        Me.lblStandardColor10 = New System.Windows.Forms.Label
        Me.lblStandardColor9 = New System.Windows.Forms.Label
        Me.lblStandardColor8 = New System.Windows.Forms.Label
        Me.lblStandardColor7 = New System.Windows.Forms.Label
        Me.lblStandardColor6 = New System.Windows.Forms.Label
        Me.lblStandardColor5 = New System.Windows.Forms.Label
        Me.lblStandardColor4 = New System.Windows.Forms.Label
        Me.lblStandardColor3 = New System.Windows.Forms.Label
        Me.lblStandardColor2 = New System.Windows.Forms.Label
        Me.lblStandardColor1 = New System.Windows.Forms.Label
        Me.Label62 = New System.Windows.Forms.Label
        Me.lblThemeColor10Accent5 = New System.Windows.Forms.Label
        Me.lblThemeColor10Accent4 = New System.Windows.Forms.Label
        Me.lblThemeColor10Accent3 = New System.Windows.Forms.Label
        Me.lblThemeColor10Accent2 = New System.Windows.Forms.Label
        Me.lblThemeColor10Accent1 = New System.Windows.Forms.Label
        Me.lblThemeColor9Accent5 = New System.Windows.Forms.Label
        Me.lblThemeColor9Accent4 = New System.Windows.Forms.Label
        Me.lblThemeColor9Accent3 = New System.Windows.Forms.Label
        Me.lblThemeColor9Accent2 = New System.Windows.Forms.Label
        Me.lblThemeColor9Accent1 = New System.Windows.Forms.Label
        Me.lblThemeColor8Accent5 = New System.Windows.Forms.Label
        Me.lblThemeColor8Accent4 = New System.Windows.Forms.Label
        Me.lblThemeColor8Accent3 = New System.Windows.Forms.Label
        Me.lblThemeColor8Accent2 = New System.Windows.Forms.Label
        Me.lblThemeColor8Accent1 = New System.Windows.Forms.Label
        Me.lblThemeColor7Accent5 = New System.Windows.Forms.Label
        Me.lblThemeColor7Accent4 = New System.Windows.Forms.Label
        Me.lblThemeColor7Accent3 = New System.Windows.Forms.Label
        Me.lblThemeColor7Accent2 = New System.Windows.Forms.Label
        Me.lblThemeColor7Accent1 = New System.Windows.Forms.Label
        Me.lblThemeColor6Accent5 = New System.Windows.Forms.Label
        Me.lblThemeColor6Accent4 = New System.Windows.Forms.Label
        Me.lblThemeColor6Accent3 = New System.Windows.Forms.Label
        Me.lblThemeColor6Accent2 = New System.Windows.Forms.Label
        Me.lblThemeColor6Accent1 = New System.Windows.Forms.Label
        Me.lblThemeColor5Accent5 = New System.Windows.Forms.Label
        Me.lblThemeColor5Accent4 = New System.Windows.Forms.Label
        Me.lblThemeColor5Accent3 = New System.Windows.Forms.Label
        Me.lblThemeColor5Accent2 = New System.Windows.Forms.Label
        Me.lblThemeColor5Accent1 = New System.Windows.Forms.Label
        Me.lblThemeColor4Accent5 = New System.Windows.Forms.Label
        Me.lblThemeColor4Accent4 = New System.Windows.Forms.Label
        Me.lblThemeColor4Accent3 = New System.Windows.Forms.Label
        Me.lblThemeColor4Accent2 = New System.Windows.Forms.Label
        Me.lblThemeColor4Accent1 = New System.Windows.Forms.Label
        Me.lblThemeColor3Accent5 = New System.Windows.Forms.Label
        Me.lblThemeColor3Accent4 = New System.Windows.Forms.Label
        Me.lblThemeColor3Accent3 = New System.Windows.Forms.Label
        Me.lblThemeColor3Accent2 = New System.Windows.Forms.Label
        Me.lblThemeColor3Accent1 = New System.Windows.Forms.Label
        Me.lblThemeColor2Accent5 = New System.Windows.Forms.Label
        Me.lblThemeColor2Accent4 = New System.Windows.Forms.Label
        Me.lblThemeColor2Accent3 = New System.Windows.Forms.Label
        Me.lblThemeColor2Accent2 = New System.Windows.Forms.Label
        Me.lblThemeColor2Accent1 = New System.Windows.Forms.Label
        Me.lblThemeColor1Accent5 = New System.Windows.Forms.Label
        Me.lblThemeColor1Accent4 = New System.Windows.Forms.Label
        Me.lblThemeColor1Accent3 = New System.Windows.Forms.Label
        Me.lblThemeColor1Accent2 = New System.Windows.Forms.Label
        Me.lblThemeColor1Accent1 = New System.Windows.Forms.Label
        Me.lblThemeColor10 = New System.Windows.Forms.Label
        Me.lblThemeColor9 = New System.Windows.Forms.Label
        Me.lblThemeColor8 = New System.Windows.Forms.Label
        Me.lblThemeColor7 = New System.Windows.Forms.Label
        Me.lblThemeColor6 = New System.Windows.Forms.Label
        Me.lblThemeColor5 = New System.Windows.Forms.Label
        Me.lblThemeColor4 = New System.Windows.Forms.Label
        Me.lblThemeColor3 = New System.Windows.Forms.Label
        Me.lblThemeColor2 = New System.Windows.Forms.Label
        Me.lblThemeColor1 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Location = New System.Drawing.Point(212, 170)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(65, 12)
        Me.Label4.TabIndex = 155
        Me.Label4.Text = "Current"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblOriginalColor
        '
        Me.lblOriginalColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblOriginalColor.Location = New System.Drawing.Point(212, 142)
        Me.lblOriginalColor.Name = "lblOriginalColor"
        Me.lblOriginalColor.Size = New System.Drawing.Size(65, 23)
        Me.lblOriginalColor.TabIndex = 154
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(212, 32)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(65, 23)
        Me.btnCancel.TabIndex = 81
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnOK.Location = New System.Drawing.Point(212, 3)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(65, 23)
        Me.btnOK.TabIndex = 79
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'lblSelectedColor
        '
        Me.lblSelectedColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSelectedColor.Location = New System.Drawing.Point(212, 120)
        Me.lblSelectedColor.Name = "lblSelectedColor"
        Me.lblSelectedColor.Size = New System.Drawing.Size(65, 23)
        Me.lblSelectedColor.TabIndex = 152
        '
        'btnMoreColors
        '
        Me.btnMoreColors.Location = New System.Drawing.Point(212, 61)
        Me.btnMoreColors.Name = "btnMoreColors"
        Me.btnMoreColors.Size = New System.Drawing.Size(65, 35)
        Me.btnMoreColors.TabIndex = 83
        Me.btnMoreColors.Text = "More Colors"
        Me.btnMoreColors.UseVisualStyleBackColor = True
        '
        'lblStandardColor10
        '
        Me.lblStandardColor10.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblStandardColor10.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblStandardColor10.Location = New System.Drawing.Point(191, 168)
        Me.lblStandardColor10.Name = "lblStandardColor10"
        Me.lblStandardColor10.Size = New System.Drawing.Size(15, 15)
        Me.lblStandardColor10.TabIndex = 151
        Me.lblStandardColor10.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblStandardColor9
        '
        Me.lblStandardColor9.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblStandardColor9.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblStandardColor9.Location = New System.Drawing.Point(170, 168)
        Me.lblStandardColor9.Name = "lblStandardColor9"
        Me.lblStandardColor9.Size = New System.Drawing.Size(15, 15)
        Me.lblStandardColor9.TabIndex = 150
        Me.lblStandardColor9.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblStandardColor8
        '
        Me.lblStandardColor8.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblStandardColor8.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblStandardColor8.Location = New System.Drawing.Point(149, 168)
        Me.lblStandardColor8.Name = "lblStandardColor8"
        Me.lblStandardColor8.Size = New System.Drawing.Size(15, 15)
        Me.lblStandardColor8.TabIndex = 149
        Me.lblStandardColor8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblStandardColor7
        '
        Me.lblStandardColor7.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblStandardColor7.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblStandardColor7.Location = New System.Drawing.Point(128, 168)
        Me.lblStandardColor7.Name = "lblStandardColor7"
        Me.lblStandardColor7.Size = New System.Drawing.Size(15, 15)
        Me.lblStandardColor7.TabIndex = 148
        Me.lblStandardColor7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblStandardColor6
        '
        Me.lblStandardColor6.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblStandardColor6.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblStandardColor6.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.lblStandardColor6.Location = New System.Drawing.Point(107, 168)
        Me.lblStandardColor6.Name = "lblStandardColor6"
        Me.lblStandardColor6.Size = New System.Drawing.Size(15, 15)
        Me.lblStandardColor6.TabIndex = 147
        Me.lblStandardColor6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblStandardColor5
        '
        Me.lblStandardColor5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblStandardColor5.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblStandardColor5.Location = New System.Drawing.Point(86, 168)
        Me.lblStandardColor5.Name = "lblStandardColor5"
        Me.lblStandardColor5.Size = New System.Drawing.Size(15, 15)
        Me.lblStandardColor5.TabIndex = 146
        Me.lblStandardColor5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblStandardColor4
        '
        Me.lblStandardColor4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblStandardColor4.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblStandardColor4.Location = New System.Drawing.Point(65, 168)
        Me.lblStandardColor4.Name = "lblStandardColor4"
        Me.lblStandardColor4.Size = New System.Drawing.Size(15, 15)
        Me.lblStandardColor4.TabIndex = 145
        Me.lblStandardColor4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblStandardColor3
        '
        Me.lblStandardColor3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblStandardColor3.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblStandardColor3.Location = New System.Drawing.Point(44, 168)
        Me.lblStandardColor3.Name = "lblStandardColor3"
        Me.lblStandardColor3.Size = New System.Drawing.Size(15, 15)
        Me.lblStandardColor3.TabIndex = 144
        Me.lblStandardColor3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblStandardColor2
        '
        Me.lblStandardColor2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblStandardColor2.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblStandardColor2.Location = New System.Drawing.Point(23, 168)
        Me.lblStandardColor2.Name = "lblStandardColor2"
        Me.lblStandardColor2.Size = New System.Drawing.Size(15, 15)
        Me.lblStandardColor2.TabIndex = 143
        Me.lblStandardColor2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblStandardColor1
        '
        Me.lblStandardColor1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblStandardColor1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblStandardColor1.Location = New System.Drawing.Point(2, 168)
        Me.lblStandardColor1.Name = "lblStandardColor1"
        Me.lblStandardColor1.Size = New System.Drawing.Size(15, 15)
        Me.lblStandardColor1.TabIndex = 142
        Me.lblStandardColor1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label62
        '
        Me.Label62.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Label62.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label62.Location = New System.Drawing.Point(0, 136)
        Me.Label62.Name = "Label62"
        Me.Label62.Size = New System.Drawing.Size(207, 23)
        Me.Label62.TabIndex = 141
        Me.Label62.Text = "Standard Colors"
        Me.Label62.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblThemeColor10Accent5
        '
        Me.lblThemeColor10Accent5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblThemeColor10Accent5.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblThemeColor10Accent5.Location = New System.Drawing.Point(191, 107)
        Me.lblThemeColor10Accent5.Name = "lblThemeColor10Accent5"
        Me.lblThemeColor10Accent5.Size = New System.Drawing.Size(15, 15)
        Me.lblThemeColor10Accent5.TabIndex = 140
        Me.lblThemeColor10Accent5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblThemeColor10Accent4
        '
        Me.lblThemeColor10Accent4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblThemeColor10Accent4.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblThemeColor10Accent4.Location = New System.Drawing.Point(191, 93)
        Me.lblThemeColor10Accent4.Name = "lblThemeColor10Accent4"
        Me.lblThemeColor10Accent4.Size = New System.Drawing.Size(15, 15)
        Me.lblThemeColor10Accent4.TabIndex = 139
        Me.lblThemeColor10Accent4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblThemeColor10Accent3
        '
        Me.lblThemeColor10Accent3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblThemeColor10Accent3.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblThemeColor10Accent3.Location = New System.Drawing.Point(191, 79)
        Me.lblThemeColor10Accent3.Name = "lblThemeColor10Accent3"
        Me.lblThemeColor10Accent3.Size = New System.Drawing.Size(15, 15)
        Me.lblThemeColor10Accent3.TabIndex = 138
        Me.lblThemeColor10Accent3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblThemeColor10Accent2
        '
        Me.lblThemeColor10Accent2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblThemeColor10Accent2.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblThemeColor10Accent2.Location = New System.Drawing.Point(191, 65)
        Me.lblThemeColor10Accent2.Name = "lblThemeColor10Accent2"
        Me.lblThemeColor10Accent2.Size = New System.Drawing.Size(15, 15)
        Me.lblThemeColor10Accent2.TabIndex = 137
        Me.lblThemeColor10Accent2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblThemeColor10Accent1
        '
        Me.lblThemeColor10Accent1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblThemeColor10Accent1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblThemeColor10Accent1.Location = New System.Drawing.Point(191, 51)
        Me.lblThemeColor10Accent1.Name = "lblThemeColor10Accent1"
        Me.lblThemeColor10Accent1.Size = New System.Drawing.Size(15, 15)
        Me.lblThemeColor10Accent1.TabIndex = 136
        Me.lblThemeColor10Accent1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblThemeColor9Accent5
        '
        Me.lblThemeColor9Accent5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblThemeColor9Accent5.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblThemeColor9Accent5.Location = New System.Drawing.Point(170, 107)
        Me.lblThemeColor9Accent5.Name = "lblThemeColor9Accent5"
        Me.lblThemeColor9Accent5.Size = New System.Drawing.Size(15, 15)
        Me.lblThemeColor9Accent5.TabIndex = 135
        Me.lblThemeColor9Accent5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblThemeColor9Accent4
        '
        Me.lblThemeColor9Accent4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblThemeColor9Accent4.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblThemeColor9Accent4.Location = New System.Drawing.Point(170, 93)
        Me.lblThemeColor9Accent4.Name = "lblThemeColor9Accent4"
        Me.lblThemeColor9Accent4.Size = New System.Drawing.Size(15, 15)
        Me.lblThemeColor9Accent4.TabIndex = 134
        Me.lblThemeColor9Accent4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblThemeColor9Accent3
        '
        Me.lblThemeColor9Accent3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblThemeColor9Accent3.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblThemeColor9Accent3.Location = New System.Drawing.Point(170, 79)
        Me.lblThemeColor9Accent3.Name = "lblThemeColor9Accent3"
        Me.lblThemeColor9Accent3.Size = New System.Drawing.Size(15, 15)
        Me.lblThemeColor9Accent3.TabIndex = 133
        Me.lblThemeColor9Accent3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblThemeColor9Accent2
        '
        Me.lblThemeColor9Accent2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblThemeColor9Accent2.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblThemeColor9Accent2.Location = New System.Drawing.Point(170, 65)
        Me.lblThemeColor9Accent2.Name = "lblThemeColor9Accent2"
        Me.lblThemeColor9Accent2.Size = New System.Drawing.Size(15, 15)
        Me.lblThemeColor9Accent2.TabIndex = 132
        Me.lblThemeColor9Accent2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblThemeColor9Accent1
        '
        Me.lblThemeColor9Accent1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblThemeColor9Accent1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblThemeColor9Accent1.Location = New System.Drawing.Point(170, 51)
        Me.lblThemeColor9Accent1.Name = "lblThemeColor9Accent1"
        Me.lblThemeColor9Accent1.Size = New System.Drawing.Size(15, 15)
        Me.lblThemeColor9Accent1.TabIndex = 131
        Me.lblThemeColor9Accent1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblThemeColor8Accent5
        '
        Me.lblThemeColor8Accent5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblThemeColor8Accent5.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblThemeColor8Accent5.Location = New System.Drawing.Point(149, 107)
        Me.lblThemeColor8Accent5.Name = "lblThemeColor8Accent5"
        Me.lblThemeColor8Accent5.Size = New System.Drawing.Size(15, 15)
        Me.lblThemeColor8Accent5.TabIndex = 130
        Me.lblThemeColor8Accent5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblThemeColor8Accent4
        '
        Me.lblThemeColor8Accent4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblThemeColor8Accent4.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblThemeColor8Accent4.Location = New System.Drawing.Point(149, 93)
        Me.lblThemeColor8Accent4.Name = "lblThemeColor8Accent4"
        Me.lblThemeColor8Accent4.Size = New System.Drawing.Size(15, 15)
        Me.lblThemeColor8Accent4.TabIndex = 129
        Me.lblThemeColor8Accent4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblThemeColor8Accent3
        '
        Me.lblThemeColor8Accent3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblThemeColor8Accent3.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblThemeColor8Accent3.Location = New System.Drawing.Point(149, 79)
        Me.lblThemeColor8Accent3.Name = "lblThemeColor8Accent3"
        Me.lblThemeColor8Accent3.Size = New System.Drawing.Size(15, 15)
        Me.lblThemeColor8Accent3.TabIndex = 128
        Me.lblThemeColor8Accent3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblThemeColor8Accent2
        '
        Me.lblThemeColor8Accent2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblThemeColor8Accent2.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblThemeColor8Accent2.Location = New System.Drawing.Point(149, 65)
        Me.lblThemeColor8Accent2.Name = "lblThemeColor8Accent2"
        Me.lblThemeColor8Accent2.Size = New System.Drawing.Size(15, 15)
        Me.lblThemeColor8Accent2.TabIndex = 127
        Me.lblThemeColor8Accent2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblThemeColor8Accent1
        '
        Me.lblThemeColor8Accent1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblThemeColor8Accent1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblThemeColor8Accent1.Location = New System.Drawing.Point(149, 51)
        Me.lblThemeColor8Accent1.Name = "lblThemeColor8Accent1"
        Me.lblThemeColor8Accent1.Size = New System.Drawing.Size(15, 15)
        Me.lblThemeColor8Accent1.TabIndex = 126
        Me.lblThemeColor8Accent1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblThemeColor7Accent5
        '
        Me.lblThemeColor7Accent5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblThemeColor7Accent5.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblThemeColor7Accent5.Location = New System.Drawing.Point(128, 107)
        Me.lblThemeColor7Accent5.Name = "lblThemeColor7Accent5"
        Me.lblThemeColor7Accent5.Size = New System.Drawing.Size(15, 15)
        Me.lblThemeColor7Accent5.TabIndex = 125
        Me.lblThemeColor7Accent5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblThemeColor7Accent4
        '
        Me.lblThemeColor7Accent4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblThemeColor7Accent4.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblThemeColor7Accent4.Location = New System.Drawing.Point(128, 93)
        Me.lblThemeColor7Accent4.Name = "lblThemeColor7Accent4"
        Me.lblThemeColor7Accent4.Size = New System.Drawing.Size(15, 15)
        Me.lblThemeColor7Accent4.TabIndex = 124
        Me.lblThemeColor7Accent4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblThemeColor7Accent3
        '
        Me.lblThemeColor7Accent3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblThemeColor7Accent3.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblThemeColor7Accent3.Location = New System.Drawing.Point(128, 79)
        Me.lblThemeColor7Accent3.Name = "lblThemeColor7Accent3"
        Me.lblThemeColor7Accent3.Size = New System.Drawing.Size(15, 15)
        Me.lblThemeColor7Accent3.TabIndex = 123
        Me.lblThemeColor7Accent3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblThemeColor7Accent2
        '
        Me.lblThemeColor7Accent2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblThemeColor7Accent2.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblThemeColor7Accent2.Location = New System.Drawing.Point(128, 65)
        Me.lblThemeColor7Accent2.Name = "lblThemeColor7Accent2"
        Me.lblThemeColor7Accent2.Size = New System.Drawing.Size(15, 15)
        Me.lblThemeColor7Accent2.TabIndex = 122
        Me.lblThemeColor7Accent2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblThemeColor7Accent1
        '
        Me.lblThemeColor7Accent1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblThemeColor7Accent1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblThemeColor7Accent1.Location = New System.Drawing.Point(128, 51)
        Me.lblThemeColor7Accent1.Name = "lblThemeColor7Accent1"
        Me.lblThemeColor7Accent1.Size = New System.Drawing.Size(15, 15)
        Me.lblThemeColor7Accent1.TabIndex = 121
        Me.lblThemeColor7Accent1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblThemeColor6Accent5
        '
        Me.lblThemeColor6Accent5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblThemeColor6Accent5.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblThemeColor6Accent5.Location = New System.Drawing.Point(107, 107)
        Me.lblThemeColor6Accent5.Name = "lblThemeColor6Accent5"
        Me.lblThemeColor6Accent5.Size = New System.Drawing.Size(15, 15)
        Me.lblThemeColor6Accent5.TabIndex = 120
        Me.lblThemeColor6Accent5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblThemeColor6Accent4
        '
        Me.lblThemeColor6Accent4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblThemeColor6Accent4.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblThemeColor6Accent4.Location = New System.Drawing.Point(107, 93)
        Me.lblThemeColor6Accent4.Name = "lblThemeColor6Accent4"
        Me.lblThemeColor6Accent4.Size = New System.Drawing.Size(15, 15)
        Me.lblThemeColor6Accent4.TabIndex = 119
        Me.lblThemeColor6Accent4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblThemeColor6Accent3
        '
        Me.lblThemeColor6Accent3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblThemeColor6Accent3.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblThemeColor6Accent3.Location = New System.Drawing.Point(107, 79)
        Me.lblThemeColor6Accent3.Name = "lblThemeColor6Accent3"
        Me.lblThemeColor6Accent3.Size = New System.Drawing.Size(15, 15)
        Me.lblThemeColor6Accent3.TabIndex = 118
        Me.lblThemeColor6Accent3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblThemeColor6Accent2
        '
        Me.lblThemeColor6Accent2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblThemeColor6Accent2.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblThemeColor6Accent2.Location = New System.Drawing.Point(107, 65)
        Me.lblThemeColor6Accent2.Name = "lblThemeColor6Accent2"
        Me.lblThemeColor6Accent2.Size = New System.Drawing.Size(15, 15)
        Me.lblThemeColor6Accent2.TabIndex = 117
        Me.lblThemeColor6Accent2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblThemeColor6Accent1
        '
        Me.lblThemeColor6Accent1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblThemeColor6Accent1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblThemeColor6Accent1.Location = New System.Drawing.Point(107, 51)
        Me.lblThemeColor6Accent1.Name = "lblThemeColor6Accent1"
        Me.lblThemeColor6Accent1.Size = New System.Drawing.Size(15, 15)
        Me.lblThemeColor6Accent1.TabIndex = 116
        Me.lblThemeColor6Accent1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblThemeColor5Accent5
        '
        Me.lblThemeColor5Accent5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblThemeColor5Accent5.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblThemeColor5Accent5.Location = New System.Drawing.Point(86, 107)
        Me.lblThemeColor5Accent5.Name = "lblThemeColor5Accent5"
        Me.lblThemeColor5Accent5.Size = New System.Drawing.Size(15, 15)
        Me.lblThemeColor5Accent5.TabIndex = 115
        Me.lblThemeColor5Accent5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblThemeColor5Accent4
        '
        Me.lblThemeColor5Accent4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblThemeColor5Accent4.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblThemeColor5Accent4.Location = New System.Drawing.Point(86, 93)
        Me.lblThemeColor5Accent4.Name = "lblThemeColor5Accent4"
        Me.lblThemeColor5Accent4.Size = New System.Drawing.Size(15, 15)
        Me.lblThemeColor5Accent4.TabIndex = 114
        Me.lblThemeColor5Accent4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblThemeColor5Accent3
        '
        Me.lblThemeColor5Accent3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblThemeColor5Accent3.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblThemeColor5Accent3.Location = New System.Drawing.Point(86, 79)
        Me.lblThemeColor5Accent3.Name = "lblThemeColor5Accent3"
        Me.lblThemeColor5Accent3.Size = New System.Drawing.Size(15, 15)
        Me.lblThemeColor5Accent3.TabIndex = 113
        Me.lblThemeColor5Accent3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblThemeColor5Accent2
        '
        Me.lblThemeColor5Accent2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblThemeColor5Accent2.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblThemeColor5Accent2.Location = New System.Drawing.Point(86, 65)
        Me.lblThemeColor5Accent2.Name = "lblThemeColor5Accent2"
        Me.lblThemeColor5Accent2.Size = New System.Drawing.Size(15, 15)
        Me.lblThemeColor5Accent2.TabIndex = 112
        Me.lblThemeColor5Accent2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblThemeColor5Accent1
        '
        Me.lblThemeColor5Accent1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblThemeColor5Accent1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblThemeColor5Accent1.Location = New System.Drawing.Point(86, 51)
        Me.lblThemeColor5Accent1.Name = "lblThemeColor5Accent1"
        Me.lblThemeColor5Accent1.Size = New System.Drawing.Size(15, 15)
        Me.lblThemeColor5Accent1.TabIndex = 111
        Me.lblThemeColor5Accent1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblThemeColor4Accent5
        '
        Me.lblThemeColor4Accent5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblThemeColor4Accent5.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblThemeColor4Accent5.Location = New System.Drawing.Point(65, 107)
        Me.lblThemeColor4Accent5.Name = "lblThemeColor4Accent5"
        Me.lblThemeColor4Accent5.Size = New System.Drawing.Size(15, 15)
        Me.lblThemeColor4Accent5.TabIndex = 110
        Me.lblThemeColor4Accent5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblThemeColor4Accent4
        '
        Me.lblThemeColor4Accent4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblThemeColor4Accent4.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblThemeColor4Accent4.Location = New System.Drawing.Point(65, 93)
        Me.lblThemeColor4Accent4.Name = "lblThemeColor4Accent4"
        Me.lblThemeColor4Accent4.Size = New System.Drawing.Size(15, 15)
        Me.lblThemeColor4Accent4.TabIndex = 109
        Me.lblThemeColor4Accent4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblThemeColor4Accent3
        '
        Me.lblThemeColor4Accent3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblThemeColor4Accent3.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblThemeColor4Accent3.Location = New System.Drawing.Point(65, 79)
        Me.lblThemeColor4Accent3.Name = "lblThemeColor4Accent3"
        Me.lblThemeColor4Accent3.Size = New System.Drawing.Size(15, 15)
        Me.lblThemeColor4Accent3.TabIndex = 108
        Me.lblThemeColor4Accent3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblThemeColor4Accent2
        '
        Me.lblThemeColor4Accent2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblThemeColor4Accent2.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblThemeColor4Accent2.Location = New System.Drawing.Point(65, 65)
        Me.lblThemeColor4Accent2.Name = "lblThemeColor4Accent2"
        Me.lblThemeColor4Accent2.Size = New System.Drawing.Size(15, 15)
        Me.lblThemeColor4Accent2.TabIndex = 107
        Me.lblThemeColor4Accent2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblThemeColor4Accent1
        '
        Me.lblThemeColor4Accent1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblThemeColor4Accent1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblThemeColor4Accent1.Location = New System.Drawing.Point(65, 51)
        Me.lblThemeColor4Accent1.Name = "lblThemeColor4Accent1"
        Me.lblThemeColor4Accent1.Size = New System.Drawing.Size(15, 15)
        Me.lblThemeColor4Accent1.TabIndex = 106
        Me.lblThemeColor4Accent1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblThemeColor3Accent5
        '
        Me.lblThemeColor3Accent5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblThemeColor3Accent5.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblThemeColor3Accent5.Location = New System.Drawing.Point(44, 107)
        Me.lblThemeColor3Accent5.Name = "lblThemeColor3Accent5"
        Me.lblThemeColor3Accent5.Size = New System.Drawing.Size(15, 15)
        Me.lblThemeColor3Accent5.TabIndex = 105
        Me.lblThemeColor3Accent5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblThemeColor3Accent4
        '
        Me.lblThemeColor3Accent4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblThemeColor3Accent4.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblThemeColor3Accent4.Location = New System.Drawing.Point(44, 93)
        Me.lblThemeColor3Accent4.Name = "lblThemeColor3Accent4"
        Me.lblThemeColor3Accent4.Size = New System.Drawing.Size(15, 15)
        Me.lblThemeColor3Accent4.TabIndex = 104
        Me.lblThemeColor3Accent4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblThemeColor3Accent3
        '
        Me.lblThemeColor3Accent3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblThemeColor3Accent3.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblThemeColor3Accent3.Location = New System.Drawing.Point(44, 79)
        Me.lblThemeColor3Accent3.Name = "lblThemeColor3Accent3"
        Me.lblThemeColor3Accent3.Size = New System.Drawing.Size(15, 15)
        Me.lblThemeColor3Accent3.TabIndex = 103
        Me.lblThemeColor3Accent3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblThemeColor3Accent2
        '
        Me.lblThemeColor3Accent2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblThemeColor3Accent2.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblThemeColor3Accent2.Location = New System.Drawing.Point(44, 65)
        Me.lblThemeColor3Accent2.Name = "lblThemeColor3Accent2"
        Me.lblThemeColor3Accent2.Size = New System.Drawing.Size(15, 15)
        Me.lblThemeColor3Accent2.TabIndex = 102
        Me.lblThemeColor3Accent2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblThemeColor3Accent1
        '
        Me.lblThemeColor3Accent1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblThemeColor3Accent1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblThemeColor3Accent1.Location = New System.Drawing.Point(44, 51)
        Me.lblThemeColor3Accent1.Name = "lblThemeColor3Accent1"
        Me.lblThemeColor3Accent1.Size = New System.Drawing.Size(15, 15)
        Me.lblThemeColor3Accent1.TabIndex = 101
        Me.lblThemeColor3Accent1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblThemeColor2Accent5
        '
        Me.lblThemeColor2Accent5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblThemeColor2Accent5.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblThemeColor2Accent5.Location = New System.Drawing.Point(23, 107)
        Me.lblThemeColor2Accent5.Name = "lblThemeColor2Accent5"
        Me.lblThemeColor2Accent5.Size = New System.Drawing.Size(15, 15)
        Me.lblThemeColor2Accent5.TabIndex = 100
        Me.lblThemeColor2Accent5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblThemeColor2Accent4
        '
        Me.lblThemeColor2Accent4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblThemeColor2Accent4.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblThemeColor2Accent4.Location = New System.Drawing.Point(23, 93)
        Me.lblThemeColor2Accent4.Name = "lblThemeColor2Accent4"
        Me.lblThemeColor2Accent4.Size = New System.Drawing.Size(15, 15)
        Me.lblThemeColor2Accent4.TabIndex = 99
        Me.lblThemeColor2Accent4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblThemeColor2Accent3
        '
        Me.lblThemeColor2Accent3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblThemeColor2Accent3.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblThemeColor2Accent3.Location = New System.Drawing.Point(23, 79)
        Me.lblThemeColor2Accent3.Name = "lblThemeColor2Accent3"
        Me.lblThemeColor2Accent3.Size = New System.Drawing.Size(15, 15)
        Me.lblThemeColor2Accent3.TabIndex = 98
        Me.lblThemeColor2Accent3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblThemeColor2Accent2
        '
        Me.lblThemeColor2Accent2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblThemeColor2Accent2.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblThemeColor2Accent2.Location = New System.Drawing.Point(23, 65)
        Me.lblThemeColor2Accent2.Name = "lblThemeColor2Accent2"
        Me.lblThemeColor2Accent2.Size = New System.Drawing.Size(15, 15)
        Me.lblThemeColor2Accent2.TabIndex = 97
        Me.lblThemeColor2Accent2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblThemeColor2Accent1
        '
        Me.lblThemeColor2Accent1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblThemeColor2Accent1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblThemeColor2Accent1.Location = New System.Drawing.Point(23, 51)
        Me.lblThemeColor2Accent1.Name = "lblThemeColor2Accent1"
        Me.lblThemeColor2Accent1.Size = New System.Drawing.Size(15, 15)
        Me.lblThemeColor2Accent1.TabIndex = 96
        Me.lblThemeColor2Accent1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblThemeColor1Accent5
        '
        Me.lblThemeColor1Accent5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblThemeColor1Accent5.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblThemeColor1Accent5.Location = New System.Drawing.Point(2, 107)
        Me.lblThemeColor1Accent5.Name = "lblThemeColor1Accent5"
        Me.lblThemeColor1Accent5.Size = New System.Drawing.Size(15, 15)
        Me.lblThemeColor1Accent5.TabIndex = 95
        Me.lblThemeColor1Accent5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblThemeColor1Accent4
        '
        Me.lblThemeColor1Accent4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblThemeColor1Accent4.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblThemeColor1Accent4.Location = New System.Drawing.Point(2, 93)
        Me.lblThemeColor1Accent4.Name = "lblThemeColor1Accent4"
        Me.lblThemeColor1Accent4.Size = New System.Drawing.Size(15, 15)
        Me.lblThemeColor1Accent4.TabIndex = 94
        Me.lblThemeColor1Accent4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblThemeColor1Accent3
        '
        Me.lblThemeColor1Accent3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblThemeColor1Accent3.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblThemeColor1Accent3.Location = New System.Drawing.Point(2, 79)
        Me.lblThemeColor1Accent3.Name = "lblThemeColor1Accent3"
        Me.lblThemeColor1Accent3.Size = New System.Drawing.Size(15, 15)
        Me.lblThemeColor1Accent3.TabIndex = 93
        Me.lblThemeColor1Accent3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblThemeColor1Accent2
        '
        Me.lblThemeColor1Accent2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblThemeColor1Accent2.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblThemeColor1Accent2.Location = New System.Drawing.Point(2, 65)
        Me.lblThemeColor1Accent2.Name = "lblThemeColor1Accent2"
        Me.lblThemeColor1Accent2.Size = New System.Drawing.Size(15, 15)
        Me.lblThemeColor1Accent2.TabIndex = 92
        Me.lblThemeColor1Accent2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblThemeColor1Accent1
        '
        Me.lblThemeColor1Accent1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblThemeColor1Accent1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblThemeColor1Accent1.Location = New System.Drawing.Point(2, 51)
        Me.lblThemeColor1Accent1.Name = "lblThemeColor1Accent1"
        Me.lblThemeColor1Accent1.Size = New System.Drawing.Size(15, 15)
        Me.lblThemeColor1Accent1.TabIndex = 91
        Me.lblThemeColor1Accent1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblThemeColor10
        '
        Me.lblThemeColor10.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblThemeColor10.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblThemeColor10.Location = New System.Drawing.Point(191, 27)
        Me.lblThemeColor10.Name = "lblThemeColor10"
        Me.lblThemeColor10.Size = New System.Drawing.Size(15, 15)
        Me.lblThemeColor10.TabIndex = 90
        Me.lblThemeColor10.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblThemeColor9
        '
        Me.lblThemeColor9.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblThemeColor9.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblThemeColor9.Location = New System.Drawing.Point(170, 27)
        Me.lblThemeColor9.Name = "lblThemeColor9"
        Me.lblThemeColor9.Size = New System.Drawing.Size(15, 15)
        Me.lblThemeColor9.TabIndex = 89
        Me.lblThemeColor9.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblThemeColor8
        '
        Me.lblThemeColor8.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblThemeColor8.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblThemeColor8.Location = New System.Drawing.Point(149, 27)
        Me.lblThemeColor8.Name = "lblThemeColor8"
        Me.lblThemeColor8.Size = New System.Drawing.Size(15, 15)
        Me.lblThemeColor8.TabIndex = 88
        Me.lblThemeColor8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblThemeColor7
        '
        Me.lblThemeColor7.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblThemeColor7.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblThemeColor7.Location = New System.Drawing.Point(128, 27)
        Me.lblThemeColor7.Name = "lblThemeColor7"
        Me.lblThemeColor7.Size = New System.Drawing.Size(15, 15)
        Me.lblThemeColor7.TabIndex = 87
        Me.lblThemeColor7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblThemeColor6
        '
        Me.lblThemeColor6.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblThemeColor6.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblThemeColor6.Location = New System.Drawing.Point(107, 27)
        Me.lblThemeColor6.Name = "lblThemeColor6"
        Me.lblThemeColor6.Size = New System.Drawing.Size(15, 15)
        Me.lblThemeColor6.TabIndex = 86
        Me.lblThemeColor6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblThemeColor5
        '
        Me.lblThemeColor5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblThemeColor5.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblThemeColor5.Location = New System.Drawing.Point(86, 27)
        Me.lblThemeColor5.Name = "lblThemeColor5"
        Me.lblThemeColor5.Size = New System.Drawing.Size(15, 15)
        Me.lblThemeColor5.TabIndex = 85
        Me.lblThemeColor5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblThemeColor4
        '
        Me.lblThemeColor4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblThemeColor4.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblThemeColor4.Location = New System.Drawing.Point(65, 27)
        Me.lblThemeColor4.Name = "lblThemeColor4"
        Me.lblThemeColor4.Size = New System.Drawing.Size(15, 15)
        Me.lblThemeColor4.TabIndex = 84
        Me.lblThemeColor4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblThemeColor3
        '
        Me.lblThemeColor3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblThemeColor3.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblThemeColor3.Location = New System.Drawing.Point(44, 27)
        Me.lblThemeColor3.Name = "lblThemeColor3"
        Me.lblThemeColor3.Size = New System.Drawing.Size(15, 15)
        Me.lblThemeColor3.TabIndex = 82
        Me.lblThemeColor3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblThemeColor2
        '
        Me.lblThemeColor2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblThemeColor2.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblThemeColor2.Location = New System.Drawing.Point(23, 27)
        Me.lblThemeColor2.Name = "lblThemeColor2"
        Me.lblThemeColor2.Size = New System.Drawing.Size(15, 15)
        Me.lblThemeColor2.TabIndex = 80
        Me.lblThemeColor2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblThemeColor1
        '
        Me.lblThemeColor1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblThemeColor1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblThemeColor1.Location = New System.Drawing.Point(2, 27)
        Me.lblThemeColor1.Name = "lblThemeColor1"
        Me.lblThemeColor1.Size = New System.Drawing.Size(15, 15)
        Me.lblThemeColor1.TabIndex = 78
        Me.lblThemeColor1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(0, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(207, 23)
        Me.Label1.TabIndex = 77
        Me.Label1.Text = "Theme Colors"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Location = New System.Drawing.Point(212, 103)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(65, 12)
        Me.Label2.TabIndex = 153
        Me.Label2.Text = "New"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'frmColorPicker
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(285, 190)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.lblOriginalColor)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.lblSelectedColor)
        Me.Controls.Add(Me.btnMoreColors)
        Me.Controls.Add(Me.lblStandardColor10)
        Me.Controls.Add(Me.lblStandardColor9)
        Me.Controls.Add(Me.lblStandardColor8)
        Me.Controls.Add(Me.lblStandardColor7)
        Me.Controls.Add(Me.lblStandardColor6)
        Me.Controls.Add(Me.lblStandardColor5)
        Me.Controls.Add(Me.lblStandardColor4)
        Me.Controls.Add(Me.lblStandardColor3)
        Me.Controls.Add(Me.lblStandardColor2)
        Me.Controls.Add(Me.lblStandardColor1)
        Me.Controls.Add(Me.Label62)
        Me.Controls.Add(Me.lblThemeColor10Accent5)
        Me.Controls.Add(Me.lblThemeColor10Accent4)
        Me.Controls.Add(Me.lblThemeColor10Accent3)
        Me.Controls.Add(Me.lblThemeColor10Accent2)
        Me.Controls.Add(Me.lblThemeColor10Accent1)
        Me.Controls.Add(Me.lblThemeColor9Accent5)
        Me.Controls.Add(Me.lblThemeColor9Accent4)
        Me.Controls.Add(Me.lblThemeColor9Accent3)
        Me.Controls.Add(Me.lblThemeColor9Accent2)
        Me.Controls.Add(Me.lblThemeColor9Accent1)
        Me.Controls.Add(Me.lblThemeColor8Accent5)
        Me.Controls.Add(Me.lblThemeColor8Accent4)
        Me.Controls.Add(Me.lblThemeColor8Accent3)
        Me.Controls.Add(Me.lblThemeColor8Accent2)
        Me.Controls.Add(Me.lblThemeColor8Accent1)
        Me.Controls.Add(Me.lblThemeColor7Accent5)
        Me.Controls.Add(Me.lblThemeColor7Accent4)
        Me.Controls.Add(Me.lblThemeColor7Accent3)
        Me.Controls.Add(Me.lblThemeColor7Accent2)
        Me.Controls.Add(Me.lblThemeColor7Accent1)
        Me.Controls.Add(Me.lblThemeColor6Accent5)
        Me.Controls.Add(Me.lblThemeColor6Accent4)
        Me.Controls.Add(Me.lblThemeColor6Accent3)
        Me.Controls.Add(Me.lblThemeColor6Accent2)
        Me.Controls.Add(Me.lblThemeColor6Accent1)
        Me.Controls.Add(Me.lblThemeColor5Accent5)
        Me.Controls.Add(Me.lblThemeColor5Accent4)
        Me.Controls.Add(Me.lblThemeColor5Accent3)
        Me.Controls.Add(Me.lblThemeColor5Accent2)
        Me.Controls.Add(Me.lblThemeColor5Accent1)
        Me.Controls.Add(Me.lblThemeColor4Accent5)
        Me.Controls.Add(Me.lblThemeColor4Accent4)
        Me.Controls.Add(Me.lblThemeColor4Accent3)
        Me.Controls.Add(Me.lblThemeColor4Accent2)
        Me.Controls.Add(Me.lblThemeColor4Accent1)
        Me.Controls.Add(Me.lblThemeColor3Accent5)
        Me.Controls.Add(Me.lblThemeColor3Accent4)
        Me.Controls.Add(Me.lblThemeColor3Accent3)
        Me.Controls.Add(Me.lblThemeColor3Accent2)
        Me.Controls.Add(Me.lblThemeColor3Accent1)
        Me.Controls.Add(Me.lblThemeColor2Accent5)
        Me.Controls.Add(Me.lblThemeColor2Accent4)
        Me.Controls.Add(Me.lblThemeColor2Accent3)
        Me.Controls.Add(Me.lblThemeColor2Accent2)
        Me.Controls.Add(Me.lblThemeColor2Accent1)
        Me.Controls.Add(Me.lblThemeColor1Accent5)
        Me.Controls.Add(Me.lblThemeColor1Accent4)
        Me.Controls.Add(Me.lblThemeColor1Accent3)
        Me.Controls.Add(Me.lblThemeColor1Accent2)
        Me.Controls.Add(Me.lblThemeColor1Accent1)
        Me.Controls.Add(Me.lblThemeColor10)
        Me.Controls.Add(Me.lblThemeColor9)
        Me.Controls.Add(Me.lblThemeColor8)
        Me.Controls.Add(Me.lblThemeColor7)
        Me.Controls.Add(Me.lblThemeColor6)
        Me.Controls.Add(Me.lblThemeColor5)
        Me.Controls.Add(Me.lblThemeColor4)
        Me.Controls.Add(Me.lblThemeColor3)
        Me.Controls.Add(Me.lblThemeColor2)
        Me.Controls.Add(Me.lblThemeColor1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label2)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmColorPicker"
        Me.Text = "Select Color"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents lblOriginalColor As System.Windows.Forms.Label
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents lblSelectedColor As System.Windows.Forms.Label
    Friend WithEvents btnMoreColors As System.Windows.Forms.Button
    Friend WithEvents lblStandardColor10 As System.Windows.Forms.Label
    Friend WithEvents lblStandardColor9 As System.Windows.Forms.Label
    Friend WithEvents lblStandardColor8 As System.Windows.Forms.Label
    Friend WithEvents lblStandardColor7 As System.Windows.Forms.Label
    Friend WithEvents lblStandardColor6 As System.Windows.Forms.Label
    Friend WithEvents lblStandardColor5 As System.Windows.Forms.Label
    Friend WithEvents lblStandardColor4 As System.Windows.Forms.Label
    Friend WithEvents lblStandardColor3 As System.Windows.Forms.Label
    Friend WithEvents lblStandardColor2 As System.Windows.Forms.Label
    Friend WithEvents lblStandardColor1 As System.Windows.Forms.Label
    Friend WithEvents Label62 As System.Windows.Forms.Label
    Friend WithEvents lblThemeColor10Accent5 As System.Windows.Forms.Label
    Friend WithEvents lblThemeColor10Accent4 As System.Windows.Forms.Label
    Friend WithEvents lblThemeColor10Accent3 As System.Windows.Forms.Label
    Friend WithEvents lblThemeColor10Accent2 As System.Windows.Forms.Label
    Friend WithEvents lblThemeColor10Accent1 As System.Windows.Forms.Label
    Friend WithEvents lblThemeColor9Accent5 As System.Windows.Forms.Label
    Friend WithEvents lblThemeColor9Accent4 As System.Windows.Forms.Label
    Friend WithEvents lblThemeColor9Accent3 As System.Windows.Forms.Label
    Friend WithEvents lblThemeColor9Accent2 As System.Windows.Forms.Label
    Friend WithEvents lblThemeColor9Accent1 As System.Windows.Forms.Label
    Friend WithEvents lblThemeColor8Accent5 As System.Windows.Forms.Label
    Friend WithEvents lblThemeColor8Accent4 As System.Windows.Forms.Label
    Friend WithEvents lblThemeColor8Accent3 As System.Windows.Forms.Label
    Friend WithEvents lblThemeColor8Accent2 As System.Windows.Forms.Label
    Friend WithEvents lblThemeColor8Accent1 As System.Windows.Forms.Label
    Friend WithEvents lblThemeColor7Accent5 As System.Windows.Forms.Label
    Friend WithEvents lblThemeColor7Accent4 As System.Windows.Forms.Label
    Friend WithEvents lblThemeColor7Accent3 As System.Windows.Forms.Label
    Friend WithEvents lblThemeColor7Accent2 As System.Windows.Forms.Label
    Friend WithEvents lblThemeColor7Accent1 As System.Windows.Forms.Label
    Friend WithEvents lblThemeColor6Accent5 As System.Windows.Forms.Label
    Friend WithEvents lblThemeColor6Accent4 As System.Windows.Forms.Label
    Friend WithEvents lblThemeColor6Accent3 As System.Windows.Forms.Label
    Friend WithEvents lblThemeColor6Accent2 As System.Windows.Forms.Label
    Friend WithEvents lblThemeColor6Accent1 As System.Windows.Forms.Label
    Friend WithEvents lblThemeColor5Accent5 As System.Windows.Forms.Label
    Friend WithEvents lblThemeColor5Accent4 As System.Windows.Forms.Label
    Friend WithEvents lblThemeColor5Accent3 As System.Windows.Forms.Label
    Friend WithEvents lblThemeColor5Accent2 As System.Windows.Forms.Label
    Friend WithEvents lblThemeColor5Accent1 As System.Windows.Forms.Label
    Friend WithEvents lblThemeColor4Accent5 As System.Windows.Forms.Label
    Friend WithEvents lblThemeColor4Accent4 As System.Windows.Forms.Label
    Friend WithEvents lblThemeColor4Accent3 As System.Windows.Forms.Label
    Friend WithEvents lblThemeColor4Accent2 As System.Windows.Forms.Label
    Friend WithEvents lblThemeColor4Accent1 As System.Windows.Forms.Label
    Friend WithEvents lblThemeColor3Accent5 As System.Windows.Forms.Label
    Friend WithEvents lblThemeColor3Accent4 As System.Windows.Forms.Label
    Friend WithEvents lblThemeColor3Accent3 As System.Windows.Forms.Label
    Friend WithEvents lblThemeColor3Accent2 As System.Windows.Forms.Label
    Friend WithEvents lblThemeColor3Accent1 As System.Windows.Forms.Label
    Friend WithEvents lblThemeColor2Accent5 As System.Windows.Forms.Label
    Friend WithEvents lblThemeColor2Accent4 As System.Windows.Forms.Label
    Friend WithEvents lblThemeColor2Accent3 As System.Windows.Forms.Label
    Friend WithEvents lblThemeColor2Accent2 As System.Windows.Forms.Label
    Friend WithEvents lblThemeColor2Accent1 As System.Windows.Forms.Label
    Friend WithEvents lblThemeColor1Accent5 As System.Windows.Forms.Label
    Friend WithEvents lblThemeColor1Accent4 As System.Windows.Forms.Label
    Friend WithEvents lblThemeColor1Accent3 As System.Windows.Forms.Label
    Friend WithEvents lblThemeColor1Accent2 As System.Windows.Forms.Label
    Friend WithEvents lblThemeColor1Accent1 As System.Windows.Forms.Label
    Friend WithEvents lblThemeColor10 As System.Windows.Forms.Label
    Friend WithEvents lblThemeColor9 As System.Windows.Forms.Label
    Friend WithEvents lblThemeColor8 As System.Windows.Forms.Label
    Friend WithEvents lblThemeColor7 As System.Windows.Forms.Label
    Friend WithEvents lblThemeColor6 As System.Windows.Forms.Label
    Friend WithEvents lblThemeColor5 As System.Windows.Forms.Label
    Friend WithEvents lblThemeColor4 As System.Windows.Forms.Label
    Friend WithEvents lblThemeColor3 As System.Windows.Forms.Label
    Friend WithEvents lblThemeColor2 As System.Windows.Forms.Label
    Friend WithEvents lblThemeColor1 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
End Class

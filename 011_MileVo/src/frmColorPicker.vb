' Builds a color palette dialog from the active presentation's first design theme and keeps the
' user's choice in lblSelectedColor. On Load, fixed standard colors and theme-derived swatches are
' painted onto named labels, and the starting color of lblSelectedColor is remembered. Clicking
' any swatch, or picking a color in the system color dialog, copies that color into
' lblSelectedColor. OK sets a flag before closing. Cancel, or any close without that flag, puts
' the remembered color back, so the label keeps a new color only when OK was pressed.
Imports System.ComponentModel
Imports brasatecCommon.ColorUtilities

Public Class frmColorPicker

    Private WithEvents colDialog As ColorDialog
    Public selectedColor As Integer
    Private orginalColor As Color
    ''' <summary>
    ''' Read by the Closing handler; because it starts False, closing by any route other than OK,
    ''' such as the title bar, reverts the selection.
    ''' </summary>
    Private okClicked As Boolean = False
    Private Sub FrmColorPicker_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The factors are indexed by accent number: lumModsBig and satMods cover accents 1 to 5,
        ' lumModsSmall covers 1 to 3, and lumModsTransparent covers 4 to 5 through accent - 4.
        Dim lumModsSmall() As Double = {0.8, 0.6, 0.4}
        Dim lumModsBig() As Double = {0.5, 0.35, 0.25, 0.15, 0.05}
        Dim lumModsTransparent() As Double = {0.75, 0.5}
        Dim satMods() As Double = {0.95, 0.85, 0.75, 0.65, 0.5}

        ' Only the first design's slide master theme is read, so an active presentation with at
        ' least one design must exist when the form loads.
        Dim themeColorScheme As Microsoft.Office.Core.ThemeColorScheme = PPTUtilities.GetActivePpt.Designs.Item(1).SlideMaster.Theme.ThemeColorScheme

        'Assign Standard Color Label Colors
        lblStandardColor1.BackColor = Color.DarkRed
        lblStandardColor2.BackColor = Color.Red
        lblStandardColor3.BackColor = Color.Orange
        lblStandardColor4.BackColor = Color.Yellow
        lblStandardColor5.BackColor = Color.LimeGreen
        lblStandardColor6.BackColor = Color.Green
        lblStandardColor7.BackColor = Color.DodgerBlue
        lblStandardColor8.BackColor = Color.Blue
        lblStandardColor9.BackColor = Color.DarkBlue
        lblStandardColor10.BackColor = Color.Purple

        'For Theme Colors 1 and 3 and Accents 1 to 5
        For themeColor As Integer = 1 To 3

            ' Controls.Item looks up a label by name among the form's direct child controls, so
            ' every swatch label must sit directly on the form and be named exactly lblThemeColorN
            ' or lblThemeColorNAccentM.
            Dim currentBaseColorLabel As Label = CType(Controls.Item("lblThemeColor" & themeColor), Label)
            SetLabelColor(currentBaseColorLabel, themeColorScheme.Colors(themeColor).RGB)

            'For Accents 1 to 5
            For accent As Integer = 1 To 5
                Dim currentAccentColorLabel As Label = CType(Controls.Item("lblThemeColor" & themeColor & "Accent" & accent), Label)
                ' Each of the five accents is tinted from the base theme color with the matching
                ' lumModsBig factor, from 0.5 for accent 1 down to 0.05 for accent 5.
                SetLabelColor(currentAccentColorLabel, ColorUtilities.TintRGB(themeColorScheme.Colors(themeColor).RGB, lumModsBig(accent - 1)))
            Next
            ' The increment here plus the step from Next makes the loop advance by two. It
            ' processes 1, goes to 2, and Next moves it to 3. After 3 it goes to 4, and Next moves
            ' it to 5, which ends the loop. So only colors 1 and 3 are processed.
            themeColor += 1
        Next

        'For Theme Colors 2 and 4 and Accents 1 to 5
        For themeColor As Integer = 2 To 4

            Dim currentBaseColorLabel As Label = CType(Controls.Item("lblThemeColor" & themeColor), Label)
            SetLabelColor(currentBaseColorLabel, themeColorScheme.Colors(themeColor).RGB)

            'For Accents 1 to 5
            For accent As Integer = 1 To 5
                Dim currentAccentColorLabel As Label = CType(Controls.Item("lblThemeColor" & themeColor & "Accent" & accent), Label)
                ' These accents are shaded rather than tinted, using the satMods factors.
                SetLabelColor(currentAccentColorLabel, ColorUtilities.ShadeRGB(themeColorScheme.Colors(themeColor).RGB, satMods(accent - 1)))
            Next
            ' The same double step makes this loop visit only 2 and 4.
            themeColor += 1
        Next


        'For Theme Colors 5 to 10 and accents 1 to 5
        For themeColor As Integer = 5 To 10

            Dim currenBaseColorLabel As Label = CType(Controls.Item("lblThemeColor" & themeColor), Label)
            SetLabelColor(currenBaseColorLabel, themeColorScheme.Colors(themeColor).RGB)

            'For Accents 1 to 3
            For accent As Integer = 1 To 3
                Dim currentAccentColorLabel As Label = CType(Controls.Item("lblThemeColor" & themeColor & "Accent" & accent), Label)
                SetLabelColor(currentAccentColorLabel, ColorUtilities.TintRGB(themeColorScheme.Colors(themeColor).RGB, lumModsSmall(accent - 1)))
            Next
            'For Accents 4 to 5
            For accent As Integer = 4 To 5
                Dim currentAccentColorLabel As Label = CType(Controls.Item("lblThemeColor" & themeColor & "Accent" & accent), Label)
                ' Accent 4 uses lumModsTransparent(0), which is 0.75, and accent 5 uses
                ' lumModsTransparent(1), which is 0.5.
                SetLabelColor(currentAccentColorLabel, ColorUtilities.ShadeRGB(themeColorScheme.Colors(themeColor).RGB, lumModsTransparent(accent - 4)))
            Next


        Next

        ' Captures whatever color the label holds when loading finishes, so Cancel and Closing can
        ' restore it.
        orginalColor = lblSelectedColor.BackColor
        lblOriginalColor.BackColor = orginalColor
    End Sub

    Private Sub btnMoreColors_Click(sender As Object, e As EventArgs) Handles btnMoreColors.Click
        ' A new dialog is created for each click; if the dialog is dismissed without OK, the
        ' current selection is left unchanged.
        Dim dlgColor As New ColorDialog()
        If dlgColor.ShowDialog(Me) = DialogResult.OK Then
            lblSelectedColor.BackColor = dlgColor.Color
        End If
    End Sub

    ''' <summary>
    ''' One handler serves all 60 theme swatches and 10 standard swatches, so sender is always one
    ''' of these labels and the cast to Label holds.
    ''' </summary>
    Private Sub ColorLabel_Click(sender As Object, e As EventArgs) Handles lblThemeColor1.Click, lblThemeColor1Accent1.Click, lblThemeColor1Accent2.Click, lblThemeColor1Accent3.Click, lblThemeColor1Accent4.Click, lblThemeColor1Accent5.Click, lblThemeColor2Accent1.Click, lblThemeColor2Accent2.Click, lblThemeColor2Accent3.Click, lblThemeColor2Accent4.Click, lblThemeColor2Accent5.Click, lblThemeColor2.Click, lblThemeColor3.Click, lblThemeColor3Accent1.Click, lblThemeColor3Accent2.Click, lblThemeColor3Accent3.Click, lblThemeColor3Accent4.Click, lblThemeColor3Accent5.Click, lblThemeColor4.Click, lblThemeColor4Accent1.Click, lblThemeColor4Accent2.Click, lblThemeColor4Accent3.Click, lblThemeColor4Accent4.Click, lblThemeColor4Accent5.Click, lblThemeColor5.Click, lblThemeColor5Accent1.Click, lblThemeColor5Accent2.Click, lblThemeColor5Accent3.Click, lblThemeColor5Accent4.Click, lblThemeColor5Accent5.Click, lblThemeColor6.Click, lblThemeColor6Accent1.Click, lblThemeColor6Accent2.Click, lblThemeColor6Accent3.Click, lblThemeColor6Accent4.Click, lblThemeColor6Accent5.Click, lblThemeColor7.Click, lblThemeColor7Accent1.Click, lblThemeColor7Accent2.Click, lblThemeColor7Accent3.Click, lblThemeColor7Accent4.Click, lblThemeColor7Accent5.Click, lblThemeColor8.Click, lblThemeColor8Accent1.Click, lblThemeColor8Accent2.Click, lblThemeColor8Accent3.Click, lblThemeColor8Accent4.Click, lblThemeColor8Accent5.Click, lblThemeColor9.Click, lblThemeColor9Accent1.Click, lblThemeColor9Accent2.Click, lblThemeColor9Accent3.Click, lblThemeColor9Accent4.Click, lblThemeColor9Accent5.Click, lblThemeColor10.Click, lblThemeColor10Accent1.Click, lblThemeColor10Accent2.Click, lblThemeColor10Accent3.Click, lblThemeColor10Accent4.Click, lblThemeColor10Accent5.Click, lblStandardColor1.Click, lblStandardColor2.Click, lblStandardColor3.Click, lblStandardColor4.Click, lblStandardColor5.Click, lblStandardColor6.Click, lblStandardColor7.Click, lblStandardColor8.Click, lblStandardColor9.Click, lblStandardColor10.Click
        Dim colorLabel As Label = CType(sender, Label)
        lblSelectedColor.BackColor = colorLabel.BackColor
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        okClicked = False
        ' Reverts the label immediately. The Closing handler would also revert it, because
        ' okClicked is False here.
        lblSelectedColor.BackColor = orginalColor
        Close()
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        ' The flag is set before Close so that the Closing handler sees True and keeps the chosen
        ' color.
        okClicked = True
        Close()
    End Sub

    ''' <summary>
    ''' Runs on every close path, so it decides whether the selection survives.
    ''' </summary>
    Private Sub FrmColorPicker_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        If okClicked = False Then
            lblSelectedColor.BackColor = orginalColor
        End If
    End Sub
End Class

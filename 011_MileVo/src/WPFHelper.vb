' Fills color pickers with palettes built from the active presentation's theme colors, and adapts
' control colors to the Office UI theme. The tree-walking methods visit every descendant returned
' by GetChildren(True), pick controls by type or by a lowercased ToString match, and cast them.
' SetForegroundColor and SetBackgroundColor each look for one theme value per PowerPoint major
' version. On a match they make text white or set a light gray background.
Imports System.Windows.Media
Imports CyraVik.WPF.Extended.LanviZoOffice.Helper
Imports System.Windows.Controls.Primitives
Imports System.Windows.Controls
Imports System.Windows

Public Class WPFHelper

	Public Shared Sub LoadColorPicker(cp As CyraVik.WPF.Extended.LanviZo)

		Dim oSld As Microsoft.Office.Interop.PowerPoint.Slide = If(GetActivePpt.Slides.Count > 0, GetActivePpt.Slides(1), Nothing)
		' Only the first design's slide master theme is read, so a presentation with several
		' designs takes its colors from design 1.
		Dim oTheme As Microsoft.Office.Core.Theme = GetActivePpt.Designs(1).SlideMaster.Theme
		Dim oCurrentColorScheme As Microsoft.Office.Core.ThemeColorScheme = oTheme.ThemeColorScheme


		' Existing palettes are cleared so that repeated loads do not append duplicates.
		If cp.Palettes.Count > 0 Then
			cp.Palettes.Clear()
		End If

		' Palettes are added in the order Light1, Dark1, Light2, Dark2, then the accents, giving
		' ten palettes in all.
		Dim palette As CyraVik.WPF.Extended.BRASATECColorPalette = GetPaletteFromOfficeColor(oCurrentColorScheme.Colors(Microsoft.Office.Core.MsoThemeColorSchemeIndex.msoThemeLight1), CyraVik.WPF.Extended.LanviZoOffice.PaletteColorType.Light)
		cp.Palettes.Add(palette)

		palette = GetPaletteFromOfficeColor(oCurrentColorScheme.Colors(Microsoft.Office.Core.MsoThemeColorSchemeIndex.msoThemeDark1), CyraVik.WPF.Extended.LanviZoOffice.PaletteColorType.Dark)
		cp.Palettes.Add(palette)

		palette = GetPaletteFromOfficeColor(oCurrentColorScheme.Colors(Microsoft.Office.Core.MsoThemeColorSchemeIndex.msoThemeLight2), CyraVik.WPF.Extended.LanviZoOffice.PaletteColorType.Light)
		cp.Palettes.Add(palette)

		palette = GetPaletteFromOfficeColor(oCurrentColorScheme.Colors(Microsoft.Office.Core.MsoThemeColorSchemeIndex.msoThemeDark2), CyraVik.WPF.Extended.LanviZoOffice.PaletteColorType.Dark)
		cp.Palettes.Add(palette)

		' Indices 5 to 10 are msoThemeAccent1 through msoThemeAccent6 in MsoThemeColorSchemeIndex,
		' and each one is added as a generic palette.
		For i As Integer = 5 To 10
			palette = GetPaletteFromOfficeColor(oCurrentColorScheme.Colors(i), CyraVik.WPF.Extended.LanviZoOffice.PaletteColorType.Generic)
			cp.Palettes.Add(palette)
		Next
	End Sub
	Public Shared Sub ExpandAllTreeViewItems(UserControl As System.Windows.Media.Visual)
		For Each v As Media.Visual In UserControl.GetChildren(True)
			' A control's ToString text starts with its full type name, so a lowercased substring
			' test finds TreeViewItem elements, and the cast then expands each one.
			If v.ToString.ToLower.Contains("treeviewitem") Then
				CType(v, TreeViewItem).IsExpanded = True
			End If
		Next
	End Sub

	Public Shared Sub LoadColorPickers(UserControl As System.Windows.Media.Visual)
		For Each v As Media.Visual In UserControl.GetChildren(True)
			If v.ToString.ToLower.Contains("lanvizo") Then
				LoadColorPicker(CType(v, CyraVik.WPF.Extended.LanviZo))
			End If
		Next
	End Sub

	Public Shared Sub SetWhiteForeground(UserControl As System.Windows.Media.Visual)
		For Each v As Visual In UserControl.GetChildren(True)
			' Select Case True runs only the first matching case, so a TextBlock
			' is never tested against the later cases.
			Select Case True
				Case TypeOf v Is TextBlock
					CType(v, TextBlock).Foreground = New SolidColorBrush(Media.Colors.White)
				Case v.ToString.ToLower.Contains("radio")
					CType(v, RadioButton).Foreground = New SolidColorBrush(Media.Colors.White)
				Case v.ToString.ToLower.Contains("checkbox")
					CType(v, CheckBox).Foreground = New SolidColorBrush(Media.Colors.White)
				Case v.ToString.ToLower.Contains("treeviewitem")
					CType(v, TreeViewItem).Foreground = New SolidColorBrush(Media.Colors.White)
			End Select
		Next
	End Sub

	''' <summary>
	''' For example, PowerPoint 15 with a theme value of 2 makes text white, PowerPoint 16 needs 3,
	''' and an unlisted version such as 17 needs 4.
	''' </summary>
	Public Shared Sub SetForegroundColor(UC As Object)
		Select Case GetPowerPointMajorVersion()
			Case 12, 13, 14, 16
				If GetOfficeThemeColor() = 3 Then
					SetWhiteForeground(UC)
				End If
			Case 15
				If GetOfficeThemeColor() = 2 Then
					SetWhiteForeground(UC)
				End If
			Case Else
				If GetOfficeThemeColor() = 4 Then
					SetWhiteForeground(UC)
				End If
		End Select
	End Sub

	''' <summary>
	''' UC is typed Object, so Background is bound at run time. Unlike SetForegroundColor, version
	''' 16 accepts theme value 3 or 4, so version 16 with value 4 gets #E6E6E6 here but no white
	''' text.
	''' </summary>
	Public Shared Sub SetBackgroundColor(UC As Object)
		Select Case GetPowerPointMajorVersion()
			Case 12, 13, 14
				If GetOfficeThemeColor() = 3 Then
					UC.Background = CType(New System.Windows.Media.BrushConverter().ConvertFrom("#E6E6E6"), SolidColorBrush)
				End If
			Case 15
				If GetOfficeThemeColor() = 2 Then
					UC.Background = CType(New System.Windows.Media.BrushConverter().ConvertFrom("#E6E6E6"), SolidColorBrush)
				End If
			Case 16
				If GetOfficeThemeColor() = 3 Or GetOfficeThemeColor() = 4 Then
					UC.Background = CType(New System.Windows.Media.BrushConverter().ConvertFrom("#E6E6E6"), SolidColorBrush)
				End If
			Case Else
				If GetOfficeThemeColor() = 4 Then
					UC.Background = CType(New System.Windows.Media.BrushConverter().ConvertFrom("#E6E6E6"), SolidColorBrush)
				End If
		End Select
	End Sub
End Class

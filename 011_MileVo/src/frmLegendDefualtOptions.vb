' A form for editing the default style of each legend type. On load it lists every name in
' LegendDefaultSettings.LegendTypesArray, has each type's Globals.PresentationPro.Defaults entry
' read its registry values, and then selects "Task". Switching type first writes the color picker
' colors back to the type being left, then fills the controls from the new type's entry. Non-color
' control handlers write their value straight into the Defaults entry named by the current type
' text, so edits stay in memory until Accept calls SaveRegistryValues for every listed type. The
' shape style decides which fill pickers and whether the shape style tab page are shown.
Imports CyraVik
Imports System.Drawing

Public Class frmLegendDefualtOptions
    ''' <summary>
    ''' Type whose values the controls currently show, set only after a valid type change. Color
    ''' saving uses it instead of the combo text, because when TextChanged fires the text already
    ''' names the new type. It is unset before the first valid change.
    ''' </summary>
    Dim _currentLegendType As String

    Private Sub frmLegendDefualtOptions_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        cboLegendType.Items.Clear()
        cboLegendShapeStyle.Items.Clear()
        LoadColorPickers()

        ' Each type's registry values are read before the combo text is set below, so the first
        ' LoadDefaults shows stored values.
        For i = 0 To UBound(LegendDefaultSettings.LegendTypesArray)
            cboLegendType.Items.Add(LegendDefaultSettings.LegendTypesArray(i))
            Globals.PresentationPro.Defaults(LegendDefaultSettings.LegendTypesArray(i)).GetRegistryKeyValues()
        Next


        ' Setting the text raises cboLegendType_TextChanged, which loads this type's values into
        ' the controls if the text passes validation.
        cboLegendType.Text = "Task"

    End Sub

    Private Sub LoadColorPickers()
        WPFHelper.LoadColorPicker(Me.cpMainShapeFill)
        WPFHelper.LoadColorPicker(Me.cpLeftShapeFill)
        WPFHelper.LoadColorPicker(Me.cpRightShapeFill)
        WPFHelper.LoadColorPicker(Me.cpOutlineColor)
        WPFHelper.LoadColorPicker(Me.cpFontColor)
    End Sub


    Private Sub cboLegendType_TextChanged(sender As Object, e As EventArgs) Handles cboLegendType.TextChanged
        ' Colors are saved before _currentLegendType is updated, so they land on the type being
        ' left. Example: going from Task to Summary stores the pickers' colors in Task, then sets
        ' _currentLegendType to "Summary" and loads Summary's colors.
        If InputValidation.ComboBoxInputIsValidOption(Me.cboLegendType, True) = True Then
            TemporarilySaveColorSelections()
            Me._currentLegendType = Me.cboLegendType.Text
            Me.btnAccept.Enabled = True

            ' Setting control values here raises their change handlers, which write the same
            ' values back into the new type's entry, since the combo text already names it.
            LoadDefaults()

            SetFillColorControlsVisiility()
            SetGroupOptionsVisibility()
        Else
            Me.btnAccept.Enabled = False

        End If

    End Sub

    Private Sub SetFillColorControlsVisiility()
        ' A single fill color is shown when the trimmed, lower-cased type is timeline, milestone
        ' or milestone complete, or when the style text lacks "W/Bar" (a case-sensitive match).
        ' Example: type "Task" with a "W/Bar" style shows middle, left and right pickers, while
        ' "Milestone" with the same style shows one fill picker.
        If Trim(Me.cboLegendType.Text.ToLower) = "timeline" Or Trim(Me.cboLegendType.Text.ToLower) = "milestone" Or Trim(Me.cboLegendType.Text.ToLower) = "milestone complete" Or Not Me.cboLegendShapeStyle.Text.Contains("W/Bar") Then
            Me.lblMainShapeFill.Text = "Fill color:"
            Me.lblLeftShapeColorText.Visible = False
            Me.cpLeftShapeFill.Visibility = System.Windows.Visibility.Collapsed
            Me.lblRightShapeColorText.Visible = False
            Me.cpRightShapeFill.Visibility = System.Windows.Visibility.Collapsed

        Else
            Me.lblMainShapeFill.Text = "Middle shape color:"
            Me.lblLeftShapeColorText.Visible = True
            Me.cpLeftShapeFill.Visibility = System.Windows.Visibility.Visible
            Me.lblRightShapeColorText.Visible = True
            Me.cpRightShapeFill.Visibility = System.Windows.Visibility.Visible

        End If

    End Sub

    ''' <summary>
    ''' The tab count serves as the test for whether tpShapeStyle is present: it is added only when
    ''' there are 4 pages and removed only when there are 5, so repeated calls never add it twice or
    ''' remove another page.
    ''' </summary>
    Private Sub SetGroupOptionsVisibility()
        If Me.cboLegendShapeStyle.Text.Contains("W/Bar") Then
            If Me.tabOptions.TabCount = 4 Then
                Me.tabOptions.TabPages.Add(Me.tpShapeStyle)
                Me.tabOptions.SelectedTab = Me.tpShapeStyle
            End If
        Else
            If Me.tabOptions.TabCount = 5 Then
                Me.tabOptions.TabPages.Remove(Me.tpShapeStyle)
            End If
        End If

    End Sub
    Private Sub LoadDefaults()
        ' The style list is filled for the chosen type before the stored style is assigned below,
        ' so that style can match one of the listed options.
        ComboBoxPopulator.PopulateLegendShapeStyles(Me.cboLegendShapeStyle, Me.cboLegendType.Text)
        ComboBoxPopulator.PopulateCBFontSize(Me.cboFontSize)
        With Globals.PresentationPro.Defaults(Me.cboLegendType.Text)
            If .GradientFill = True Then
                Me.radGradientFill.Checked = True
            Else
                Me.radSolidFill.Checked = True
            End If


            Me.cpMainShapeFill.CurrentColor = ColorUtilities.ARGBtoSSIColor(.MainShapeARGB)
            Me.cpLeftShapeFill.CurrentColor = ColorUtilities.ARGBtoSSIColor(.LeftShapeARGB)
            Me.cpRightShapeFill.CurrentColor = ColorUtilities.ARGBtoSSIColor(.RightShapeARGB)


            If .IncludeOutline = True Then
                Me.radIncludeOutline.Checked = True
            Else
                Me.radNoOutline.Checked = True
            End If


            Me.cpOutlineColor.CurrentColor = ColorUtilities.ARGBtoSSIColor(.OutlineColorARGB)

            Me.numUpDownOutlineWidth.Value = .OutlineWidth
            Me.chkAddTopBevel.Checked = .TopBevel
            Me.chkAddshadow.Checked = .shadow
            Me.cboTextAlignment.Text = .TextAlignment
            Me.cpFontColor.CurrentColor = ColorUtilities.ARGBtoSSIColor(.FontColorARGB)

            ' The numeric font size is assigned as the combo text, which raises
            ' cboFontSize_TextChanged.
            Me.cboFontSize.Text = (.FontSize)
            Me.chkBold.Checked = .FontBold
            Me.chkItalic.Checked = .FontItalic
            Me.chkUnderline.Checked = .FontUnderline
            ' Assigning the style raises cboLegendShapeStyle_TextChanged, which stores it back and
            ' updates picker visibility and the shape style tab.
            Me.cboLegendShapeStyle.Text = .LegendShapeStyle


            Me.numCenterShapeRelativeSize.Value = .CenterShapeRelativeSize
            Me.numLeftShapeRotation.Value = .LeftShapeRotation
            Me.numRightShapeRotation.Value = .RightShapeRotation

        End With

        ' Visibility is recomputed once every value, including the shape style, is in place.
        Me.SetFillColorControlsVisiility()

    End Sub

    ''' <summary>
    ''' Colors have no change handlers, so they are gathered first. Every listed type is then saved,
    ''' not just the shown one, because edits to earlier types are held only in memory. A failure on
    ''' one type does not stop the rest and is reported through allSaved.
    ''' </summary>
    Private Sub btnAccept_Click(sender As Object, e As EventArgs) Handles btnAccept.Click
        If Me.InputIsOkay Then
            TemporarilySaveColorSelections()

            Dim allSaved As Boolean = True
            For i = 0 To Me.cboLegendType.Items.Count - 1
                Try
                    Globals.PresentationPro.Defaults(Me.cboLegendType.Items(i)).SaveRegistryValues()
                Catch ex As Exception
                    allSaved = False
                End Try
            Next
            If allSaved Then
                MsgBox("All default legend settings saved.", MsgBoxStyle.Information, "Presentation Professional")
            Else
                MsgBox("Some default legend settings could not be saved.", MsgBoxStyle.Exclamation, "Presentation Professional")
            End If
        Else
            MsgBox("Invalid input detected. Please correct input and try agian. Controls with " & _
                   "invalid input will be highlighted red.", MsgBoxStyle.Exclamation, "Presentation Professional")

        End If


    End Sub

    ''' <summary>
    ''' Input passes only if text alignment and shape style are valid list options and the font size
    ''' is numeric and at least 1. For example, 0.5 is stored by the font size handler but blocks
    ''' Accept here.
    ''' </summary>
    Private Function InputIsOkay() As Boolean
        Dim inputIsOk As Boolean = True
        If InputValidation.ComboBoxInputIsValidOption(Me.cboTextAlignment, True) = False Or
                InputValidation.ComboBoxInputIsValidOption(Me.cboLegendShapeStyle, True) = False Then
            inputIsOk = False

        End If

        If InputValidation.InputIsNumeric(Me.cboFontSize.Text) = False Then
            inputIsOk = False
        ElseIf CDbl(Me.cboFontSize.Text) < 1 Then
            inputIsOk = False
        End If

        Return inputIsOk
    End Function

    ''' <summary>
    ''' Picker RGB values are converted to ARGB and stored in the _currentLegendType entry. Any
    ''' exception, such as a failed lookup, is swallowed and leaves the entry as it was.
    ''' </summary>
    Private Sub TemporarilySaveColorSelections()
        Try
            With Globals.PresentationPro.Defaults(_currentLegendType)
                .MainShapeARGB = ColorUtilities.RGBtoARGB(Me.cpMainShapeFill.CurrentColor.RGB)
                .LeftShapeARGB = ColorUtilities.RGBtoARGB(Me.cpLeftShapeFill.CurrentColor.RGB)
                .RightShapeARGB = ColorUtilities.RGBtoARGB(Me.cpRightShapeFill.CurrentColor.RGB)
                .OutlineColorARGB = ColorUtilities.RGBtoARGB(Me.cpOutlineColor.CurrentColor.RGB)
                .FontColorARGB = ColorUtilities.RGBtoARGB(Me.cpFontColor.CurrentColor.RGB)
            End With
        Catch ex As Exception

        End Try


    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' CheckedChanged fires on both radio buttons when the selection moves, so each handler writes
    ''' only when its own button becomes checked.
    ''' </summary>
    Private Sub radSolidFill_CheckedChanged(sender As Object, e As EventArgs) Handles radSolidFill.CheckedChanged
        Try
            If Me.radSolidFill.Checked = True Then
                Globals.PresentationPro.Defaults(Me.cboLegendType.Text).GradientFill = False

            End If
        Catch ex As Exception

        End Try


    End Sub

    Private Sub radGradientFill_CheckedChanged(sender As Object, e As EventArgs) Handles radGradientFill.CheckedChanged
        Try
            If Me.radGradientFill.Checked = True Then
                Globals.PresentationPro.Defaults(Me.cboLegendType.Text).GradientFill = True
            End If
        Catch ex As Exception

        End Try

    End Sub

    Private Sub radIncludeOutline_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles radIncludeOutline.CheckedChanged
        Try
            If Me.radIncludeOutline.Checked = True Then
                Globals.PresentationPro.Defaults(Me.cboLegendType.Text).IncludeOutline = True
            End If
        Catch ex As Exception

        End Try

    End Sub

    Private Sub radNoOutline_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radNoOutline.CheckedChanged
        Try
            If Me.radNoOutline.Checked = True Then
                Globals.PresentationPro.Defaults(Me.cboLegendType.Text).IncludeOutline = False
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Every ValueChanged writes the current value into the shown type's entry, including changes
    ''' made by LoadDefaults.
    ''' </summary>
    Private Sub numUpDownOutlineWidth_ValueChanged(sender As Object, e As EventArgs) Handles numUpDownOutlineWidth.ValueChanged
        Try
            Globals.PresentationPro.Defaults(Me.cboLegendType.Text).OutlineWidth = Me.numUpDownOutlineWidth.Value
        Catch ex As Exception

        End Try


    End Sub

    Private Sub chkAddTopBevel_CheckedChanged(sender As Object, e As EventArgs) Handles chkAddTopBevel.CheckedChanged
        Try
            Globals.PresentationPro.Defaults(Me.cboLegendType.Text).TopBevel = Me.chkAddTopBevel.Checked
        Catch ex As Exception

        End Try

    End Sub

    Private Sub chkAddshadow_CheckedChanged(sender As Object, e As EventArgs) Handles chkAddshadow.CheckedChanged
        Try
            Globals.PresentationPro.Defaults(Me.cboLegendType.Text).shadow = Me.chkAddshadow.Checked
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Alignment text is stored only when it is a valid option, so partly typed text leaves the
    ''' stored value unchanged.
    ''' </summary>
    Private Sub cboTextAlignment_TextChanged(sender As Object, e As EventArgs) Handles cboTextAlignment.TextChanged
        If InputValidation.ComboBoxInputIsValidOption(Me.cboTextAlignment, True) = True Then
            Try
                Globals.PresentationPro.Defaults(Me.cboLegendType.Text).TextAlignment = Me.cboTextAlignment.Text
            Catch ex As Exception

            End Try

        End If
    End Sub

    ''' <summary>
    ''' Numeric text above 0 turns the box white and is stored. Numeric text of 0 or less turns it
    ''' pink and is not stored. Non-numeric text changes neither color nor value. Example: "12"
    ''' stores 12.0, while "0" turns the box pink.
    ''' </summary>
    Private Sub cboFontSize_TextChanged(sender As Object, e As EventArgs) Handles cboFontSize.TextChanged
        If InputValidation.InputIsNumeric(Me.cboFontSize.Text) = True Then
            Try
                If CDbl(Me.cboFontSize.Text) > 0 Then
                    Me.cboFontSize.BackColor = ColorTranslator.FromHtml("#FFF")
                    Globals.PresentationPro.Defaults(Me.cboLegendType.Text).FontSize = CDbl(Me.cboFontSize.Text)
                Else
                    Me.cboFontSize.BackColor = ColorTranslator.FromHtml("#FF9999")
                End If
            Catch ex As Exception

            End Try
        End If

    End Sub

    Private Sub chkBold_CheckedChanged(sender As Object, e As EventArgs) Handles chkBold.CheckedChanged
        Try
            Globals.PresentationPro.Defaults(Me.cboLegendType.Text).FontBold = Me.chkBold.Checked
        Catch ex As Exception

        End Try


    End Sub

    Private Sub chkItalic_CheckedChanged(sender As Object, e As EventArgs) Handles chkItalic.CheckedChanged
        Try
            Globals.PresentationPro.Defaults(Me.cboLegendType.Text).FontItalic = Me.chkItalic.Checked
        Catch ex As Exception

        End Try


    End Sub

    Private Sub chkUnderline_CheckedChanged(sender As Object, e As EventArgs) Handles chkUnderline.CheckedChanged
        Try
            Globals.PresentationPro.Defaults(Me.cboLegendType.Text).FontUnderline = Me.chkUnderline.Checked
        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' Prompts again until the name is accepted or left empty, and an empty name ends the loop
    ''' without adding anything. Names may have at most 50 characters and no '/' or ','. Duplicates
    ''' are checked against LegendTypesArray ignoring case, so "task" counts as "Task" when that
    ''' name is listed.
    ''' </summary>
    Private Sub btnAddNewLegendType_Click(sender As Object, e As EventArgs) Handles btnAddNewLegendType.Click
        Dim newLegendName As String
        Dim goodNewLegendName As Boolean = False
        Do
            newLegendName = InputBox("Please enter the name of your custom legend", "Add custom legend")
            If newLegendName = "" Then
                goodNewLegendName = True
            ElseIf newLegendName.Length <= 50 And Not newLegendName.Contains("/") And Not newLegendName.Contains(",") Then

                If Not LegendDefaultSettings.LegendTypesArray.Contains(newLegendName, System.StringComparer.CurrentCultureIgnoreCase) Then
                    Globals.PresentationPro.Defaults.AddNewLegendDefaults(newLegendName)
                    Me.cboLegendType.Items.Add(newLegendName)
                    Globals.Ribbons.Ribbon1.PopulateLegendTypes()
                    ' Selecting the new name raises TextChanged, which loads the defaults just
                    ' created for it.
                    Me.cboLegendType.Text = newLegendName
                    goodNewLegendName = True

                Else
                    MsgBox("The custom legend you are trying to add already exists. Please enter a different name", MsgBoxStyle.Exclamation, "Presentation Professional")
                    goodNewLegendName = False

                End If

            Else
                MsgBox("Custom legends cannot exceed 50 characters in length and cannot contain '/', or ',' characters")
                goodNewLegendName = False

            End If
        Loop Until goodNewLegendName

    End Sub

    ''' <summary>
    ''' The seven built-in types are compared in lower case and cannot be removed. Any other type,
    ''' once confirmed, is removed from the registry and the list, the form falls back to "Task",
    ''' and the ribbon's type list is rebuilt.
    ''' </summary>
    Private Sub btnRemoveLegendType_Click(sender As Object, e As EventArgs) Handles btnRemoveLegendType.Click
        If Me.cboLegendType.Text.ToLower <> "task" And Me.cboLegendType.Text.ToLower <> "summary" And Me.cboLegendType.Text.ToLower <> "milestone" And _
            Me.cboLegendType.Text.ToLower <> "timeline" And Me.cboLegendType.Text.ToLower <> "task complete" And Me.cboLegendType.Text.ToLower <> "summary complete" And _
            Me.cboLegendType.Text.ToLower <> "milestone complete" Then
            If MsgBox("Are you sure you want to remove the legend type " & Me.cboLegendType.Text & " from memory?", vbYesNo Or vbQuestion, "Presentation Professional") = vbYes Then
                Globals.PresentationPro.Defaults(Me.cboLegendType.Text).RemoveLegendTypeFromRegistry()
                Me.cboLegendType.Items.Remove(Me.cboLegendType.Text)
                Me.cboLegendType.Text = "Task"
                Globals.Ribbons.Ribbon1.PopulateLegendTypes()
            End If
        Else
            MsgBox("You cannot remove the legend type " & Me.cboLegendType.Text & ".", MsgBoxStyle.Exclamation, "Presentation Professional")
        End If
    End Sub

    ''' <summary>
    ''' The style is stored only when it is a valid option, but visibility and the shape style tab
    ''' are updated on every text change.
    ''' </summary>
    Private Sub cboLegendShapeStyle_TextChanged(sender As Object, e As EventArgs) Handles cboLegendShapeStyle.TextChanged
        If InputValidation.ComboBoxInputIsValidOption(Me.cboLegendShapeStyle, True) = True Then
            Globals.PresentationPro.Defaults(Me.cboLegendType.Text).LegendShapeStyle = Me.cboLegendShapeStyle.Text
        End If
        SetFillColorControlsVisiility()
        SetGroupOptionsVisibility()
    End Sub

    ''' <summary>
    ''' These shape style values, like the other numeric handlers, are written on every change into
    ''' the entry named by the current type text.
    ''' </summary>
    Private Sub numCenterShapeRelativeSize_ValueChanged(sender As Object, e As EventArgs) Handles numCenterShapeRelativeSize.ValueChanged
        Try
            Globals.PresentationPro.Defaults(Me.cboLegendType.Text).CenterShapeRelativeSize = Me.numCenterShapeRelativeSize.Value
        Catch ex As Exception

        End Try
    End Sub

    Private Sub numLeftShapeRotation_ValueChanged(sender As Object, e As EventArgs) Handles numLeftShapeRotation.ValueChanged
        Try
            Globals.PresentationPro.Defaults(Me.cboLegendType.Text).LeftShapeRotation = Me.numLeftShapeRotation.Value
        Catch ex As Exception

        End Try
    End Sub

    Private Sub numRightShapeRotation_ValueChanged(sender As Object, e As EventArgs) Handles numRightShapeRotation.ValueChanged
        Try
            Globals.PresentationPro.Defaults(Me.cboLegendType.Text).RightShapeRotation = Me.numRightShapeRotation.Value
        Catch ex As Exception

        End Try
    End Sub
End Class

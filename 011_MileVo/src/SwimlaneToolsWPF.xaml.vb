' Provides a WPF task pane that collects swimlane options (text direction, margins, fill, outline
' and font) and builds a swimlane on the active PowerPoint slide when Make is clicked. Loading
' fills the three color pickers and the font size list. LoadTaskPane also caps the left margin
' from the active slide's timeline, and it applies the saved swimlane defaults only on its first
' call, which _firstTimeOpening tracks. Clicking Make validates the input, opens an undo entry,
' packs the control values into a ShapeStyles, and passes them to one of two Swimlane
' constructors, chosen by the auto margin/height checkbox. Margins and heights are entered in
' inches and converted to points at 72 per inch.
Imports System.Drawing
Imports System.Windows
Imports CyraVik.WPF.Extended

Public Class SwimlaneToolsWPF : Inherits SSIUserControl
    Implements ITaskPane

    ''' <summary>
    ''' Cleared after the first LoadTaskPane call, so later reopenings keep the user's last entries
    ''' instead of resetting them to defaults.
    ''' </summary>
    Private _firstTimeOpening As Boolean = True

#Region "Form Events"

#Region "Form Initialization"
    ''' <summary>
    ''' The pickers must be loaded before LoadDefaultSettings assigns CurrentColor to them, and the
    ''' font size list must be filled before a default size is shown in it.
    ''' </summary>
    Private Sub UserControl_Loaded(sender As Object, e As RoutedEventArgs)
        LoadColorPickers()
        PopulateComboBoxes()
    End Sub

#End Region

#End Region


#Region "Form Methods"

#Region "Load and Default Settings"

    Public Sub LoadTaskPane() Implements ITaskPane.LoadTaskPane
        LoadColorPickers()
        GetSwimlaneLeftMarginMax()

        If _firstTimeOpening Then
            LoadDefaultSettings()
            _firstTimeOpening = False
        End If

    End Sub

    ''' <summary>
    ''' Copies the stored swimlane defaults into the controls. The top margin, height and left
    ''' margin are set to fixed values rather than read from defaults, and auto-determine is always
    ''' switched back on.
    ''' </summary>
    Public Sub LoadDefaultSettings() Implements ITaskPane.LoadDefaultSettings
        With Globals.PresentationPro.Defaults.SwimlaneDefaults
            'Text directions
            If .VerticalText Then
                radTextDirectionVertical.IsChecked = True
            Else
                radTextDirectionHorizontal.IsChecked = True
            End If

            'Margins
            numTopMargin.Value = 0
            numSwimalneHeight.Value = 3
            numSwimlaneLeftMargin.Value = 0
            chkAutoDetermineMarginAndHeight.IsChecked = True

            'Shape Styles
            If .Gradient Then
                radGradientFill.IsChecked = True
            Else
                radSolidFill.IsChecked = True
            End If
            cpSwimlaneColor.CurrentColor = ColorUtilities.ARGBtoSSIColor(.SwimlaneFillColorARGB)

            If .Outline Then
                radIncludeOutline.IsChecked = True
            Else
                radNoOutline.IsChecked = True
            End If

            cpOutlineColor.CurrentColor = ColorUtilities.ARGBtoSSIColor(.OutlineColorARGB)
            numOutlineWeight.Value = .OutlineWidth
            chkAddBevel.IsChecked = .Bevel
            chkAddShadow.IsChecked = .shadow
            cpFontColor.CurrentColor = ColorUtilities.ARGBtoSSIColor(.FontColorARGB)
            cboFontSize.Text = .FontSize
            chkFontBold.IsChecked = .FontBold
            chkFontItalic.IsChecked = .FontItalic
            chkFontUnderline.IsChecked = .FontUnderline
        End With
    End Sub

    ''' <summary>
    ''' The timeline's LeftMargin is in points, so dividing by 72 gives inches. For example, a
    ''' 144-point margin caps the input at 2 inches. If the active slide has no timeline, the
    ''' existing maximum is left unchanged.
    ''' </summary>
    Public Sub GetSwimlaneLeftMarginMax()
        Dim CurrentTimeline As Timeline = Timeline.ReturnTimelineObject(PPTUtilities.GetActivePpt(),
                                                                        PPTUtilities.GetActiveSlideID())
        If CurrentTimeline IsNot Nothing Then
            numSwimlaneLeftMargin.Maximum = CurrentTimeline.LeftMargin / 72 '72 points to an inch
        End If
    End Sub

#End Region

#Region "ComboBox Population"

    Public Sub PopulateComboBoxes() Implements ITaskPane.PopulateComboBoxes
        ComboBoxPopulator.PopulateCBFontSize(cboFontSize)
    End Sub

#End Region

#Region "Color Pickers"

    Public Sub LoadColorPickers() Implements ITaskPane.LoadColorPickers
        WPFHelper.LoadColorPicker(cpSwimlaneColor)
        WPFHelper.LoadColorPicker(cpOutlineColor)
        WPFHelper.LoadColorPicker(cpFontColor)
    End Sub
#End Region

#Region "Background Color"

    Public Sub LoadBackgroundColor() Implements ITaskPane.LoadBackgroundColor

    End Sub

#End Region

#End Region

#Region "Main Process"

    Private Sub MakeSwimlane()
        If Not InputIsOkay() Then Exit Sub
        ' Makes the shapes created below undoable as a single PowerPoint undo step.
        Globals.PresentationPro.PPTApp.StartNewUndoEntry()

        'shapestyles
        Dim SwimlaneShapeStyles As New ShapeStyles("Rectangle", radGradientFill.IsChecked, 0,
                                                    cpSwimlaneColor.CurrentColor.RGB, 0,
                                                    radIncludeOutline.IsChecked, cpOutlineColor.CurrentColor.RGB,
                                                    numOutlineWeight.Value, chkAddBevel.IsChecked,
                                                    chkAddShadow.IsChecked, cpFontColor.CurrentColor.RGB,
                                                    CDbl(cboFontSize.Text), "Center", chkFontBold.IsChecked,
                                                    chkFontItalic.IsChecked, chkFontUnderline.IsChecked)


        ' In auto mode, the left margin is passed in inches, rounded to two decimals, and the top
        ' margin and height inputs are ignored. Otherwise, the top margin and height are converted
        ' to points (a 3-inch height becomes 216 points), and the left margin input is not passed.
        If chkAutoDetermineMarginAndHeight.IsChecked Then
            Dim SwimlaneSlideMaster As New Swimlane(PPTUtilities.GetActivePpt(), PPTUtilities.GetActiveSlideID(),
                                                    txtSwimlaneText.Text, radTextDirectionVertical.IsChecked,
                                                    Math.Round(CDbl(numSwimlaneLeftMargin.Value), 2), SwimlaneShapeStyles)
        Else
            Dim SwimlaneSlideMaster As New Swimlane(PPTUtilities.GetActivePpt(), PPTUtilities.GetActiveSlideID(),
                                                    txtSwimlaneText.Text, radTextDirectionVertical.IsChecked,
                                                    SwimlaneShapeStyles, numTopMargin.Value * 72,
                                                    numSwimalneHeight.Value * 72)
        End If
    End Sub

#Region "Input Validation"

    ''' <summary>
    ''' Gathers every failed check into one message instead of stopping at the first. If any check
    ''' fails, it shows a critical message box and returns False, so MakeSwimlane exits before
    ''' creating an undo entry.
    ''' </summary>
    Private Function InputIsOkay() As Boolean
        Dim ErrorCount As Integer = 0
        Dim ErrorMsg As String
        Dim IsOkay As Boolean = False

        ErrorMsg = "Please correct your input for the following items: " & ControlChars.NewLine

        'Validate Font Size
        If Not InputValidation.FontSizeIsOkay(cboFontSize.Text) Then
            ErrorCount += 1
            ErrorMsg &= ControlChars.NewLine & "Invalid font size."
        End If

        ' Selected task shapes are required only in auto mode. Because And does not short-circuit,
        ' the selection check still runs when auto mode is off.
        If chkAutoDetermineMarginAndHeight.IsChecked And Not Task.TaskShapesAreSelected() Then
            ErrorMsg &= ControlChars.NewLine & "No task shapes have been selected."
            ErrorCount += 1
        End If

        If ErrorCount > 0 Then
            MsgBox(ErrorMsg, MsgBoxStyle.Critical, "BRASATEC Presentation Professional")
            IsOkay = False
        Else
            IsOkay = True
        End If

        Return IsOkay
    End Function

#End Region

    Private Sub btnMake_Click(sender As Object, e As RoutedEventArgs) Handles btnMake.Click
        MakeSwimlane()
    End Sub

#End Region
End Class

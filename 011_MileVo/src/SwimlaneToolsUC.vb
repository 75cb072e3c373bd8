' Collects swimlane settings from the controls on this panel, checks them, and builds a swimlane
' on the active PowerPoint slide. The first call to LoadSwimlaneTools fills the controls from the
' stored swimlane defaults. The Load event measures screen DPI into the shared ScalePct, wraps
' each card in a UCSplitContainer and then places the make button. Clicking make runs InputIsOkay,
' opens an undo entry, packs the styles into ShapeStyles and builds a Swimlane either from the
' selected task shapes or from the entered margin and height. The other handlers keep enabled
' states, colors and placeholder text in step with the inputs.
Imports Microsoft.Office.Interop.PowerPoint

Public Class SwimlaneToolsUC
    ''' <summary>
    ''' Stays True until LoadSwimlaneTools first runs. While True, spltShapeStyles_SizeChanged skips
    ''' its height bookkeeping.
    ''' </summary>
    Private firstTimeOpening As Boolean = True

    Private basicsSplitContainer As UCSplitContainer
    Private marginAndHeightSplitContainer As UCSplitContainer
    Private shapeStylesSplitContainer As UCSplitContainer
    Private shapeFillSplitContainer As UCSplitContainer
    Private shapeOutlineSplitContainer As UCSplitContainer
    Private shapeEffectsSplitContainer As UCSplitContainer

    ''' <summary>
    ''' Defaults are applied only on the first call, so later calls keep whatever the user has
    ''' already changed.
    ''' </summary>
    Public Sub LoadSwimlaneTools()
        If firstTimeOpening Then
            LoadSwimlaneDefaults()
        End If
        firstTimeOpening = False
    End Sub

    ''' <summary>
    ''' Each stored Boolean picks one radio button of a pair. Colors stored as ARGB integers go into
    ''' label back colors, and btnMake_Click reads those labels back as the chosen colors.
    ''' </summary>
    Private Sub LoadSwimlaneDefaults()
        'Colors and fills 
        If Globals.PresentationPro.Defaults.SwimlaneDefaults.VerticalText = True Then
            radVerticalText.Checked = True
        Else
            radHorizontalText.Checked = True
        End If

        If Globals.PresentationPro.Defaults.SwimlaneDefaults.Gradient = True Then
            radGradientFill.Checked = True
        Else
            radSolidFill.Checked = True
        End If

        lblFillColor.BackColor = Color.FromArgb(Globals.PresentationPro.Defaults.SwimlaneDefaults.SwimlaneFillColorARGB)

        If Globals.PresentationPro.Defaults.SwimlaneDefaults.Outline = True Then
            radIncludeOutline.Checked = True
        Else
            radNoOutline.Checked = True
        End If

        numUpDownOutlineWidth.Value = CDec(Globals.PresentationPro.Defaults.SwimlaneDefaults.OutlineWidth)
        lblOutlineColor.BackColor = Color.FromArgb(Globals.PresentationPro.Defaults.SwimlaneDefaults.OutlineColorARGB)

        chkAddTopBevel.Checked = Globals.PresentationPro.Defaults.SwimlaneDefaults.Bevel
        chkAddshadow.Checked = Globals.PresentationPro.Defaults.SwimlaneDefaults.shadow

        lblFontColor.BackColor = Color.FromArgb(Globals.PresentationPro.Defaults.SwimlaneDefaults.FontColorARGB)

        ' Font size is written as text because the combo box is editable; cboFontSize_TextChanged
        ' then checks it and colors it.
        cboFontSize.Text = CStr(Globals.PresentationPro.Defaults.SwimlaneDefaults.FontSize)
        chkBold.Checked = Globals.PresentationPro.Defaults.SwimlaneDefaults.FontBold
        chkItalic.Checked = Globals.PresentationPro.Defaults.SwimlaneDefaults.FontItalic
        chkUnderline.Checked = Globals.PresentationPro.Defaults.SwimlaneDefaults.FontUnderline
    End Sub

    ''' <summary>
    ''' Places btnMake 5 scaled pixels below the bottom of the styles card; a card at top 200 with
    ''' height 300 at ScalePct 1 puts the button at 505. ScalePct must already be set by the Load
    ''' handler.
    ''' </summary>
    Public Sub MoveMainButton()
        'Scale button location and size
        btnMake.Top = CInt(spltShapeStyles.Top + spltShapeStyles.Height + 5 * Globals.PresentationPro.ScalePct)

        ' Scaled displays get an extra 10 scaled pixels, so at a ScalePct of 1.5 the button moves
        ' down another 15.
        If Globals.PresentationPro.ScalePct <> 1 Then
            btnMake.Top = CInt(btnMake.Top + 10 * Globals.PresentationPro.ScalePct)
        End If
    End Sub

    Private Sub SwimlaneToolsUC_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim gr As Graphics = Me.CreateGraphics
        ' Horizontal DPI relative to 96, so a 192 DPI screen gives 2. The sizes in this control
        ' are multiplied by this value.
        Globals.PresentationPro.ScalePct = gr.DpiX / 96
        gr.Dispose()

        'Bring cards to front
        spltBasics.BringToFront()
        spltMarginAndHeight.BringToFront()
        spltShapeStyles.BringToFront()
        spltShapeFill.BringToFront()
        spltShapeOutline.BringToFront()
        spltShapeEffects.BringToFront()
        btnMake.BringToFront()

        ' Basics and ShapeFill keep panel 2 open; the margin, outline, effects and styles cards
        ' start with panel 2 collapsed.
        basicsSplitContainer = New UCSplitContainer(spltBasics)
        marginAndHeightSplitContainer = New UCSplitContainer(spltMarginAndHeight)
        marginAndHeightSplitContainer.CollapsePanel2()

        shapeFillSplitContainer = New UCSplitContainer(spltShapeFill)
        ' Fill splitter sits at 25 scaled pixels, 50 at ScalePct 2.
        spltShapeFill.SplitterDistance = CInt(25 * Globals.PresentationPro.ScalePct)

        shapeOutlineSplitContainer = New UCSplitContainer(spltShapeOutline)
        shapeOutlineSplitContainer.CollapsePanel2()

        shapeEffectsSplitContainer = New UCSplitContainer(spltShapeEffects)
        shapeEffectsSplitContainer.CollapsePanel2()

        shapeStylesSplitContainer = New UCSplitContainer(spltShapeStyles)
        shapeStylesSplitContainer.CollapsePanel2()

        ComboBoxPopulator.PopulateCBFontSize(cboFontSize)

        ' Called last so it sees the styles card's size after its collapse.
        MoveMainButton()
    End Sub

    ''' <summary>
    ''' With selected tasks, btnMake_Click passes no margin or height, so these inputs are disabled
    ''' to match.
    ''' </summary>
    Private Sub chkUseSelectedTasksForSwimlane_CheckedChanged(sender As Object, e As EventArgs) Handles chkUseSelectedTasksForSwimlane.CheckedChanged
        If chkUseSelectedTasksForSwimlane.Checked = True Then
            numUpDownTopMargin.Enabled = False
            numUpDownHeight.Enabled = False
        Else
            numUpDownTopMargin.Enabled = True
            numUpDownHeight.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Re-raises the style cards after the tab is resized so they stay above the tab's other
    ''' controls.
    ''' </summary>
    Private Sub tabShapeStyles_SizeChanged(sender As Object, e As EventArgs) Handles tabShapeStyles.SizeChanged
        'Keep cards at the front
        spltShapeFill.BringToFront()
        spltShapeOutline.BringToFront()
        spltShapeEffects.BringToFront()
    End Sub

    ''' <summary>
    ''' While panel 2 is open and the defaults have been loaded, records its height (card height
    ''' minus splitter distance) in the wrapper. At ScalePct 1 another 10 is taken off: height 400
    ''' with splitter 100 gives 290. Any exception is swallowed, so a resize never raises an error.
    ''' </summary>
    Private Sub spltShapeStyles_SizeChanged(sender As Object, e As EventArgs) Handles spltShapeStyles.SizeChanged
        'Resize split container so that it stays at the bottom
        If spltShapeStyles.Panel2Collapsed = False And firstTimeOpening = False Then
            Try
                shapeStylesSplitContainer.Panel2ExpandedHeight = spltShapeStyles.Height - spltShapeStyles.SplitterDistance

                If Globals.PresentationPro.ScalePct = 1 Then
                    shapeStylesSplitContainer.Panel2ExpandedHeight = CInt(shapeStylesSplitContainer.Panel2ExpandedHeight - 10 * Globals.PresentationPro.ScalePct)
                End If

            Catch ex As Exception

            End Try
        End If
    End Sub

    ''' <summary>
    ''' Both radio buttons route here. Reading radIncludeOutline alone settles the state for either
    ''' event.
    ''' </summary>
    Private Sub Outline_CheckedChanged(sender As Object, e As EventArgs) Handles radNoOutline.CheckedChanged, radIncludeOutline.CheckedChanged
        'Disable outline options if no outline
        If radIncludeOutline.Checked = True Then
            btnSelectOutlineColor.Enabled = True
            numUpDownOutlineWidth.Enabled = True
        Else
            btnSelectOutlineColor.Enabled = False
            numUpDownOutlineWidth.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Clears the text only while it still equals the exact placeholder, so edited text survives a
    ''' click.
    ''' </summary>
    Private Sub txtTaskText_Click(sender As Object, e As EventArgs) Handles txtSwimlaneText.Click
        If txtSwimlaneText.Text = "This is the text that will appear on the shape." Then
            txtSwimlaneText.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' One handler serves three buttons, and the sender's Name picks the label. The picker starts
    ''' with the label's current color, and the label takes whatever lblSelectedColor holds once the
    ''' dialog closes.
    ''' </summary>
    Private Sub btnSelectFillColor_Click(sender As Object, e As EventArgs) Handles btnSelectFillColor.Click, btnSelectOutlineColor.Click, btnSelectFontColor.Click
        Dim frmColorPicker As New frmColorPicker

        Select Case DirectCast(sender, Button).Name
            Case "btnSelectFillColor"
                'Show ColorPicker
                frmColorPicker.lblSelectedColor.BackColor = lblFillColor.BackColor
                frmColorPicker.ShowDialog()

                'Get color
                lblFillColor.BackColor = frmColorPicker.lblSelectedColor.BackColor
            Case "btnSelectOutlineColor"
                'Show ColorPicker
                frmColorPicker.lblSelectedColor.BackColor = lblOutlineColor.BackColor
                frmColorPicker.ShowDialog()

                'Get color
                lblOutlineColor.BackColor = frmColorPicker.lblSelectedColor.BackColor
            Case "btnSelectFontColor"
                'Show ColorPicker
                frmColorPicker.lblSelectedColor.BackColor = lblFontColor.BackColor
                frmColorPicker.ShowDialog()

                'Get color
                lblFontColor.BackColor = frmColorPicker.lblSelectedColor.BackColor
        End Select
        ' Forms shown with ShowDialog are not disposed on close, so it is released here.
        frmColorPicker.Dispose()
    End Sub

    Private Sub btnMake_Click(sender As Object, e As EventArgs) Handles btnMake.Click

        ' Nothing is created unless validation passes. The undo entry lets the user undo the
        ' swimlane as one step.
        If InputIsOkay() = True Then
            'Start new undo entry
            Globals.PresentationPro.PPTApp.StartNewUndoEntry()

            ' Label colors are converted from ARGB to RGB. Shape type "Rectangle" and alignment
            ' "Center" are fixed. CDbl on the font text relies on InputIsOkay having accepted it.
            Dim swimlaneStyles As ShapeStyles = New ShapeStyles("Rectangle",
                                                            radGradientFill.Checked, 0, ColorUtilities.ARGBToRGB(lblFillColor.BackColor.ToArgb),
                                                            0, radIncludeOutline.Checked, ColorUtilities.ARGBToRGB(lblOutlineColor.BackColor.ToArgb), CType(numUpDownOutlineWidth.Value, Double), chkAddTopBevel.Checked,
                                                            chkAddshadow.Checked, ColorUtilities.ARGBToRGB(lblFontColor.BackColor.ToArgb), CDbl(cboFontSize.Text), "Center", chkBold.Checked,
                                                            chkItalic.Checked, chkUnderline.Checked)

            ' The task branch passes 0.0 where the other branch passes margin and height. Those
            ' values are multiplied by 72, PowerPoint's points per inch, so 1.5 becomes 108.
            ' Neither Swimlane instance is kept after construction.
            If chkUseSelectedTasksForSwimlane.Checked = True Then
                'Automatically go off selected shapes
                'User can manually change top margin and height by dragging swimlane after making
                Dim SwimlaneUsingTasks As Swimlane = New Swimlane(PPTUtilities.GetActivePpt(), PPTUtilities.GetActiveSlideID(),
                                                                    txtSwimlaneText.Text, radVerticalText.Checked, 0.0, swimlaneStyles)
            Else
                'Use entered margin and height
                Dim SwimlaneUsingEnteredVals As Swimlane = New Swimlane(PPTUtilities.GetActivePpt(), PPTUtilities.GetActiveSlideID(),
                                                                    txtSwimlaneText.Text, radVerticalText.Checked, swimlaneStyles, CDbl(numUpDownTopMargin.Value * 72),
                                                                    CDbl(numUpDownHeight.Value * 72))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Counts problems and appends each to one message. The counter and message are handed to
    ''' CheckControlInput to extend. Returns True only when the count is zero; otherwise one message
    ''' box lists every problem.
    ''' </summary>
    Private Function InputIsOkay() As Boolean
        Dim numICerrors As Integer = 0 'number of input control errors
        Dim strError As String = "Please correct your input for the following items: " & vbNewLine
        Dim blnInputIsOkay As Boolean = False

        'FONT SIZE
        'This section accomodates various font size decimals
        InputValidation.CheckControlInput(cboFontSize, "Font size", numICerrors, strError, True)

        If InputValidation.FontSizeIsOkay(cboFontSize.Text) = False Then
            numICerrors += 1
            strError &= vbNewLine & "Invalid font size."
            cboFontSize.BackColor = ColorTranslator.FromHtml("#FF9999")
        End If

        'Selected task shapes
        If chkUseSelectedTasksForSwimlane.Checked = True And TaskShapesAreSelected() = False Then
            strError &= vbNewLine & "No task shapes have been selected."
            numICerrors += 1
        End If

        'OUTPUT MESSAGE BOX?
        If numICerrors > 0 Then
            'Error
            MsgBox(strError, MsgBoxStyle.Critical, "BRASATEC Presentation Professional")
            blnInputIsOkay = False
        Else
            blnInputIsOkay = True
        End If

        Return blnInputIsOkay
    End Function

    ''' <summary>
    ''' True as soon as a selected shape's lower-cased name contains the marker text. The loop stops
    ''' at the first match, and a Nothing range gives False.
    ''' </summary>
    Private Function TaskShapesAreSelected() As Boolean
        Dim theSRange As ShapeRange = ShapeUtilities.GetSelectedShapes
        Dim blnSelected As Boolean = False

        If Not theSRange Is Nothing Then
            For Each S As Shape In theSRange
                If S.Name.ToLower.Contains("brasatec task shape") Then
                    blnSelected = True
                    Exit For
                End If
            Next
        End If

        Return blnSelected
    End Function

    'VALIDATION
    Private Sub cboFontSize_TextChanged(sender As Object, e As EventArgs) Handles cboFontSize.TextChanged
        ' Live check while typing: invalid text gets the error highlight, and valid text turns the
        ' box white again.
        If InputValidation.FontSizeIsOkay(cboFontSize.Text) = False Then
            cboFontSize.BackColor = ColorTranslator.FromHtml("#FF9999")
        Else
            cboFontSize.BackColor = Color.White
        End If
    End Sub

End Class

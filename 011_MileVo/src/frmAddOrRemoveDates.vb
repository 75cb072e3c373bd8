''' <summary>
''' Adds or removes start and finish date labels on the selected task shapes of the active
''' PowerPoint slide. On load, and whenever the slide selection changes while the form is visible,
''' the date format list is refilled to match the active slide's timeline format. The four
''' checkboxes are linked so that each side shows either the start date or the finish date, never
''' both. Both buttons use one shared update routine: adding passes the checkbox states and the
''' chosen format, and removing passes all false with an empty format.
''' </summary>
Public Class frmAddOrRemoveDates

    ''' <summary>
    ''' Declared WithEvents so the slide selection event can be handled; it is only set in Load, so
    ''' no events arrive before then.
    ''' </summary>
    Private WithEvents _pptApp As Microsoft.Office.Interop.PowerPoint.Application

    Private Sub frmAddOrRemoveDates_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        _pptApp = Globals.PresentationPro.PPTApp

        PopulateDateFormatCombobox()

    End Sub

    Private Sub PopulateDateFormatCombobox()

        Dim selectedTimeline As Timeline = Timeline.ReturnTimelineObject(PPTUtilities.GetActivePpt, PPTUtilities.GetActiveSlideID)

        Try
            ' Matching ignores case, so "Monthly & Daily" selects the daily list. Any other
            ' format, or a failure while reading it (such as a timeline that was not returned),
            ' falls back to the short formats.
            Select Case selectedTimeline.TimelineFormat.ToLower
                Case "monthly & daily", "daily"
                    ComboBoxPopulator.PopulateDateFormatDaily(Me.cboDisplayDateFormat)
                    cboDisplayDateFormat.Text = Globals.PresentationPro.Defaults.TaskDefaults.DailyDateFormat
                Case "daily & hourly", "hourly"
                    ComboBoxPopulator.PopulateDateFormatHourly(Me.cboDisplayDateFormat)
                    cboDisplayDateFormat.Text = Globals.PresentationPro.Defaults.TaskDefaults.HourlyDateFormat
                Case Else
                    ComboBoxPopulator.PopulateDateFormatShort(Me.cboDisplayDateFormat)
                    cboDisplayDateFormat.Text = Globals.PresentationPro.Defaults.TaskDefaults.ShortDateFormat
            End Select
        Catch ex As Exception
            ComboBoxPopulator.PopulateDateFormatShort(Me.cboDisplayDateFormat)
            cboDisplayDateFormat.Text = Globals.PresentationPro.Defaults.TaskDefaults.ShortDateFormat
        End Try

    End Sub
    Private Sub btnAddDates_Click(sender As Object, e As EventArgs) Handles btnAddDates.Click

        ' Only adding checks the format; removing sends an empty format and skips this check.
        If InputIsOkay() Then
            SetDatesOnSelectedShapes(chkStartDateLeft.Checked, chkFinishDateLeft.Checked, chkStartDateRight.Checked, chkFinishDateRight.Checked, cboDisplayDateFormat.Text)
        Else
            MsgBox("Please select a valid date format option.", MsgBoxStyle.Critical, "Presentation Professional")
        End If

    End Sub

    Private Function InputIsOkay() As Boolean

        If InputValidation.ComboBoxInputIsValidOption(Me.cboDisplayDateFormat, True) Then
            Return True
        Else
            Return False
        End If

    End Function

    Private Sub chkStartDateLeft_CheckedChanged(sender As Object, e As EventArgs) Handles chkFinishDateLeft.CheckedChanged, chkStartDateLeft.CheckedChanged, chkStartDateRight.CheckedChanged, chkFinishDateRight.CheckedChanged

        ' Dispatch uses the control's Name, so renaming a checkbox breaks its pairing. Unchecking
        ' the partner raises this handler again, but because the partner is now unchecked, nothing
        ' more changes.
        Select Case DirectCast(sender, CheckBox).Name
            Case "chkStartDateLeft"
                If chkStartDateLeft.Checked Then
                    chkFinishDateLeft.Checked = False
                End If
            Case "chkFinishDateLeft"
                If chkFinishDateLeft.Checked Then
                    chkStartDateLeft.Checked = False
                End If
            Case "chkStartDateRight"
                If chkStartDateRight.Checked Then
                    chkFinishDateRight.Checked = False
                End If
            Case "chkFinishDateRight"
                If chkFinishDateRight.Checked Then
                    chkStartDateRight.Checked = False
                End If
        End Select

    End Sub

    Private Sub cboDisplayDateFormat_TextChanged(sender As Object, e As EventArgs) Handles cboDisplayDateFormat.TextChanged
        ' Checks the text on every edit for immediate feedback; the Add button uses the same
        ' check.
        InputValidation.CheckComboBoxIsValidOption(Me.cboDisplayDateFormat, True)
    End Sub

    Private Sub PPTApp_SlideSelectionChanged(SldRange As Microsoft.Office.Interop.PowerPoint.SlideRange) Handles _pptApp.SlideSelectionChanged
        ' Skipped while hidden, so the list is only rebuilt for a dialog the user can see.
        If Me.Visible Then
            PopulateDateFormatCombobox()
        End If
    End Sub

    Private Sub btnRemoveDates_Click(sender As Object, e As EventArgs) Handles btnRemoveDates.Click
        SetDatesOnSelectedShapes(False, False, False, False, String.Empty)
    End Sub

    Private Sub SetDatesOnSelectedShapes(displayStartLeft As Boolean, displayFinishLeft As Boolean, displayStartRight As Boolean, displayFinishRight As Boolean, dateFormat As String)

        Dim selectedShapes As Microsoft.Office.Interop.PowerPoint.ShapeRange
        selectedShapes = ShapeUtilities.GetSelectedShapes()

        If Not IsNothing(selectedShapes) Then

            ' Opens one undo entry so the whole batch of shape edits can be undone in a single
            ' step.
            Globals.PresentationPro.PPTApp.StartNewUndoEntry()

            ' Runs once for the active slide, before any selected shape is edited.
            Task.CleanTaskShapes(PPTUtilities.GetActivePpt, PPTUtilities.GetActiveSlideID)

            Dim foundTask As Boolean = False
            For Each currentShape As Microsoft.Office.Interop.PowerPoint.Shape In selectedShapes

                ' A named task shape qualifies when its primary type is not in the non-task list.
                ' Listed types still qualify if they are gantt text or SSI reference shapes.
                If currentShape.Name.ToLower.Contains("brasatec task shape") Then
                    If Not Task.TaskShapesThatArentTasks.Contains(Task.GetTaskShapePrimaryType(currentShape), StringComparer.CurrentCultureIgnoreCase) Then
                        foundTask = True
                    Else
                        If (Task.GetTaskShapePrimaryType(currentShape).ToLower.Contains("gantt text") Or (Task.ShapeIsSSIReferenceShape(currentShape))) Then
                            foundTask = True
                        End If
                    End If

                    If foundTask Then

                        Dim mainShape As Microsoft.Office.Interop.PowerPoint.Shape = Task.GetGroupedTaskMainShape(currentShape)

                        ' The main text is rewritten before the dates are applied, so this happens
                        ' when removing as well as when adding.
                        mainShape.TextFrame.TextRange.Text = Task.GetTaskMainText(mainShape)

                        'Exception:  If main text is blank and we are adding a date to both sides, then we need to add a dash as a placeholder to allow left/right progress markers.
                        If mainShape.TextFrame.TextRange.Text = "" And (displayStartLeft Or displayFinishLeft) And (displayStartRight Or displayFinishRight) Then
                            mainShape.TextFrame.TextRange.Text = "-"
                        End If

                        Task.AddTaskDates(currentShape, displayStartLeft, displayFinishLeft, displayStartRight, displayFinishRight, dateFormat)

                    End If
                    ' Reset for each shape so that one qualifying shape does not make the next one
                    ' count.
                    foundTask = False
                End If

            Next

        Else
            ' Reached only when no selection is returned; a selection without task shapes passes
            ' with no message.
            MsgBox("You did not select any task shapes.", MsgBoxStyle.Critical, "Presentation Professional")
        End If

    End Sub

End Class

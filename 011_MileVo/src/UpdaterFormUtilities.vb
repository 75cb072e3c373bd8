' Drives the task-update dialogs for a PowerPoint timeline slide: it builds one row of input
' controls per task shape, checks them, writes the edited text, Project unique IDs and dates back
' to the shapes, then refits the slide's timeline and legends. LoadTaskControls must run first,
' because it creates the rows and sets _rowCount. UpdateTaskShapes then calls InputIsOkay, which
' counts blank UID boxes into _numBlankUIDs, and that count decides whether any project file is
' opened. Rows are tied to shapes only through control names: a fixed prefix followed by the shape
' Id, which the update loop parses back with Mid. Two shared helpers keep the global list of
' browsed project files limited to files that still exist.
Imports System.Drawing.Graphics
Imports System.IO
Imports NetOffice.MSProjectApi
Imports MileVo.CSharp
Imports CyraVik
Imports CyraVik.Common.Extensions
Imports PP = Microsoft.Office.Interop.PowerPoint
Public Class UpdaterFormUtilities

    ''' <summary>
    ''' Count of UID boxes that InputIsOkay found blank. It builds up during that call and is reset
    ''' to 0 at the end of UpdateTaskShapes, so comparing it with _rowCount only has meaning between
    ''' those two points.
    ''' </summary>
    Private _numBlankUIDs As Integer
    ''' <summary>
    ''' Number of task rows built by the last LoadTaskControls; it equals _numBlankUIDs when every
    ''' row was left without UIDs.
    ''' </summary>
    Private _rowCount As Integer
    ''' <summary>
    ''' _minStart and _maxFinish start at Date.MaxValue and Date.MinValue (see SetPrivateVariables),
    ''' so the first date compared always replaces them. They are not reset afterwards, so the range
    ''' only widens over repeated updates on the same instance.
    ''' </summary>
    Private _minStart As DateTime
    Private _maxFinish As DateTime
    ''' <summary>
    ''' Options handed to every MSPUpdater and to the options dialog; ShowAdvancedUpdateOptions
    ''' replaces it with whatever object the dialog holds when it closes.
    ''' </summary>
    Private _advOps As MSPUpdateAdvancedOptions
    ''' <summary>
    ''' Typed as Object so either updater form fits. Members such as panelTaskDetails,
    ''' lstProjectFiles and cboMSPFilePath are bound late and fail only at run time if the form
    ''' lacks them.
    ''' </summary>
    Private _updaterFrm As Object
    ''' <summary>
    ''' Copied in UpdateTaskShapes before InputIsOkay runs, because UID and project path checks are
    ''' skipped when no Project data will be read.
    ''' </summary>
    Private _readMSP As Boolean

    ''' <summary>
    ''' Both constructors store the form and set up the same state; only the accepted form type
    ''' differs.
    ''' </summary>
    Sub New(ByVal frm As frmAdvancedUpdater)
        _updaterFrm = frm
        SetPrivateVariables()
    End Sub

    Sub New(ByVal frm As frmAdvancedMultiProjectUpdater)
        _updaterFrm = frm
        SetPrivateVariables()
    End Sub

    ''' <summary>
    ''' Sets the date-range sentinels and fresh default options; called once per instance.
    ''' </summary>
    Private Sub SetPrivateVariables()
        _minStart = Date.MaxValue
        _maxFinish = Date.MinValue
        _advOps = New MSPUpdateAdvancedOptions
    End Sub

    ''' <summary>
    ''' Rebuilds the row grid. It measures DPI, collects the main task shapes sorted top to bottom,
    ''' disposes the old input controls while keeping labels, and adds one row per shape, each 19
    ''' scaled pixels below the last.
    ''' </summary>
    Public Sub LoadTaskControls()
        Dim taskShapeArray As PP.Shape()
        Dim counter As Integer = 0
        Dim currentTop As Integer = 0
        Dim existingTimeline As Timeline = Timeline.ReturnTimelineObject(GetActivePpt, GetActiveSlideID)
        Dim controlArray As Control() = Nothing

        ' The scale factor is horizontal DPI over 96. For example, 120 DPI gives 1.25, so a
        ' 200-pixel text box becomes 250 wide. The factor is stored globally and reused for every
        ' later width and row step.
        Dim g As System.Drawing.Graphics = _updaterFrm.CreateGraphics
        Globals.PresentationPro.ScalePct = (g.DpiX / 96)
        g.Dispose()

        taskShapeArray = Task.GetOnlyMainTaskShapeArray(GetActivePpt, GetActiveSlideID)

        ' With no task shapes the form is closed and nothing else runs, so _rowCount keeps its
        ' previous value.
        If taskShapeArray Is Nothing Then
            MsgBox("No task shapes exist on this slide.", MsgBoxStyle.Exclamation, "Presentation Professional")
            _updaterFrm.close()
            Exit Sub
        End If

        taskShapeArray = ArrayUtilities.SortShapeArrayTopToBottom(taskShapeArray)

        ' Controls are collected first and disposed afterwards, because disposing removes a
        ' control from its parent and would change the collection while it is being enumerated.
        ' Any control whose name contains "label" is kept as a header.
        For Each ctrl In _updaterFrm.panelTaskDetails.Controls
            If ctrl.Name.tolower.contains("label") = False Then
                ReDim Preserve controlArray(counter)
                controlArray(counter) = ctrl
                counter += 1
            End If
        Next

        ' If there are no non-label controls, controlArray is still Nothing and UBound throws; the
        ' empty Catch lets the method go on to build the rows.
        Try
            Dim i = UBound(controlArray)
            counter = 0
            Do While counter <= i
                controlArray(counter).Dispose()
                counter += 1
            Loop
        Catch ex As Exception

        End Try

        ' Rows are placed at 0, 19, 38 and so on, times the scale. At scale 1.5 each step adds
        ' 28.5, which the Integer currentTop rounds.
        Dim j = UBound(taskShapeArray)
        _rowCount = 0
        counter = 0
        Do While counter <= j
            AddNewControls(currentTop, taskShapeArray(counter), existingTimeline)
            _rowCount += 1
            currentTop += (19 * Globals.PresentationPro.ScalePct)
            counter += 1
        Loop
    End Sub

    ''' <summary>
    ''' Creates one row for a shape and names every control with a prefix plus taskShape.Id, so the
    ''' update loop can find the shape again. At scale 1.0 a single-project row spans text 5–205,
    ''' UIDs 205–305, start 305–440 and finish 440–575. The multi-project form inserts a 75-wide
    ''' category box after the text, which shifts the rest right by 75.
    ''' </summary>
    Private Sub AddNewControls(ByVal lastTop As Integer, ByVal taskShape As PP.Shape, ByVal existingTimeline As Timeline)
        Dim txtTextBox As TextBox = New TextBox
        Dim txtMSPNumBox As TextBox = New TextBox
        Dim newControl As DateTimePicker
        Dim dtFinishPicker As DateTimePicker = New DateTimePicker
        Dim lastWidth As Double = 5
        Dim taskText As String

        ' The finish picker is added to the panel before the category box and the start picker.
        ' Within a row the panel order is therefore text, UIDs, finish, category, start, and
        ' UpdateTaskShapesByProject relies on the UID box coming before the date pickers.
        _updaterFrm.panelTaskDetails.Controls.Add(txtTextBox)
        _updaterFrm.panelTaskDetails.Controls.Add(txtMSPNumBox)
        _updaterFrm.panelTaskDetails.Controls.Add(dtFinishPicker)

        txtTextBox.Top = lastTop
        txtTextBox.Left = (lastWidth * Globals.PresentationPro.ScalePct)
        txtTextBox.Width = (200 * Globals.PresentationPro.ScalePct)
        lastWidth = txtTextBox.Left + txtTextBox.Width
        txtTextBox.Name = "txtUpdatedText" & taskShape.Id
        ' Formatted Gantt tasks keep their text in a separate shape; if that lookup fails, the
        ' task shape's own text is used.
        If Task.TaskIsFormattedGantt(taskShape) Then
            Try
                Dim textShape As PP.Shape = Task.GetGanttTaskTextBox(taskShape)
                taskText = Task.GetTaskMainText(textShape)
                txtTextBox.Text = taskText
            Catch ex As Exception
                taskText = Task.GetTaskMainText(taskShape)
                txtTextBox.Text = taskText
            End Try
        Else
            taskText = Task.GetTaskMainText(taskShape)
            txtTextBox.Text = taskText
        End If

        ' The form type is detected by its type name containing "multiproject"; the same test is
        ' used in UpdateTaskShapes and InputIsOkay.
        If _updaterFrm.GetType.ToString.ToLower.Contains("multiproject") Then
            Dim txtMSPCat As TextBox = New TextBox

            _updaterFrm.panelTaskDetails.Controls.Add(txtMSPCat)

            txtMSPCat.Top = lastTop
            txtMSPCat.Left = lastWidth
            txtMSPCat.Width = (75 * Globals.PresentationPro.ScalePct)
            lastWidth = txtMSPCat.Left + txtMSPCat.Width
            txtMSPCat.Name = "txtMSPCategory" & taskShape.Id
            txtMSPCat.Text = Task.GetTaskShapeMSPCategory(taskShape)
            ' The category is shown read-only; the update loop reads it back and writes it into
            ' the shape's alternative text.
            txtMSPCat.Enabled = False
        End If

        txtMSPNumBox.Top = lastTop
        txtMSPNumBox.Left = lastWidth
        txtMSPNumBox.Width = (100 * Globals.PresentationPro.ScalePct)
        lastWidth = txtMSPNumBox.Left + txtMSPNumBox.Width
        ' Stored UIDs are shown comma separated, the same separator Split uses when the box is
        ' read back.
        txtMSPNumBox.Text = Join(ArrayUtilities.ConvertArrayIntoStringArray( _
                                    Task.GetTaskShapeMSPReferenceUIDs(taskShape)), ",")
        txtMSPNumBox.Name = "txtMSPLinkUIDs" & taskShape.Id
        newControl = New DateTimePicker
        _updaterFrm.panelTaskDetails.Controls.Add(newControl)

        newControl.Top = lastTop
        newControl.Left = lastWidth
        newControl.Width = (135 * Globals.PresentationPro.ScalePct)
        lastWidth = newControl.Left + newControl.Width
        newControl.Format = DateTimePickerFormat.Custom
        newControl.Name = "dtUpdatedStart" & taskShape.Id
        SetDatePickerControlFormat(existingTimeline, newControl)
        ' If the start cannot be read or lies outside the picker's allowed range, the picker keeps
        ' its default value; the finish picker below is handled the same way.
        Try
            newControl.Value = Task.GetTaskShapeStart(taskShape)
        Catch ex As Exception

        End Try

        dtFinishPicker.Top = lastTop
        ' Left is computed from the UID box plus one picker width rather than from lastWidth.
        ' Since both pickers are 135 scaled pixels wide, this places the finish picker directly
        ' after the start picker.
        dtFinishPicker.Left = txtMSPNumBox.Left + txtMSPNumBox.Width + (135 * Globals.PresentationPro.ScalePct)
        dtFinishPicker.Width = (135 * Globals.PresentationPro.ScalePct)
        dtFinishPicker.Format = DateTimePickerFormat.Custom
        dtFinishPicker.Name = "dtUpdatedFinish" & taskShape.Id
        SetDatePickerControlFormat(existingTimeline, dtFinishPicker)
        Try
            dtFinishPicker.Value = Task.GetTaskShapeFinish(taskShape)
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Checks the rows, opens one undo entry, then updates the shapes through one or more Project
    ''' files, depending on the form. Passing readMSP as False skips all Project access, so only the
    ''' text and picker dates are written to shapes.
    ''' </summary>
    Public Sub UpdateTaskShapes(Optional readMSP As Boolean = True)
        Dim prjUpdater As MSPUpdater = Nothing
        Dim prjIsOpen As Boolean = MSPUtilities.ProjectIsOpen
        Dim msProject As [Project]

        _readMSP = readMSP

        ' InputIsOkay must run first, because it fills _numBlankUIDs, which the branches below
        ' compare with _rowCount.
        If InputIsOkay() Then
            ' Groups all the following slide changes into a single PowerPoint undo step.
            Globals.PresentationPro.PPTApp.StartNewUndoEntry()

            Task.CleanTaskShapes(GetActivePpt, GetActiveSlideID)
            If _updaterFrm.GetType.ToString.ToLower.Contains("multiproject") Then 'do something special for multiproject
                Try
                    ' For example, 5 rows with 5 blank UID boxes means nothing links to Project,
                    ' so no file is opened and the shapes are updated with a Nothing updater.
                    If _numBlankUIDs <> _rowCount And readMSP Then  'Only select and open MSP if the user needs to read MSP to update shapes

                        ' Each listed file that exists is opened in turn, and the full shape pass,
                        ' including the timeline refit, runs once per file. A missing file only
                        ' shows a message, and the loop moves on to the next one.
                        Dim k As Integer = _updaterFrm.lstProjectFiles.items.count - 1, i As Integer = 0
                        Do While i <= k
                            If System.IO.File.Exists(_updaterFrm.lstProjectFiles.items(i)) Then
                                Dim prjIsAlreadyOpen As Boolean
                                If prjIsOpen Then
                                    prjIsAlreadyOpen = MSPUtilities.IsProjectFileOpen(_updaterFrm.lstProjectFiles.items(i))
                                Else
                                    prjIsAlreadyOpen = False
                                End If

                                msProject = MSPUtilities.SetProjectObject(_updaterFrm.lstProjectFiles.items(i))

                                prjUpdater = New MSPUpdater(msProject, , _advOps)
                                ' Files that were already open in Project before this call stay
                                ' open; the others are closed after their pass, even if the pass
                                ' throws.
                                Try
                                    UpdateTaskShapesByProject(prjUpdater)
                                Finally
                                    If prjIsAlreadyOpen = False And prjUpdater IsNot Nothing Then
                                        prjUpdater.CloseProjectFile()
                                    End If
                                End Try
                            Else
                                MsgBox(String.Format("{0} could not be found. Could it have been moved, deleted, or renamed?", _updaterFrm.lstProjectFiles.items(i)), MsgBoxStyle.Exclamation, "Presentation Professional")
                            End If
                            i += 1
                        Loop
                    Else
                        UpdateTaskShapesByProject(Nothing)
                    End If
                Finally
                    ' Project itself is closed only if it was not running when the update began;
                    ' the test uses the last updater created in the loop.
                    If prjIsOpen = False And prjUpdater IsNot Nothing Then
                        prjUpdater.CloseMSProject()
                    End If
                End Try
            Else
                If _numBlankUIDs <> _rowCount And readMSP Then  'Only select and open MSP if the user needs to read MSP to update shapes
                    ' If no project can be obtained from the chosen path, the update ends before
                    ' any shape pass. The blank count is reset here because the reset at the end
                    ' of the method is skipped.
                    msProject = MSPUtilities.GetProjectObjectFromSelectedProject(_updaterFrm.cboMSPFilePath.Text)

                    If msProject Is Nothing Then
                        _numBlankUIDs = 0
                        Exit Sub
                    End If

                    prjUpdater = New MSPUpdater(msProject, , _advOps)
                Else
                    prjUpdater = Nothing
                End If
                Try
                    UpdateTaskShapesByProject(prjUpdater)
                Finally
                    ' In the single-project form, the file and Project are both closed only when
                    ' Project was not running before this call.
                    If prjIsOpen = False And prjUpdater IsNot Nothing Then
                        prjUpdater.CloseProjectFile()
                        prjUpdater.CloseMSProject()
                    End If
                End Try
            End If

        Else
            MsgBox("Invalid input detected. Cannot update. Please make sure all start dates are before or on the same day as finish date, and MSP linked Unique IDs are valid numbers. Separate multiple unique IDs by commas." & vbCrLf & vbCrLf & "If UIDs are entered, a valid project file must be identified.", _
                   vbCritical, _
                   "Presentation Professional")
        End If
        ' Reset so that the next call's check counts blanks from zero.
        _numBlankUIDs = 0
    End Sub

    ''' <summary>
    ''' For every shape on the slide, scans all row controls and acts on those whose name suffix
    ''' matches the shape Id. Text boxes overwrite the shape text, and non-blank UID boxes link the
    ''' shape and pull its data from Project. Pickers either push their dates into the shape or,
    ''' when Project supplied the dates, are refreshed from the shape. Afterwards the collected date
    ''' range is used to refit the timeline.
    ''' </summary>
    Private Sub UpdateTaskShapesByProject(prjUpdater As MSPUpdater)
        Dim updatingShape As PP.Shape, txtUpdatedText As TextBox, dtpUpdatedDate As DateTimePicker
        Dim cellModified As Boolean = False
        Dim category As String = "", progressUpdater As ProgressBarIncrementer
        ' The progress total counts every shape on the slide, not just task shapes, and advances
        ' once per outer iteration.
        progressUpdater = New ProgressBarIncrementer(GetActivePpt.Slides.FindBySlideID(GetActiveSlideID).Shapes.Count)
        progressUpdater.ShowProgressBarForm("Reading new dates...")

        UpdateReferenceShapesToNewTypes(GetActivePpt, GetActiveSlideID)

        For Each updatingShape In GetActivePpt.Slides.FindBySlideID(GetActiveSlideID).Shapes
            For Each rowControl In _updaterFrm.panelTaskDetails.Controls
                ' Finds this shape's category first so the UID case can store it. category is
                ' declared outside the shape loop and is not reset per shape.
                If rowControl.Name.Contains("txtMSPCategory") Then
                    txtUpdatedText = DirectCast(rowControl, TextBox)
                    ' "txtMSPCategory" is 14 characters, so Mid from position 15 yields the Id;
                    ' for example, "txtMSPCategory42" gives "42".
                    If updatingShape.Id = Mid(rowControl.Name, 15) Then
                        category = txtUpdatedText.Text
                        Exit For
                    End If
                End If
            Next

            For Each rowControl In _updaterFrm.panelTaskDetails.Controls
                Select Case True
                    Case rowControl.Name.Contains("txtUpdatedText")
                        txtUpdatedText = DirectCast(rowControl, TextBox)
                        ' "txtUpdatedText" and "txtMSPLinkUIDs" are both 14 characters long, so
                        ' the text from position 15 onward is the shape Id.
                        If updatingShape.Id = Mid(rowControl.Name, 15, rowControl.Name.Length - 14) Then
                            If TaskIsFormattedGantt(updatingShape) Then
                                Try
                                    UpdateTaskShapeText(GetGanttTaskTextBox(updatingShape), txtUpdatedText.Text)
                                Catch ex As Exception
                                    UpdateTaskShapeText(updatingShape, txtUpdatedText.Text)
                                End Try
                            Else
                                UpdateTaskShapeText(updatingShape, txtUpdatedText.Text)
                            End If
                        End If

                    Case rowControl.Name.Contains("txtMSPLinkUIDs")
                        txtUpdatedText = DirectCast(rowControl, TextBox)

                        ' A shape is linked only when its box has text and an updater exists;
                        ' blank boxes leave the shape's links as they are.
                        If updatingShape.Id = Mid(rowControl.Name, 15, rowControl.Name.Length - 14) _
                                AndAlso Trim(txtUpdatedText.Text) <> "" _
                                AndAlso prjUpdater IsNot Nothing Then
                            ' Shapes with no stored field mapping get a default one, with the
                            ' category appended when the row has one. The grouped main shape
                            ' receives the same text.
                            If updatingShape.AlternativeText.ToLower.Contains("msp mf") = False Then
                                If category = "" Then
                                    updatingShape.AlternativeText = "MSP UIDs:,MSP MF:Unique ID,MSP CF:Auto"
                                    GetGroupedTaskMainShape(updatingShape).AlternativeText = "MSP UIDs:,MSP MF:Unique ID,MSP CF:Auto"
                                Else
                                    updatingShape.AlternativeText = "MSP UIDs:,MSP MF:Unique ID,MSP CF:Auto,MSP Cat:" & category
                                    GetGroupedTaskMainShape(updatingShape).AlternativeText = "MSP UIDs:,MSP MF:Unique ID,MSP CF:Auto,MSP Cat:" & category
                                End If

                            End If

                            ' The typed IDs are saved before the updater reads Project.
                            ' cellModified then tells this shape's later date cases that Project,
                            ' not the pickers, now holds the dates.
                            UpdateTaskShapeMSPReferenceUIDs(updatingShape, Split(txtUpdatedText.Text, ","))

                            prjUpdater.UpdateShapeToMSP(updatingShape, category)

                            cellModified = True

                            ' The boxes are refilled from the shape so that the row shows the
                            ' values now stored there after the Project read.
                            txtUpdatedText.Text = Join( _
                        ArrayUtilities.ConvertArrayIntoStringArray(GetTaskShapeMSPReferenceUIDs(updatingShape)), ",")

                            If TaskIsFormattedGantt(updatingShape) Then
                                Try
                                    _updaterFrm.panelTaskDetails.Controls("txtUpdatedText" & updatingShape.Id).Text = GetTaskMainText(GetGanttTaskTextBox(updatingShape))
                                Catch ex As Exception
                                    _updaterFrm.panelTaskDetails.Controls("txtUpdatedText" & updatingShape.Id).Text = GetTaskMainText(updatingShape)
                                End Try
                            Else
                                _updaterFrm.panelTaskDetails.Controls( _
                                    "txtUpdatedText" & updatingShape.Id).Text = GetTaskMainText(updatingShape)
                            End If
                        End If

                    ' "dtUpdatedStart" is also 14 characters, so the same Mid offsets apply.
                    Case rowControl.Name.Contains("dtUpdatedStart")
                        dtpUpdatedDate = DirectCast(rowControl, DateTimePicker)
                        If updatingShape.Id = Mid(rowControl.Name, 15, rowControl.Name.Length - 14) Then
                            If cellModified = True Then
                                dtpUpdatedDate.Value = GetTaskShapeStart(updatingShape)
                            Else
                                UpdateTaskShapeStartDate(updatingShape, dtpUpdatedDate.Value)
                            End If
                        End If

                        ' This check runs for every start picker on every shape pass, so _minStart
                        ' ends at the earliest picker value, including rows that did not match
                        ' this shape.
                        If dtpUpdatedDate.Value < _minStart Then
                            _minStart = dtpUpdatedDate.Value
                        End If

                    Case rowControl.Name.Contains("dtUpdatedFinish")
                        dtpUpdatedDate = DirectCast(rowControl, DateTimePicker)
                        ' "dtUpdatedFinish" is 15 characters, hence position 16; for example,
                        ' "dtUpdatedFinish257" gives Mid(name, 16, 3) = "257".
                        If updatingShape.Id = Mid(rowControl.Name, 16, rowControl.Name.Length - 15) Then
                            If cellModified = True Then
                                dtpUpdatedDate.Value = GetTaskShapeFinish(updatingShape)
                            Else
                                UpdateTaskShapeFinishDate(updatingShape, dtpUpdatedDate.Value)

                                If GetTaskShapePrimaryType(updatingShape).ToLower = "milestone" Then 'milestones start and finish on the same day
                                    UpdateTaskShapeStartDate(updatingShape, dtpUpdatedDate.Value)
                                End If

                                UpdateDisplayDates(updatingShape)
                            End If
                        End If

                        If dtpUpdatedDate.Value > _maxFinish Then
                            _maxFinish = dtpUpdatedDate.Value
                        End If
                End Select
            Next
            ' When Project supplied this shape's dates, the updater's own range is folded in as
            ' well. prjUpdater is not Nothing here, because cellModified is only set in the branch
            ' that requires it.
            If cellModified = True Then
                If prjUpdater.MinStart < _minStart Then
                    _minStart = prjUpdater.MinStart
                End If

                If prjUpdater.MaxFinish > _maxFinish Then
                    _maxFinish = prjUpdater.MaxFinish
                End If
            End If
            ' Reset so the next shape starts out as not read from Project.
            cellModified = False
            progressUpdater.IncrementProgressBar()
        Next
        progressUpdater.CloseProgressBarForm()
        ' Runs once per call, which means once per project file in the multi-project form.
        FinalUpdateToTimeline()
    End Sub

    ''' <summary>
    ''' Adds a legend for a task shape's primary type when the shape name contains the checked text,
    ''' the type may have a legend, and the slide has none for it yet. The legend copies the shape's
    ''' styles, centring the text for task and summary types and right-aligning it otherwise.
    ''' </summary>
    Private Sub AddNewLegendForUpdate(ByVal shp As PP.Shape)
        Dim legendType As String = GetTaskShapePrimaryType(shp)
        If shp.Name.ToLower.Contains("brasatec task shape") Then
            If TaskShapesThatCantHaveLegends.Contains(GetTaskShapePrimaryType(shp), StringComparer.CurrentCultureIgnoreCase) = _
                    False Then

                If ReturnLegendShape(GetActivePpt, GetActiveSlideID, legendType) Is Nothing Then
                    Dim shapeStylesMixedIntoLeg As ShapeStyles
                    shapeStylesMixedIntoLeg = New ShapeStyles(shp)
                    Select Case GetTaskShapePrimaryType(shp).ToLower
                        Case "task", "summary"
                            shapeStylesMixedIntoLeg.TextAlignment = "center"
                        Case Else
                            shapeStylesMixedIntoLeg.TextAlignment = "right"
                    End Select

                    AddLegend(legendType, shapeStylesMixedIntoLeg.ShapeStyle, shapeStylesMixedIntoLeg)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns False at the first row whose start is after its finish or whose UID text the
    ''' validator rejects. In the multi-project form with any UIDs entered, it also returns False
    ''' when a listed file is missing. As a side effect, blank UID boxes are counted into
    ''' _numBlankUIDs.
    ''' </summary>
    Private Function InputIsOkay() As Boolean
        InputIsOkay = True
        For Each ctlCtrl As Control In _updaterFrm.panelTaskDetails.Controls
            If ctlCtrl.Name.Contains("dtUpdatedStart") Then
                Dim startDate As Date, finishDate As Date, taskNum As Integer

                ' The Id suffix is converted to Integer and appended to "dtUpdatedFinish" to find
                ' the finish picker in the same row.
                taskNum = Mid(ctlCtrl.Name, 15, ctlCtrl.Name.Length - 14)

                startDate = DirectCast(ctlCtrl, DateTimePicker).Value
                finishDate = CType(_updaterFrm.panelTaskDetails.Controls("dtUpdatedFinish" & taskNum), DateTimePicker).Value

                If startDate > finishDate Then
                    InputIsOkay = False
                    Exit For
                End If
            End If

            ' An empty box that the validator rejects is skipped rather than failing the check;
            ' only rejected non-empty text ends the check.
            If _readMSP AndAlso ctlCtrl.Name.Contains("txtMSPLinkUIDs") Then
                If InputValidation.MSPUIDInputIsOkay(ctlCtrl.Text) = False Then
                    If ctlCtrl.Text = "" Then
                        Continue For
                    End If
                    InputIsOkay = False
                    Exit For
                End If

                ' Whitespace-only text counts as blank, which matches the Trim test in the update
                ' loop.
                If Trim(ctlCtrl.Text) = "" Then
                    _numBlankUIDs += 1
                End If
            End If
        Next

        ' Paths are checked only when at least one row has UIDs; Dir returns an empty string for a
        ' file that does not exist.
        If _readMSP AndAlso _rowCount <> _numBlankUIDs AndAlso _updaterFrm.GetType.ToString.ToLower.Contains("multiproject") Then
            Dim i As Integer = _updaterFrm.lstProjectFiles.items.count - 1, j As Integer = 0
            Do While j <= i
                If Dir(_updaterFrm.lstProjectFiles.items(j)) = "" Then
                    InputIsOkay = False
                    Exit Do
                End If
                j += 1
            Loop
        End If
    End Function

    ''' <summary>
    ''' Refits the slide timeline to the collected range. An existing timeline is offered a new
    ''' timescale only when the range falls outside it; otherwise a suggested timeline is created
    ''' and the swimlanes are sent behind it. All task shapes are then repositioned, and legends are
    ''' added or matched according to the advanced options.
    ''' </summary>
    Private Sub FinalUpdateToTimeline()
        Dim existingTimeline As Timeline = Timeline.ReturnTimelineObject(GetActivePpt, GetActiveSlideID)
        If existingTimeline IsNot Nothing Then
            If _minStart < existingTimeline.Start Or _maxFinish > existingTimeline.Finish Then
                existingTimeline = Timeline.AskToUpdateExistingTimelineTimescaleAndReturnNewTimeline( _
                    existingTimeline, _minStart, _maxFinish)
            End If
        Else
            existingTimeline = Timeline.ReturnSuggestedTimeline(GetActivePpt, GetActiveSlideID, _minStart, _maxFinish)
            existingTimeline.CreateTimeline(GetActivePpt, GetActiveSlideID)

            Swimlane.SendSwimlanesToBack(existingTimeline.Presentation, existingTimeline.SlideID)
        End If

        UpdateAllTaskShapesToTimeline(existingTimeline)

        If _advOps.AddLegends = True Then
            CreateNewLegends(existingTimeline.Presentation, existingTimeline.SlideID)
        End If

        If _advOps.MatchLegends = True Then
            MatchTasksToLegendStyles(existingTimeline.Presentation, existingTimeline.SlideID)
        End If
    End Sub

    ''' <summary>
    ''' Gathers the distinct primary types of the slide's task shapes and drops types that cannot
    ''' have legends. It then adds a legend for each type not already on the slide, creating the
    ''' legend type first when no style is found for it.
    ''' </summary>
    Private Sub CreateNewLegends(ByVal pres As PP.Presentation, ByVal slideID As Integer)
        Dim shapeArray As List(Of PP.Shape) = pres.Slides.FindBySlideID(slideID).Shapes.ToList

        Dim taskShapeArray As List(Of PP.Shape) = (From shp In shapeArray _
                                                   Where ShapeIsSSITaskShape(shp) = True).ToList

        Dim task_MS_Types As List(Of String) = (From shp In taskShapeArray _
                                                Select GetTaskShapePrimaryType(shp)).ToList

        'Those task shapes which can't have legends are left out:
        task_MS_Types = (From legType As String In task_MS_Types
                        Where TaskShapesThatCantHaveLegends.Contains(legType) = False).Distinct.ToList

        For Each legType As String In task_MS_Types
            If legType.ToLower = "smilestone" Or legType.ToLower = "fmilestone" Then ' These are special shapes which serve as milestone types
                legType = "Milestone"
            End If

            If DoesLegendExistOnSlide(pres, slideID, legType) = False Then
                Dim shpStyles As ShapeStyles = GetLegendShapeStyle(legType)

                ' When no style exists for the type, the type is created and the style is looked
                ' up again before the legend is added.
                If shpStyles Is Nothing Then
                    CreateNewLegendType(legType)

                    shpStyles = GetLegendShapeStyle(legType)
                End If
                AddLegend(legType, shpStyles.ShapeStyle, shpStyles)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Reference types, matched case-insensitively against ReferenceTaskTypes, take their styles
    ''' from the reference defaults for Baseline, Deadline or Other. All other types take the legend
    ''' style from the global defaults. Returns Nothing when neither source yields a style.
    ''' </summary>
    Private Function GetLegendShapeStyle(ByVal legType As String) As ShapeStyles
        GetLegendShapeStyle = Nothing
        If ReferenceTaskTypes.Contains(legType, StringComparer.InvariantCultureIgnoreCase) Then
            'Get the shape style for the relevant reference object
            If legType = "Baseline Reference Task" Then
                GetLegendShapeStyle = Globals.PresentationPro.Defaults.ReferenceTaskDefaults(TaskReferenceType.Baseline).DefaultShapeStyles
            End If

            If legType = "Other Reference Task" Then
                GetLegendShapeStyle = Globals.PresentationPro.Defaults.ReferenceTaskDefaults(TaskReferenceType.Other).DefaultShapeStyles
            End If

            If legType = "Baseline Reference Milestone" Then
                GetLegendShapeStyle = Globals.PresentationPro.Defaults.ReferenceMilestoneDefaults(TaskReferenceType.Baseline).DefaultShapeStyles
            End If

            If legType = "Deadline Reference Milestone" Then
                GetLegendShapeStyle = Globals.PresentationPro.Defaults.ReferenceMilestoneDefaults(TaskReferenceType.Deadline).DefaultShapeStyles
            End If

            If legType = "Other Reference Milestone" Then
                GetLegendShapeStyle = Globals.PresentationPro.Defaults.ReferenceMilestoneDefaults(TaskReferenceType.Other).DefaultShapeStyles
            End If
        Else
            'Get the shape style from the task type (non-reference shape)
            Dim legSettings As LegendDefaultSettings = Globals.PresentationPro.Defaults(legType)
            If legSettings IsNot Nothing Then
                GetLegendShapeStyle = legSettings.CreateLegendShapeStyleObj(legSettings.LegendShapeStyle)
            End If
        End If
    End Function

    ''' <summary>
    ''' Copies the current options into the dialog's controls and shows the dialog centred on the
    ''' updater form. It then takes back the dialog's advOps object, so any changes made there apply
    ''' to later updates.
    ''' </summary>
    Public Sub ShowAdvancedUpdateOptions()
        Dim optionsForm As frmAdvancedMSPUpdateOptions = New frmAdvancedMSPUpdateOptions
        optionsForm.advOps = _advOps
        optionsForm.chkUpdateTaskType.Checked = _advOps.UpdateTaskTypes
        optionsForm.cboTaskTypeCodeField.Text = _advOps.TaskTypeCodeField
        optionsForm.chkUpdateText.Checked = _advOps.UpdateShapeText
        optionsForm.cboTaskTextField.Text = _advOps.TaskTextField
        optionsForm.cboSummaryTextField.Text = _advOps.SummaryTextField
        optionsForm.cboMilestoneTextField.Text = _advOps.MilestoneTextField

        optionsForm.chkAddProgressBars.Checked = _advOps.AdditionalShapeOptions.HasProgressBar
        optionsForm.cboPctCompleteField.Text = _advOps.AdditionalShapeOptions.MSPPctCompleteField

        optionsForm.chkAddBaselineRefTasks.Checked = _advOps.AdditionalShapeOptions.HasBaselineRefTask
        optionsForm.txtBaselineRefTaskText.Text = _advOps.AdditionalShapeOptions.BaselineRefTaskText

        optionsForm.chkAddOtherRefTasks.Checked = _advOps.AdditionalShapeOptions.HasOtherRefTask
        ' The other reference task start and finish fields are shown together as one
        ' "start/finish" string.
        optionsForm.cboRefTaskStartFinishFields.Text = _advOps.AdditionalShapeOptions.OtherRefTaskStartField _
            & "/" & _advOps.AdditionalShapeOptions.OtherRefTaskFinishField
        optionsForm.txtOtherRefTaskText.Text = _advOps.AdditionalShapeOptions.OtherRefTaskText

        optionsForm.chkAddBaselineRefMSs.Checked = _advOps.AdditionalShapeOptions.HasBaselineRefMilestone
        optionsForm.txtBaselineRefMSText.Text = _advOps.AdditionalShapeOptions.BaselineRefMSText

        optionsForm.chkAddDeadlineRefMSs.Checked = _advOps.AdditionalShapeOptions.HasDeadlineRefMilestone
        optionsForm.txtDeadlineRefMSText.Text = _advOps.AdditionalShapeOptions.DeadlineRefMSText

        optionsForm.chkAddOtherRefMSs.Checked = _advOps.AdditionalShapeOptions.HasOtherRefMilestone
        optionsForm.cboOtherRefMSDateField.Text = _advOps.AdditionalShapeOptions.OtherRefMSDateField
        optionsForm.txtOtherRefMSText.Text = _advOps.AdditionalShapeOptions.OtherRefMSText

        optionsForm.ShowCenteredIn(_updaterFrm, True)

        _advOps = optionsForm.advOps

        optionsForm = Nothing

    End Sub

    ''' <summary>
    ''' Creates the shared list on first use; otherwise removes entries whose file no longer exists.
    ''' The removal loop walks a copy, because removing items from the list being enumerated would
    ''' throw. The global list itself is returned, so callers share it.
    ''' </summary>
    Public Shared Function GetExistingBrowsedFiles() As List(Of String)
        With Globals.PresentationPro
            If .BrowsedFiles Is Nothing Then
                .BrowsedFiles = New List(Of String)
            ElseIf .BrowsedFiles.Any Then
                Dim fileNamesList As List(Of String) = .BrowsedFiles.ToList
                For Each fileName In fileNamesList
                    ' Path.GetFullPath resolves relative names against the current directory and
                    ' throws for malformed paths.
                    If File.Exists(Path.GetFullPath(fileName)) = False Then
                        .BrowsedFiles.Remove(fileName)
                    End If
                Next
            End If

            Return .BrowsedFiles
        End With
    End Function

    ''' <summary>
    ''' Replaces the shared list's contents with those given names whose files exist; passing
    ''' Nothing leaves the list unchanged. .BrowsedFiles must already exist, which
    ''' GetExistingBrowsedFiles ensures.
    ''' </summary>
    Public Shared Sub RefreshBrowsedFiles(ByVal FileNamesList As List(Of String))
        If FileNamesList IsNot Nothing Then
            With Globals.PresentationPro
                .BrowsedFiles.Clear()
                If FileNamesList.Any Then
                    For Each fileName In FileNamesList
                        If File.Exists(Path.GetFullPath(fileName)) = True Then
                            .BrowsedFiles.Add(fileName)
                        End If
                    Next
                End If
            End With
        End If
    End Sub

End Class

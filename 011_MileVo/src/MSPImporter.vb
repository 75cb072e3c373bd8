' Imports the tasks selected in Microsoft Project onto PowerPoint slides as timeline task shapes,
' with optional legends, progress bars, reference shapes and milestone conversion, split over one
' or more pages. A caller builds the importer from explicit options or from the stored defaults,
' then calls ImportSelectedMSPTasks. For each page that method sizes or creates the slide's
' timeline from the page's dates. It then creates shapes in one of three ways: one per Unique ID,
' one per distinct value of a match field, or a single grouped shape. The Project application, the
' current slide ID and the page's UID list are held in fields that every helper reads, so the
' helpers only work after ImportSelectedMSPTasks has set them. Each shape's alternative text
' records its UIDs and its match, code and date fields as comma-separated "key:value" entries.
Imports MSProjectApi = NetOffice.MSProjectApi
Imports FentaLin
Imports CyraVik.Common.Extensions

Public Class MSPImporter

#Region "Fields"
    ''' <summary>
    ''' Project field that decides which shape a task belongs to. "unique id" in any case gives one
    ''' shape per task; any other field groups tasks that share its text into one shape.
    ''' </summary>
    Private _matchField As String
    ''' <summary>
    ''' True when the user chose "category + unique id". Matching then runs on Unique ID, the
    ''' project must have a category before import, and shapes get a ",MSP Cat:" entry in their alt
    ''' text.
    ''' </summary>
    Private _includeCategories As Boolean
    ''' <summary>
    ''' Field handed to MSPUtilities.GetTaskType to derive each task's legend type, and recorded as
    ''' "MSP CF" in alt text.
    ''' </summary>
    Private _codeField As String
    Private _overrideTaskTypes As Boolean
    Private _overridingTaskType As String
    Private _importAsMilestones As Boolean
    ''' <summary>
    ''' True only when the milestone date option was exactly "Finish". It selects baseline finish or
    ''' baseline start for milestone references, and decides whether completion means finished (100
    ''' %) or merely started.
    ''' </summary>
    Private _milestoneDateIsFinish As Boolean
    Private _addLegends As Boolean
    Private _addCompleteLegends As Boolean
    Private _groupAllIntoOneShape As Boolean
    ''' <summary>
    ''' Number of slides the selection is split over; every page except the last asks the user for a
    ''' cutoff task.
    ''' </summary>
    Private _pageCount As Integer
    Private _newSlide As Boolean

    Private _taskDateFields As String 'values: Default, Start/Finish, Min Start/Max Finish
    Private _summaryDateFields As String 'values: Summary, Originals(?), Min Start/Max Finish
    Private _milestoneDateField As String 'values: Start, Finish
    Private _taskTextField As String
    Private _summaryTextField As String 'values: none, taskname, ResourceNames, or any custom field
    Private _milestoneTextField As String 'values: none, taskname, ResourceNames, or any custom field
    Private _shapeHeight As Double
    Private _samePlane As Boolean
    ''' <summary>
    ''' Names of the shapes made on the current page, grown one at a time for the same-plane step
    ''' and reset to Nothing for each page.
    ''' </summary>
    Private _shapeNames() As String
    Private _autoSpace As Boolean
    Private _topMargin As Double
    Private _importGantt As Boolean
    Private _ganttFormatter As GanttFormatter
    Private _ganttTextField As String
    Private _additionalShapeOptions As AdvancedTaskOptions

    Private _prjApp As MSProjectApi.Application
    Private _pres As Microsoft.Office.Interop.PowerPoint.Presentation
    ''' <summary>
    ''' ID of the slide being filled; it changes whenever a new page slide is added.
    ''' </summary>
    Private _slideID As Integer
    ''' <summary>
    ''' UID chosen in the cutoff dialog as the last task of the current page; -1 means the dialog
    ''' was dismissed.
    ''' </summary>
    Private _cutoffTaskUID As Integer
    ''' <summary>
    ''' Selected UIDs not yet placed on a slide, in selection order; Nothing once all of them are
    ''' used.
    ''' </summary>
    Private _remainingUIDs() As Integer
    ''' <summary>
    ''' UIDs placed on the current page; every per-page helper reads this list.
    ''' </summary>
    Private _slideUIDs() As Integer
#End Region

#Region "Constructors"
    ''' <summary>
    ''' Builds the settings from the stored import and task defaults. Options with no default here
    ''' (type override, milestone import, milestone date, same plane) keep their Boolean default of
    ''' False, and _shapeNames starts as Nothing.
    ''' </summary>
    Public Sub New()
        ' The test is case-insensitive, so "Category + Unique ID" in any casing turns on category
        ' matching.
        _includeCategories = Globals.PresentationPro.Defaults.MSPImportDefaults.FieldToMatchShapes.ToLower = "category + unique id"
        _matchField = If(_includeCategories, "unique id", Globals.PresentationPro.Defaults.MSPImportDefaults.FieldToMatchShapes)
        _codeField = Globals.PresentationPro.Defaults.MSPImportDefaults.FieldToCodeShapes
        _addLegends = Globals.PresentationPro.Defaults.MSPImportDefaults.AddLegends
        _addCompleteLegends = Globals.PresentationPro.Defaults.MSPImportDefaults.AddTaskAndMilestoneCompleteLegends
        _groupAllIntoOneShape = False
        _pageCount = 1
        _newSlide = False
        _taskDateFields = "Start/Finish"
        _summaryDateFields = "Start/Finish"
        _milestoneDateField = "Finish"
        _taskTextField = Globals.PresentationPro.Defaults.MSPImportDefaults.TaskDisplayText
        _summaryTextField = Globals.PresentationPro.Defaults.MSPImportDefaults.SummaryDisplayText
        _milestoneTextField = Globals.PresentationPro.Defaults.MSPImportDefaults.MilestoneDisplayText
        _shapeHeight = Globals.PresentationPro.Defaults.TaskDefaults.TaskHeight
        _autoSpace = True
        _topMargin = Globals.PresentationPro.Defaults.TaskDefaults.TopMargin
        _importGantt = Globals.PresentationPro.Defaults.TaskDefaults.DisplayGantt
        _ganttFormatter = GanttFormatter.GetDefaultGanttFormatter()
        _ganttTextField = "None"
        _additionalShapeOptions = New AdvancedTaskOptions()
        _additionalShapeOptions.HasProgressBar = Globals.PresentationPro.Defaults.MSPImportDefaults.AddProgressBars
        _additionalShapeOptions.HasBaselineRefTask = Globals.PresentationPro.Defaults.MSPImportDefaults.AddBaselineRefTasks
        _additionalShapeOptions.HasOtherRefTask = Globals.PresentationPro.Defaults.MSPImportDefaults.AddOtherRefTasks
        _additionalShapeOptions.HasBaselineRefMilestone = Globals.PresentationPro.Defaults.MSPImportDefaults.AddBaselineRefMSs
        _additionalShapeOptions.HasDeadlineRefMilestone = Globals.PresentationPro.Defaults.MSPImportDefaults.AddDeadlineRefMSs
        _additionalShapeOptions.HasOtherRefMilestone = Globals.PresentationPro.Defaults.MSPImportDefaults.AddOtherRefTasks
    End Sub

    ''' <summary>
    ''' Takes every import option explicitly; MSPMatchField and the override arguments also rewrite
    ''' other fields, as set out below.
    ''' </summary>
    Public Sub New(MSPMatchField As String,
                   MSPCodeField As String,
                   OverrideTaskTypes As Boolean,
                   OverridingTaskType As String,
                   AddLegends As Boolean,
                   ImportAsMilestones As Boolean,
                   MilestoneDate As String,
                   AddCompleteLegends As Boolean,
                   ImportAllAsOneShape As Boolean,
                   PageCount As Integer,
                   NewSlide As Boolean,
                   TaskDateFields As String,
                   SummaryDateFields As String,
                   MilestoneDateField As String,
                   TaskTextField As String,
                   SummaryTextField As String,
                   MilestoneTextField As String,
                   ShapeHeight As Double,
                   ImportOnSamePlane As Boolean,
                   AutoSpace As Boolean,
                   TopMargin As Double,
                   ImportInGanttDisplay As Boolean,
                   GanttFormatterObj As GanttFormatter,
                   GanttTextField As String,
                   additionalShapeOptions As AdvancedTaskOptions)

        ' The combined option is split in two: the flag tracks the category, and matching runs on
        ' "Unique ID", which GetDateFieldString and CreateMSPTaskShapes compare
        ' case-insensitively.
        If MSPMatchField.ToLower = "category + unique id" Then
            _includeCategories = True
            _matchField = "Unique ID"
        Else
            _includeCategories = False
            _matchField = MSPMatchField
        End If
        _codeField = MSPCodeField
        _overrideTaskTypes = OverrideTaskTypes
        _overridingTaskType = OverridingTaskType
        ' While an override type is in force, shapes record the marker "BRASATECOverride" as their
        ' code field instead of the chosen field.
        If OverrideTaskTypes And Not String.IsNullOrWhiteSpace(OverridingTaskType) Then
            _codeField = "BRASATECOverride"
        End If
        _addLegends = AddLegends
        _importAsMilestones = ImportAsMilestones
        ' The comparison is case-sensitive, so only the exact text "Finish" makes milestones
        ' finish-dated; any other value counts as start.
        If MilestoneDate = "Finish" Then
            _milestoneDateIsFinish = True
        Else
            _milestoneDateIsFinish = False
        End If
        _addCompleteLegends = AddCompleteLegends
        _groupAllIntoOneShape = ImportAllAsOneShape
        _pageCount = PageCount
        _newSlide = NewSlide
        _taskDateFields = TaskDateFields
        _summaryDateFields = SummaryDateFields
        _milestoneDateField = MilestoneDateField
        _taskTextField = TaskTextField
        _summaryTextField = SummaryTextField
        _milestoneTextField = MilestoneTextField
        _shapeHeight = ShapeHeight
        _samePlane = ImportOnSamePlane
        _shapeNames = Nothing
        _autoSpace = AutoSpace
        _topMargin = TopMargin
        _importGantt = ImportInGanttDisplay
        _ganttFormatter = GanttFormatterObj
        _ganttTextField = GanttTextField
        _additionalShapeOptions = additionalShapeOptions
    End Sub
#End Region

#Region "Main Methods"
    ''' <summary>
    ''' Entry point. It calls Task.ResetClipAnswers first, then requires an open project, a category
    ''' when category matching is on, and at least one selected task; otherwise it shows a message
    ''' and stops. For each page it builds the timeline, creates shapes, optionally spaces them and
    ''' applies Gantt formatting, then carries the unused UIDs forward. A next slide is added only
    ''' while pages and UIDs both remain.
    ''' </summary>
    Public Sub ImportSelectedMSPTasks(Pres As Microsoft.Office.Interop.PowerPoint.Presentation, CurrentSlideID As Integer)
        _pres = Pres
        Task.ResetClipAnswers()
        If MSPUtilities.ProjectIsOpen Then
            _prjApp = MSPUtilities.GetMSProjectApp()

            ' Checked before any slide is touched, so a missing category leaves the presentation
            ' unchanged.
            If _includeCategories AndAlso MSPUtilities.GetProjectCategory(_prjApp.ActiveProject) = "" Then
                MsgBox("You must input a category in the Project file that you wish to import tasks from before the import can begin. Category can be entered in the advanced properties window of the Project.", MsgBoxStyle.Exclamation, "Presentation Professional")
                Exit Sub
            End If

            _remainingUIDs = MSPUtilities.GetSelectedTaskUniqueIDs
            ' Both lists start as the full selection; with a page count of 1 the whole selection
            ' goes on one slide.
            _slideUIDs = _remainingUIDs
            If _remainingUIDs Is Nothing = False Then
                ' A new slide is inserted directly after the current one, using custom layout 7 of
                ' the first design's slide master, and is selected so the import happens on it in
                ' view.
                If _newSlide = True Then
                    _slideID = _pres.Slides.AddSlide(_pres.Slides.FindBySlideID(CurrentSlideID).SlideIndex + 1, _pres.Designs(1).SlideMaster.CustomLayouts(7)).SlideID
                    Pres.Slides.FindBySlideID(_slideID).Select()
                Else
                    _slideID = CurrentSlideID
                End If
                For i = 1 To _pageCount
                    If _remainingUIDs Is Nothing = False Then
                        _slideUIDs = _remainingUIDs
                        ' Every page except the last asks for a cutoff task; the last page takes
                        ' all remaining UIDs. Example: a page count of 3 shows the dialog for
                        ' pages 1 and 2 only.
                        If _pageCount > 1 And Not i = _pageCount Then
                            Dim cutOffForm As New frmMSPCutoff
                            cutOffForm.Prj = _prjApp.ActiveProject
                            cutOffForm.UIDs = _remainingUIDs
                            cutOffForm.ShowCenteredIn(PresentationPro.PPTWindow)
                            _cutoffTaskUID = cutOffForm.CutoffUID
                            ' Leaving here keeps the pages already built and skips the final
                            ' send-to-back step.
                            If _cutoffTaskUID = -1 Then Exit Sub 'hide dialog called. do not proceed
                            _slideUIDs = GetPartialUIDs()
                        End If
                        ' Shapes are made only when the slide has, or has just been given, a
                        ' timeline.
                        If CreateTimelineBasedOnMSPSelection() Is Nothing = False Then
                            CreateMSPTaskShapes()
                            If _autoSpace = True Then Call Task.EvenVertialSpacingToTheEndOfTimelineGrid(_pres, _slideID)
                            If _importGantt = True Then
                                GanttFormatter.FormattAllTasksAsGantt(_pres, _slideID, _ganttFormatter)
                                If _ganttTextField.ToLower <> "none" Then
                                    SetAdditionalGanttText()
                                End If
                            End If
                            ' The remaining UIDs are those beyond the current page's count. When
                            ' this page used them all the result is Nothing, which stops both new
                            ' slides and any later iterations.
                            _remainingUIDs = GetRemainingUIDs()
                            If i < _pageCount And _remainingUIDs Is Nothing = False Then
                                _slideID = _pres.Slides.AddSlide(_pres.Slides.FindBySlideID(_slideID).SlideIndex + 1, _pres.Designs(1).SlideMaster.CustomLayouts(7)).SlideID
                                Pres.Slides.FindBySlideID(_slideID).Select()
                            End If
                        End If
                    End If
                Next
                ' Runs once, after the loop, and only on whichever slide was filled last.
                Call Task.SendEverythingToBack(_pres, _slideID)
            Else
                MsgBox("You must select tasks in Microsoft Project for import.",, "Presentation Professional")
            End If

        Else
            MsgBox("You must have a Microsoft Project file open with tasks selected to use this button.",, "Presentation Professional")
        End If
    End Sub
#End Region

#Region "Timeline Methods"
    ''' <summary>
    ''' Sizes the page's timeline. The range starts as the page tasks' earliest start and latest
    ''' finish, widened by any enabled reference dates. With no timeline on the slide, a suggested
    ''' one is created (Gantt mode sets fixed margins, the left one larger) and a Timeline legend is
    ''' added if legends are on. Otherwise the range is also widened to cover the existing task
    ''' shapes, and the user is asked whether to update the timescale. If the page tasks give no
    ''' usable dates, the slide's existing timeline, or Nothing, is returned untouched.
    ''' </summary>
    Private Function CreateTimelineBasedOnMSPSelection() As Timeline
        Dim minDate As Date?
        Dim maxDate As Date?
        Dim timelineObj As Timeline = Timeline.ReturnTimelineObject(_pres, _slideID)
        Dim timelineMinStart As Date
        Dim timelineMaxFinish As Date
        minDate = GetSelectionMinStartDate()
        maxDate = GetSelectionMaxFinishDate()
        If minDate Is Nothing = False And maxDate Is Nothing = False Then
            With _additionalShapeOptions
                If .HasBaselineRefTask Or .HasOtherRefTask Or .HasBaselineRefMilestone Or .HasDeadlineRefMilestone Or .HasOtherRefMilestone Then
                    Dim tempMin As Date = GetRefExtremeDate(True)
                    Dim tempMax As Date = GetRefExtremeDate(False)
                    ' GetRefExtremeDate returns its sentinel (MaxValue for start, MinValue for
                    ' finish) when no reference gave a date, so the sentinel never widens the
                    ' range.
                    If tempMin <> Date.MaxValue Then
                        If tempMin < minDate Then minDate = tempMin
                    End If
                    If tempMax <> Date.MinValue Then
                        If tempMax > maxDate Then maxDate = tempMax
                    End If
                End If
            End With

            If timelineObj Is Nothing Then
                timelineObj = Timeline.ReturnSuggestedTimeline(_pres, _slideID, minDate, maxDate)
                If _importGantt = True Then
                    timelineObj.LeftMargin = 288
                    timelineObj.RightMargin = 36
                End If
                timelineObj.CreateTimeline(_pres, _slideID)
                If _addLegends Then AddNewTimelineLegendForImport(timelineObj)
            Else
                ' Widening to the existing shapes keeps tasks imported earlier on this slide
                ' inside the updated timescale.
                timelineMinStart = Task.GetMinStartDate(_pres, _slideID)
                If timelineMinStart < minDate Then minDate = timelineMinStart

                timelineMaxFinish = Task.GetMaxFinishDate(_pres, _slideID)
                If timelineMaxFinish > maxDate Then maxDate = timelineMaxFinish
                timelineObj = Timeline.AskToUpdateExistingTimelineTimescaleAndReturnNewTimeline(timelineObj, minDate, maxDate)
            End If
        End If
        Return timelineObj
    End Function

    Private Function GetSelectionMinStartDate() As Date?
        Return GetSelectionExtremeDate(True)
    End Function

    Private Function GetSelectionMaxFinishDate() As Date?
        Return GetSelectionExtremeDate(False)
    End Function

    ''' <summary>
    ''' Reads one date per page task from the field chosen for its type, ignores results equal to
    ''' Date.MinValue or Date.MaxValue, and returns the minimum for start or the maximum for finish.
    ''' Example: dates on days 5, 2 and 9 give day 2 for start and day 9 for finish. If every task
    ''' gives a sentinel, Nothing is returned and callers skip their work.
    ''' </summary>
    Private Function GetSelectionExtremeDate(start As Boolean) As Date?
        Dim extremeDate As Date
        Dim tempDate As Date
        Dim dateStr As String
        Dim dateList As List(Of Date) = New List(Of Date)
        For i = 0 To _slideUIDs.Length - 1
            Dim t As MSProjectApi.Task = _prjApp.ActiveProject.Tasks.UniqueID(_slideUIDs(i))
            dateStr = GetTaskDateField(t, start)
            tempDate = MSPUtilities.GetTaskDate(t, dateStr)
            If tempDate <> Date.MinValue And tempDate <> Date.MaxValue Then dateList.Add(tempDate)
        Next
        If dateList.Any Then
            If start Then
                extremeDate = dateList.Min
            Else
                extremeDate = dateList.Max
            End If
            Return extremeDate
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' With no task it falls back to plain "Start" or "Finish"; otherwise the task's automatic type
    ''' chooses the configured date-field string.
    ''' </summary>
    Private Function GetTaskDateField(tempT As MSProjectApi.Task, startField As Boolean) As String
        Dim taskType As String
        If tempT Is Nothing = False Then
            taskType = MSPUtilities.GetTaskType(tempT, "Auto", False, True) 'get task type
            Return GetTaskDateField(taskType, startField) 'have new override method do the rest of the work
        Else
            If startField = True Then
                Return "Start"
            Else
                Return "Finish"
            End If
        End If
    End Function

    ''' <summary>
    ''' Turns the type's date-field string into an array with MSPUtilities.GetDateFields, then picks
    ''' element 0 for start and element 1 for finish. When the array has a single element, reading
    ''' index 1 throws and the catch returns element 0, so both ends of the shape use the same
    ''' field.
    ''' </summary>
    Public Function GetTaskDateField(taskType As String, startField As Boolean)
        Dim dateStr As Object
        Dim dateIndex As Integer
        If startField = True Then
            dateIndex = 0
        Else
            dateIndex = 1
        End If

        dateStr = GetDateFieldString(taskType)
        Dim retOut() As String = MSPUtilities.GetDateFields(dateStr)
        Try
            dateStr = retOut(dateIndex)
        Catch ex As Exception
            dateStr = retOut(0)
        End Try
        Return dateStr
    End Function

    Private Function GetDateFieldString(tempT As MSProjectApi.Task) As String
        Return GetDateFieldString(MSPUtilities.GetTaskType(tempT, "Auto", False, True))
    End Function

    ''' <summary>
    ''' Picks the configured field string by type, case-insensitively: "summary" and "milestone"
    ''' have their own settings, and every other type uses the task setting.
    ''' </summary>
    Private Function GetDateFieldString(taskType As String) As String
        Dim dateFields As String

        Select Case taskType.ToLower
            Case "summary"
                dateFields = _summaryDateFields
            Case "milestone"
                dateFields = _milestoneDateField
            Case Else
                dateFields = _taskDateFields
        End Select

        ' Grouped and by-field imports cover several tasks, so they always use the summary date
        ' fields, overriding the per-type choice above.
        If _groupAllIntoOneShape Then dateFields = _summaryDateFields
        If _matchField.ToLower <> "unique id" And _matchField.ToLower <> "category + unique id" Then dateFields = _summaryDateFields

        Return dateFields
    End Function

    ''' <summary>
    ''' Finds the earliest (start True) or latest reference date on the page for each enabled
    ''' reference kind, using five slots: baseline task, other task, baseline milestone, deadline
    ''' milestone and other milestone. Disabled kinds hold the sentinel (MaxValue for start,
    ''' MinValue for finish), so they never win the comparison, and the sentinel itself is returned
    ''' when nothing applies. Task references read only non-milestone UIDs. Milestone references
    ''' read the milestone UIDs, or every page UID when all tasks are imported as milestones.
    ''' </summary>
    Private Function GetRefExtremeDate(start As Boolean) As Date
        Dim tempDates(4) As Date
        Dim retDate As Date
        Dim tempUIDArr() As Integer
        Dim tempDF As String
        Dim i As Integer

        If start = True Then
            retDate = Date.MaxValue
            tempDF = "BaselineStart"
            tempUIDArr = MSPUtilities.ReturnNonMilestoneUIDs(_prjApp.ActiveProject, _slideUIDs)

            If _additionalShapeOptions.HasBaselineRefTask Then
                tempDates(0) = MSPUtilities.GetMinStart(_prjApp.ActiveProject, tempUIDArr, "BaselineStart")
            Else
                tempDates(0) = retDate
            End If

            If _additionalShapeOptions.HasOtherRefTask Then
                tempDates(1) = MSPUtilities.GetMinStart(_prjApp.ActiveProject, tempUIDArr, _additionalShapeOptions.OtherRefTaskStartField)
            Else
                tempDates(1) = retDate
            End If
            ' When importing as milestones each task becomes a milestone on its start or its
            ' finish, so the baseline milestone field follows that choice.
            If _importAsMilestones = True Then
                tempUIDArr = _slideUIDs
                If _milestoneDateIsFinish = True Then
                    tempDF = "BaselineFinish"
                Else
                    tempDF = "BaselineStart"
                End If
            Else
                tempUIDArr = MSPUtilities.ReturnMilestoneOnlyUIDs(_prjApp.ActiveProject, _slideUIDs)
            End If
            If _additionalShapeOptions.HasBaselineRefMilestone Then
                tempDates(2) = MSPUtilities.GetMinStart(_prjApp.ActiveProject, tempUIDArr, tempDF)
            Else
                tempDates(2) = retDate
            End If
            If _additionalShapeOptions.HasDeadlineRefMilestone Then
                tempDates(3) = MSPUtilities.GetMinStart(_prjApp.ActiveProject, tempUIDArr, "Deadline")
            Else
                tempDates(3) = retDate
            End If
            If _additionalShapeOptions.HasOtherRefMilestone Then
                tempDates(4) = MSPUtilities.GetMinStart(_prjApp.ActiveProject, tempUIDArr, _additionalShapeOptions.OtherRefMSDateField)
                ' Comparing a Date with Nothing tests against the default Date value, which equals
                ' Date.MinValue. Such a result is turned into the MaxValue sentinel so it cannot
                ' become the minimum.
                If tempDates(4) = Nothing Then tempDates(4) = retDate 'milestone task does not have/allow start date assigned, presumably summary
            Else
                tempDates(4) = retDate
            End If
            ' Example: slots holding day 4, MaxValue, day 2, MaxValue and MaxValue yield day 2.
            For i = 0 To UBound(tempDates)
                If tempDates(i) < retDate Then retDate = tempDates(i)
            Next
        Else
            retDate = Date.MinValue
            tempDF = "BaselineFinish"
            tempUIDArr = MSPUtilities.ReturnNonMilestoneUIDs(_prjApp.ActiveProject, _slideUIDs)

            If _additionalShapeOptions.HasBaselineRefTask Then
                tempDates(0) = MSPUtilities.GetMaxFinish(_prjApp.ActiveProject, tempUIDArr, "BaselineFinish")
            Else
                tempDates(0) = retDate
            End If
            If _additionalShapeOptions.HasOtherRefTask Then
                tempDates(1) = MSPUtilities.GetMaxFinish(_prjApp.ActiveProject, tempUIDArr, _additionalShapeOptions.OtherRefTaskFinishField)
            Else
                tempDates(1) = retDate
            End If
            If _importAsMilestones = True Then
                tempUIDArr = _slideUIDs
                If _milestoneDateIsFinish = True Then
                    tempDF = "BaselineFinish"
                Else
                    tempDF = "BaselineStart"
                End If
            Else
                tempUIDArr = MSPUtilities.ReturnMilestoneOnlyUIDs(_prjApp.ActiveProject, _slideUIDs)
            End If
            If _additionalShapeOptions.HasBaselineRefMilestone Then
                tempDates(2) = MSPUtilities.GetMaxFinish(_prjApp.ActiveProject, tempUIDArr, tempDF)
            Else
                tempDates(2) = retDate
            End If
            If _additionalShapeOptions.HasDeadlineRefMilestone Then
                tempDates(3) = MSPUtilities.GetMaxFinish(_prjApp.ActiveProject, tempUIDArr, "Deadline")
            Else
                tempDates(3) = retDate
            End If
            If _additionalShapeOptions.HasOtherRefMilestone Then
                tempDates(4) = MSPUtilities.GetMaxFinish(_prjApp.ActiveProject, tempUIDArr, _additionalShapeOptions.OtherRefMSDateField)
            Else
                tempDates(4) = retDate
            End If
            For i = 0 To UBound(tempDates)
                If tempDates(i) > retDate Then retDate = tempDates(i)
            Next
        End If
        Return retDate
    End Function

    ''' <summary>
    ''' Copies the remaining UIDs from the front up to and including the cutoff UID. Example:
    ''' remaining {10, 20, 30, 40} with cutoff 30 gives {10, 20, 30}. It returns Nothing when no
    ''' UIDs remain or the cutoff is 0, since comparing an Integer with Nothing tests against 0.
    ''' </summary>
    Public Function GetPartialUIDs() As Integer()
        Dim arrayIndex As Integer = 0
        Dim retArr() As Integer = Nothing
        If _remainingUIDs IsNot Nothing And _cutoffTaskUID <> Nothing Then
            Do
                ReDim Preserve retArr(arrayIndex)
                retArr(arrayIndex) = _remainingUIDs(arrayIndex)
                arrayIndex += 1
            Loop Until _remainingUIDs(arrayIndex) = _cutoffTaskUID
            ReDim Preserve retArr(arrayIndex)
            retArr(arrayIndex) = _remainingUIDs(arrayIndex)
            arrayIndex += 1
        End If
        Return retArr
    End Function

    ''' <summary>
    ''' Returns the remaining UIDs that come after the first _slideUIDs.Length entries, so it must
    ''' run before _slideUIDs changes. Example: remaining {10, 20, 30, 40} and page {10, 20, 30}
    ''' give {40}. When the two lengths are equal the loop never runs and Nothing is returned.
    ''' </summary>
    Private Function GetRemainingUIDs() As Integer()
        Dim retArr() As Integer = Nothing
        Dim arrayIndex As Integer = 0
        For counter = _slideUIDs.Length To UBound(_remainingUIDs)
            ReDim Preserve retArr(arrayIndex)
            retArr(arrayIndex) = _remainingUIDs(counter)
            arrayIndex += 1
        Next
        Return retArr
    End Function
#End Region

#Region "Main Task Shape Methods"
    ''' <summary>
    ''' The grouped import makes a single shape, so it skips the same-plane step.
    ''' </summary>
    Private Sub CreateMSPTaskShapes()
        If _groupAllIntoOneShape = True Then
            Call CreateOneGroupedShape()
        Else
            _shapeNames = Nothing
            ' Unique ID matching, in any case, makes one shape per task; any other field groups
            ' tasks by that field's text.
            If _matchField.ToLower = "unique id" Or _matchField.ToLower = "category + unique id" Then
                CreateMSPTaskShapesByID()
            Else
                CreateMSPTaskShapesByField()
            End If
            If _shapeNames Is Nothing = False AndAlso _samePlane = True Then
                ' Only the shapes collected for this page are placed on one plane.
                Dim samePlaneObject As New TaskShapePlane(_pres.Slides.FindBySlideID(_slideID).Shapes.Range(_shapeNames))
                samePlaneObject.CreatePlane()
            End If
        End If
    End Sub

    ''' <summary>
    ''' After Gantt formatting, replaces the text of each single-task main shape with the chosen
    ''' Project field, looked up by name through FieldNameToFieldConstant. Shapes covering several
    ''' UIDs keep their text. A task or field that cannot be read also leaves the text unchanged,
    ''' because the error is swallowed.
    ''' </summary>
    Private Sub SetAdditionalGanttText()
        Dim taskShps() As Microsoft.Office.Interop.PowerPoint.Shape = Task.GetOnlyMainTaskShapeArray(_pres, _slideID)
        If taskShps Is Nothing = False And _ganttTextField.ToLower <> "none" Then
            For i = 0 To UBound(taskShps)
                Dim shpUIDs() As Integer
                shpUIDs = Task.GetTaskShapeMSPReferenceUIDs(taskShps(i))
                If shpUIDs.Length = 1 Then
                    Try
                        Task.GetGroupedTaskMainShape(taskShps(i)).TextFrame.TextRange.Text = _prjApp.ActiveProject.Tasks.UniqueID(shpUIDs(0)).GetField(_prjApp.FieldNameToFieldConstant(Me._ganttTextField))
                    Catch ex As Exception
                    End Try
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Makes one shape per page UID. For each task with valid import dates it resolves the legend
    ''' type and switches it to a Complete variant at 100 %. It then creates and styles the shape,
    ''' writes its alt text, adds dates and optionally converts it to a start or finish milestone.
    ''' Legends, a progress bar and reference shapes are added last. Tasks that cannot be found, or
    ''' whose dates fail ImportDatesAreValid, produce no shape.
    ''' </summary>
    Private Sub CreateMSPTaskShapesByID()
        Dim tempTask As MSProjectApi.Task
        Dim taskType As String = "Task"
        Dim secondaryType As String = ""
        Dim legendTT As String = "Task"
        Dim tskShpTxt$
        Dim tskShp As Microsoft.Office.Interop.PowerPoint.Shape
        ' Only a starting value; the dual-type branch replaces it with the type's own shape style
        ' so that style can be restored afterwards.
        Dim shpStyle$ = Globals.PresentationPro.Defaults.LegendDefaults("Task").LegendShapeStyle

        Dim progBar As New ProgressBarIncrementer(_prjApp.ActiveSelection.Tasks.Count)
        progBar.ShowProgressBarForm("Processing...")

        For i = 0 To UBound(_slideUIDs)
            ' A UID that cannot be looked up makes the call throw; it is then treated as a missing
            ' task and skipped.
            Try
                tempTask = _prjApp.ActiveProject.Tasks.UniqueID(_slideUIDs(i))
            Catch ex As Exception
                tempTask = Nothing
            End Try
            If tempTask Is Nothing = False Then
                If ImportDatesAreValid(tempTask) = True Then
                    If _overrideTaskTypes = True And Not String.IsNullOrWhiteSpace(_overridingTaskType) Then
                        taskType = _overridingTaskType
                    Else
                        taskType = MSPUtilities.GetTaskType(tempTask, _codeField, False, True)
                        Dim legendTypeArray As String() = LegendDefaultSettings.LegendTypesArray
                        ' When the derived type matches a known legend type ignoring case, that
                        ' legend type's own spelling is used, so later legend lookups see one
                        ' consistent name.
                        If legendTypeArray.Contains(taskType, StringComparer.InvariantCultureIgnoreCase) Then
                            taskType = legendTypeArray.FirstOrDefault(Function(l) l.Equals(taskType, StringComparison.InvariantCultureIgnoreCase))
                        End If
                    End If
                    ' A slash would clash with the "Type/Milestone" dual-type form built below,
                    ' and commas separate alt-text entries. Such a type is reported and replaced
                    ' by the automatic type.
                    If taskType.Contains("/") Or taskType.Contains("\") Or taskType.Contains(",") = True Then
                        MsgBox("""" & taskType & """ cannot be used as a task type because it contains invalid characters. slashes or commas cannot be used.", MsgBoxStyle.Exclamation, "Presentation Professional")
                        taskType = MSPUtilities.GetTaskType(tempTask, "Auto", False, True)
                    End If

                    ' Complete variants apply only to the task, summary and milestone types, and
                    ' only when complete legends are on and the task is exactly 100 % complete.
                    Select Case taskType.ToLower
                        Case "task"
                            If _addCompleteLegends And tempTask.PercentComplete = 100 Then
                                taskType = "Task Complete"
                            End If
                        Case "summary"
                            If _addCompleteLegends And tempTask.PercentComplete = 100 Then
                                taskType = "Summary Complete"
                            End If
                        Case "milestone"
                            If _addCompleteLegends And tempTask.PercentComplete = 100 Then
                                taskType = "Milestone Complete"
                            End If
                    End Select
                    legendTT = taskType
                    Call Legend.CreateNewLegendType(taskType)
                    tskShpTxt = GetMSPText(tempTask)
                    ' A task that is a milestone in Project but has a non-milestone type gets the
                    ' dual legend type "Type/Milestone". If that type's shape style is not a
                    ' milestone shape, its global default is switched to the Milestone style so
                    ' the new shape is created with it; the original style is put back after
                    ' creation.
                    If tempTask.Milestone = True And taskType.ToLower <> "milestone" And taskType.ToLower <> "milestone complete" Then
                        secondaryType = "Milestone"
                        legendTT = taskType & "/" & secondaryType
                        With Globals.PresentationPro.Defaults
                            shpStyle = .LegendDefaults(taskType).LegendShapeStyle
                            If ShapeStyles.ShapeStyleIsMilestoneShape(shpStyle) = False Then
                                .LegendDefaults(taskType).LegendShapeStyle = .LegendDefaults("Milestone").LegendShapeStyle
                            End If
                        End With
                    End If
                    tskShp = Task.CreateTaskShape(_pres, _slideID, legendTT, Me.GetImportStartDate(tempTask), Me.GetImportFinishDate(tempTask), tskShpTxt, _topMargin, _shapeHeight, Task.GetDeafultTaskShapeStyles(_pres, _slideID, taskType), _importAsMilestones)
                    If tempTask.Milestone = True And taskType.ToLower <> "milestone" And taskType.ToLower <> "milestone complete" Then
                        ' Equal width and height give the dual-type milestone a square footprint.
                        tskShp.Width = tskShp.Height
                        If ShapeStyles.ShapeStyleIsMilestoneShape(shpStyle) = False Then
                            SetMilestoneStylesForDualTypes(tskShp)
                            tskShp = ShapeStyles.ConvertShapeToMilestoneShape(tskShp, "")
                        End If
                        ' Puts back the type's default style changed above, so later shapes of
                        ' this type are unaffected.
                        Globals.PresentationPro.Defaults.LegendDefaults(taskType).LegendShapeStyle = shpStyle
                    End If
                    Call TextTools.SetTextAlignment(Globals.PresentationPro.Defaults.TaskDefaults.TextAlignment, tskShp)
                    ' The alt text reads, for example, "MSP UIDs:42,MSP MF:Unique ID,MSP
                    ' CF:Text1,MSP DFs:Start/Finish", optionally followed by ",MSP Cat:" and the
                    ' category. The same text is then copied to the grouped main shape.
                    tskShp.AlternativeText = "MSP UIDs:" & _slideUIDs(i) & ",MSP MF:" & _matchField & ",MSP CF:" & _codeField
                    tskShp.AlternativeText &= String.Format(",MSP DFs:{0}", GetDateFieldString(tempTask))

                    AssignCategoryToAltText(tskShp)
                    Task.GetGroupedTaskMainShape(tskShp).AlternativeText = tskShp.AlternativeText
                    AddDates(tskShp)
                    If _importAsMilestones = True Then
                        tskShp = ConvertSingleUIDShapeToMilestone(tskShp)
                        ' Conversion can change the shape's primary type, so the type is read back
                        ' from the shape before choosing the legend.
                        taskType = Task.GetTaskShapePrimaryType(tskShp)
                    End If
                    If _samePlane = True Then AddShapeNamesToArrayForSamePlane(tskShp.Name)
                    If _addLegends = True Then AddNewLegendForImport(taskType)
                    With _additionalShapeOptions
                        ' The percent comes from the configured field as Project text, which
                        ' AddProgressBarToTaskImportedTask parses.
                        If .HasProgressBar Then AddProgressBarToTaskImportedTask(tskShp, tempTask.GetField(_prjApp.FieldNameToFieldConstant(.MSPPctCompleteField)))
                        ' Reference bars are drawn only for true tasks, and only when the
                        ' reference start is not after its finish.
                        If .HasBaselineRefTask And tempTask.Milestone = False And Task.IsTaskTypeAStartOrFinishMilestone(tskShp) = False Then
                            Dim tempStart As Date = MSPUtilities.GetTaskDate(tempTask, "BaselineStart")
                            Dim tempFinish As Date = MSPUtilities.GetTaskDate(tempTask, "BaselineFinish")
                            If tempStart <= tempFinish Then AddReferenceTaskToImportedTask(tskShp, tempStart, tempFinish, TaskReferenceType.Baseline)
                        End If
                        If .HasOtherRefTask And tempTask.Milestone = False And Task.IsTaskTypeAStartOrFinishMilestone(tskShp) = False Then
                            Dim tempStart As Date = MSPUtilities.GetTaskDate(tempTask, .OtherRefTaskStartField)
                            Dim tempFinish As Date = MSPUtilities.GetTaskDate(tempTask, .OtherRefTaskFinishField)
                            If tempStart <= tempFinish Then AddReferenceTaskToImportedTask(tskShp, tempStart, tempFinish, TaskReferenceType.Other)
                        End If
                        If .HasBaselineRefMilestone And (tempTask.Milestone = True Or Task.IsTaskTypeAStartOrFinishMilestone(tskShp) = True) Then
                            Dim strDF As String = "BaselineFinish"
                            ' Start-dated milestone conversions compare against the baseline
                            ' start; every other case uses the baseline finish.
                            If Task.IsTaskTypeAStartOrFinishMilestone(tskShp) = True AndAlso _milestoneDateIsFinish = False Then
                                strDF = "BaselineStart"
                            End If
                            AddReferenceMSToImportedTask(tskShp, MSPUtilities.GetTaskDate(tempTask, strDF), TaskReferenceType.Baseline)
                        End If
                        If .HasDeadlineRefMilestone And (tempTask.Milestone = True Or Task.IsTaskTypeAStartOrFinishMilestone(tskShp) = True) Then
                            AddReferenceMSToImportedTask(tskShp, MSPUtilities.GetTaskDate(tempTask, "Deadline"), TaskReferenceType.Deadline)
                        End If
                        If .HasOtherRefMilestone And (tempTask.Milestone = True Or Task.IsTaskTypeAStartOrFinishMilestone(tskShp) = True) Then
                            AddReferenceMSToImportedTask(tskShp, MSPUtilities.GetTaskDate(tempTask, .OtherRefMSDateField), TaskReferenceType.Other)
                        End If
                    End With
                End If
                ' Counted for every task that was found, including those skipped for invalid
                ' dates.
                progBar.IncrementProgressBar()
            End If
        Next
        progBar.CloseProgressBarForm()
    End Sub

    ''' <summary>
    ''' A task is importable only when both its chosen start field and its chosen finish field give
    ''' a date other than Date.MinValue or Date.MaxValue.
    ''' </summary>
    Private Function ImportDatesAreValid(t As MSProjectApi.Task) As Boolean
        Dim retBool As Boolean = True
        Dim stDate As Date = MSPUtilities.GetTaskDate(t, GetTaskDateField(t, True))
        Dim finDate As Date = MSPUtilities.GetTaskDate(t, GetTaskDateField(t, False))

        If stDate = Date.MinValue Or stDate = Date.MaxValue Then retBool = False
        If finDate = Date.MinValue Or finDate = Date.MaxValue Then retBool = False

        Return retBool
    End Function

    Private Function GetImportStartDate(t As MSProjectApi.Task) As Date
        Return GetImportDate(t, True)
    End Function

    Private Function GetImportFinishDate(t As MSProjectApi.Task) As Date
        Return GetImportDate(t, False)
    End Function

    ''' <summary>
    ''' Reads the field chosen for the task's type, and falls back to the plain Start or Finish
    ''' field when that gives Date.MinValue or Date.MaxValue.
    ''' </summary>
    Private Function GetImportDate(t As MSProjectApi.Task, start As Boolean) As Date
        Dim retDate As Date = MSPUtilities.GetTaskDate(t, GetTaskDateField(t, start))
        If retDate = Date.MinValue Or retDate = Date.MaxValue Then
            If start Then
                retDate = MSPUtilities.GetTaskDate(t, "Start")
            Else
                retDate = MSPUtilities.GetTaskDate(t, "Finish")
            End If
        End If
        Return retDate
    End Function

    ''' <summary>
    ''' Turns a single-task shape into a start or finish milestone, unless its secondary type is
    ''' already a milestone type. The shape's text becomes the milestone text field. The completed
    ''' look is used only when complete legends are on or already on the slide: a finish milestone
    ''' counts as complete at 100 %, a start milestone as soon as any progress exists. Example: a
    ''' task at 40 % becomes a complete start milestone but an incomplete finish milestone.
    ''' Single-type shapes then take their type's default styles, and dual types take the milestone
    ''' styles.
    ''' </summary>
    Private Function ConvertSingleUIDShapeToMilestone(tskShp As Microsoft.Office.Interop.PowerPoint.Shape) As Microsoft.Office.Interop.PowerPoint.Shape
        Dim taskT As MSProjectApi.Task
        If _importAsMilestones = True Then
            taskT = _prjApp.ActiveProject.Tasks.UniqueID(Task.GetTaskShapeMSPReferenceUIDs(tskShp).FirstOrDefault)
            If taskT Is Nothing = False Then
                If Task.IsTaskTypeAMilestoneType(Task.GetTaskShapeSecondaryType(tskShp)) = False Then
                    tskShp.TextFrame.TextRange.Text = GetStartOrFinishMilestoneText(taskT)
                    If _addCompleteLegends = True Or Legend.CompleteLegendExistsOnSlide(_pres, _slideID, CompleteLegendType.MilestoneComplete) = True Then 'complete legends should be added or already exists on slide
                        If _milestoneDateIsFinish = True Then
                            If taskT.PercentComplete = 100 Then
                                tskShp = Task.ConvertTaskShapeToStartOrFinishMilestone(tskShp, _milestoneDateIsFinish, True)
                            Else
                                tskShp = Task.ConvertTaskShapeToStartOrFinishMilestone(tskShp, _milestoneDateIsFinish, False)
                            End If
                        Else
                            If taskT.PercentComplete > 0 Then
                                tskShp = Task.ConvertTaskShapeToStartOrFinishMilestone(tskShp, _milestoneDateIsFinish, True)
                            Else
                                tskShp = Task.ConvertTaskShapeToStartOrFinishMilestone(tskShp, _milestoneDateIsFinish, False)
                            End If
                        End If
                    Else
                        tskShp = Task.ConvertTaskShapeToStartOrFinishMilestone(tskShp, _milestoneDateIsFinish, False)
                    End If
                    If Task.GetTaskShapeType(tskShp).Contains("/") = False Then
                        tskShp = Task.GetDeafultTaskShapeStyles(_pres, _slideID, Task.GetTaskShapePrimaryType(tskShp)).SetShapeStyles(tskShp)
                    Else
                        SetMilestoneStylesForDualTypes(tskShp)
                    End If
                End If
            End If
        End If
        Return tskShp
    End Function

    ''' <summary>
    ''' Uses the primary type's legend style when it is already a milestone shape, and otherwise the
    ''' Milestone legend's. It copies that legend's shape style, font size, bold, italic, underline
    ''' and colour onto the shape.
    ''' </summary>
    Private Sub SetMilestoneStylesForDualTypes(tskShp As Microsoft.Office.Interop.PowerPoint.Shape)
        Dim legendType As String
        Dim prjDefs = Globals.PresentationPro.Defaults
        legendType = "Milestone"
        If ShapeStyles.ShapeStyleIsMilestoneShape(prjDefs.LegendDefaults(Task.GetTaskShapePrimaryType(tskShp)).LegendShapeStyle) = True Then legendType = Task.GetTaskShapePrimaryType(tskShp)
        Task.UpdateTaskShapeStyle(tskShp, prjDefs.LegendDefaults(legendType).LegendShapeStyle)
        tskShp.TextFrame.TextRange.Font.Size = prjDefs.LegendDefaults(legendType).FontSize
        tskShp.TextFrame.TextRange.Font.Bold = prjDefs.LegendDefaults(legendType).FontBold
        tskShp.TextFrame.TextRange.Font.Italic = prjDefs.LegendDefaults(legendType).FontItalic
        tskShp.TextFrame.TextRange.Font.Underline = prjDefs.LegendDefaults(legendType).FontUnderline
        tskShp.TextFrame.TextRange.Font.Color.RGB = ColorUtilities.ARGBToRGB(prjDefs.LegendDefaults(legendType).FontColorARGB)
    End Sub

    ''' <summary>
    ''' Skips tasks drawn with a milestone shape. It strips one trailing "%" and converts the rest
    ''' to an integer, drawing a bar only for 1 to 100. Example: "45%" becomes 45 and gets a bar,
    ''' while "0%" gets none. The bar's alt text records the percent field as "MSP %F:".
    ''' </summary>
    Private Sub AddProgressBarToTaskImportedTask(TaskShape As Microsoft.Office.Interop.PowerPoint.Shape, Pct As String)
        If Not ShapeStyles.ShapeStyleIsMilestoneShape(Task.GetTaskShapeStyle(TaskShape)) Then
            If Pct.Contains("%") Then Pct = Left(Pct, Pct.Length - 1)
            Pct = CInt(Pct)
            If Pct > 0 And Pct < 101 Then
                Dim prgSettings As ProgressbarDefaultSettings = Globals.PresentationPro.Defaults.ProgressBarDefaults
                Dim CurrentProgressBar As ProgressBar = New ProgressBar(prgSettings.ProgressBarFillColorARGB, Pct, prgSettings.Position, prgSettings.TextAlignment)
                CurrentProgressBar.CreateProgressBarShape(TaskShape)
                ProgressBar.GetTaskProgressBarShape(TaskShape).AlternativeText = "MSP %F:" & Me._additionalShapeOptions.MSPPctCompleteField
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds a reference bar for the given task shape, with text and field names chosen by
    ''' reference type, adds dates, and records the fields as "MSP SF:" and "MSP FF:". A start equal
    ''' to Date.MaxValue or a finish equal to Date.MinValue, the sentinels for no date, draws
    ''' nothing.
    ''' </summary>
    Private Sub AddReferenceTaskToImportedTask(TaskShape As Microsoft.Office.Interop.PowerPoint.Shape, ByVal start As Date, finish As Date, refType As TaskReferenceType)
        Dim tempTaskShape As Microsoft.Office.Interop.PowerPoint.Shape
        Dim tempShapeText As String
        Dim startField As String
        Dim finishField As String
        If refType = TaskReferenceType.Baseline Then
            tempShapeText = Me._additionalShapeOptions.BaselineRefTaskText
            startField = "BaselineStart"
            finishField = "BaselineFinish"
        Else
            tempShapeText = Me._additionalShapeOptions.OtherRefTaskText
            startField = Me._additionalShapeOptions.OtherRefTaskStartField
            finishField = Me._additionalShapeOptions.OtherRefTaskFinishField
        End If
        If start <> Date.MaxValue And finish <> Date.MinValue Then
            Dim refShapeStyles = Task.GetReferenceShapeStyles(TaskShape, refType)
            Dim refTaskSettings = Globals.PresentationPro.Defaults.ReferenceTaskDefaults(refType)
            tempTaskShape = Task.CreateReferenceTaskShape(TaskShape, refType, start, finish, tempShapeText, refTaskSettings.TextAlignment, refTaskSettings.RelativeSize, refShapeStyles, -1)
            AddDates(tempTaskShape)
            tempTaskShape.AlternativeText = "MSP SF:" & startField & ",MSP FF:" & finishField
            If Me._addLegends = True Then AddReferenceShapeLegend(tempTaskShape, refShapeStyles)
        End If
    End Sub

    ''' <summary>
    ''' Builds a reference milestone at one date, with text and recorded field chosen by reference
    ''' type; a date equal to either sentinel draws nothing. The alt text records the field as "MSP
    ''' DF:".
    ''' </summary>
    Private Sub AddReferenceMSToImportedTask(MSShape As Microsoft.Office.Interop.PowerPoint.Shape, refDate As Date, refType As TaskReferenceType)
        Dim tempMSShape As Microsoft.Office.Interop.PowerPoint.Shape
        Dim tempShapeText As String
        Dim tempDateField As String
        Select Case refType
            Case TaskReferenceType.Baseline
                tempShapeText = Me._additionalShapeOptions.BaselineRefMSText
                tempDateField = "BaselineFinish"
            Case TaskReferenceType.Deadline
                tempShapeText = Me._additionalShapeOptions.DeadlineRefMSText
                tempDateField = "Deadline"
            Case TaskReferenceType.Other
                tempShapeText = Me._additionalShapeOptions.OtherRefMSText
                tempDateField = Me._additionalShapeOptions.OtherRefMSDateField
        End Select
        If refDate <> Date.MinValue And refDate <> Date.MaxValue Then
            Dim shpStyles = Task.GetReferenceShapeStyles(MSShape, refType)
            Dim refMSSettings = Globals.PresentationPro.Defaults.ReferenceMilestoneDefaults(refType)
            tempMSShape = Task.CreateReferenceMilestone(MSShape, refType, refDate, tempShapeText, refMSSettings.TextAlignment, refMSSettings.RelativeSize, shpStyles, -1, refMSSettings.AddConnectingLine)
            AddDates(tempMSShape)
            tempMSShape.AlternativeText = "MSP DF:" & tempDateField
            If Me._addLegends = True Then AddReferenceShapeLegend(tempMSShape, shpStyles)
        End If
    End Sub

    ''' <summary>
    ''' Adds a legend for the reference shape's primary type only when the slide has none yet, so
    ''' repeated references share one legend entry.
    ''' </summary>
    Private Sub AddReferenceShapeLegend(refShape As Microsoft.Office.Interop.PowerPoint.Shape, refShapeStyles As ShapeStyles)
        If Legend.ReturnLegendShape(_pres, _slideID, Task.GetTaskShapePrimaryType(refShape)) Is Nothing = True Then
            Call Legend.AddLegend(Task.GetTaskShapePrimaryType(refShape), refShapeStyles.ShapeStyle, refShapeStyles)
        End If
    End Sub

    ''' <summary>
    ''' Builds a rectangle style from the timeline's colours, outline, effects and font, using the
    ''' fill colour for all three colour slots and centred text. A Timeline legend is added only if
    ''' the slide has none.
    ''' </summary>
    Private Sub AddNewTimelineLegendForImport(existingTimeline As Timeline)
        Dim timelineLegend As Microsoft.Office.Interop.PowerPoint.Shape = Legend.ReturnLegendShape(_pres, _slideID, "Timeline")
        Dim sty As ShapeStyles
        Dim refTimeline = existingTimeline
        sty = New ShapeStyles("Rectangle", refTimeline.HasGradient, refTimeline.FillColorRGB, refTimeline.FillColorRGB, refTimeline.FillColorRGB, refTimeline.HasOutline,
                              refTimeline.OutlineColorRGB, refTimeline.OutlineWeight, refTimeline.HasBevel, refTimeline.HasShadow, refTimeline.FontColorRGB, refTimeline.FontSize,
                              "Center", refTimeline.FontBold, refTimeline.FontItalic, refTimeline.FontUnderline)
        If timelineLegend Is Nothing Then
            Call Legend.AddLegend("Timeline", "Rectangle", sty)
        End If
    End Sub

    ''' <summary>
    ''' Start and finish milestone types ("smilestone" and "fmilestone", with or without "
    ''' complete") share the plain Milestone legends, so they are mapped before the lookup; a legend
    ''' is added only when missing.
    ''' </summary>
    Private Sub AddNewLegendForImport(LegendType As String)
        If LegendType.ToLower = "smilestone" Or LegendType.ToLower = "fmilestone" Then LegendType = "Milestone"
        If LegendType.ToLower = "smilestone complete" Or LegendType.ToLower = "fmilestone complete" Then LegendType = "Milestone Complete"
        If Legend.ReturnLegendShape(_pres, _slideID, LegendType) Is Nothing = True Then
            Call Legend.AddLegend(LegendType, Globals.PresentationPro.Defaults.LegendDefaults(LegendType).LegendShapeStyle, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Makes one shape per distinct non-empty value of the match field among the page's tasks. Each
    ''' value's earliest start and latest finish come from the summary date fields. tempUIDArray is
    ''' handed to those lookups and then supplies the group's UIDs for its type, alt text and
    ''' progress bar. The shape's text is the value itself unless the summary text setting is
    ''' "None". Reference bars come from the group's baseline or other fields; no reference
    ''' milestones are added here.
    ''' </summary>
    Private Sub CreateMSPTaskShapesByField()
        Dim currentStartDate As Date?
        Dim currentFinishDate As Date?
        Dim tskShp As Microsoft.Office.Interop.PowerPoint.Shape
        Dim fieldArr() As String = GetUniqueFieldTextArray()
        Dim progBar As New ProgressBarIncrementer(fieldArr.Length)
        Dim tempUIDArray() As Integer = Nothing
        progBar.ShowProgressBarForm("Processing...")

        ' Any failure ends the remaining groups and is reported; the progress form is still closed below.
        Try
            For i = 0 To UBound(fieldArr)
                currentStartDate = MSPUtilities.GetTasksMinStart(_prjApp.ActiveProject, _matchField, fieldArr(i), tempUIDArray, _slideUIDs, GetTaskDateField("summary", True))
                currentFinishDate = MSPUtilities.GetTasksMaxFinish(_prjApp.ActiveProject, _matchField, fieldArr(i), tempUIDArray, _slideUIDs, GetTaskDateField("summary", False))
                Dim taskType As String = GetHammockTaskType(tempUIDArray)
                Dim textElement$
                If Me._summaryTextField.Equals("None", StringComparison.InvariantCultureIgnoreCase) Then
                    textElement = String.Empty
                Else
                    textElement = fieldArr(i)
                End If
                tskShp = Task.CreateTaskShape(_pres, _slideID, taskType, currentStartDate, currentFinishDate, textElement, _topMargin, _shapeHeight, Task.GetDeafultTaskShapeStyles(_pres, _slideID, taskType), _importAsMilestones)
                Call TextTools.SetTextAlignment("Auto", tskShp)
                ' UIDs are joined with ";", so the whole group stays within one comma-separated
                ' entry, for example "MSP UIDs:12;15;19,MSP MF:Text2,...".
                tskShp.AlternativeText = "MSP UIDs:" & Join(ArrayUtilities.ConvertArrayIntoStringArray(tempUIDArray), ";")
                tskShp.AlternativeText &= ",MSP MF:" & _matchField & ",MSP CF:" & _codeField
                tskShp.AlternativeText &= ",MSP DFs:" & _summaryDateFields

                Task.GetGroupedTaskMainShape(tskShp).AlternativeText = tskShp.AlternativeText

                AddDates(tskShp)
                ' Skipped when importing as milestones, because ConvertMultiUIDShapeToMilestones
                ' adds the milestone legends itself.
                If _addLegends = True AndAlso _importAsMilestones = False Then AddNewLegendForImport(taskType)
                With _additionalShapeOptions
                    AddHammockProgressBar(tskShp, tempUIDArray)
                    If .HasBaselineRefTask Then
                        currentStartDate = MSPUtilities.GetSelectedTasksMinStart(_prjApp, _matchField, fieldArr(i), tempUIDArray, "BaselineStart")
                        currentFinishDate = MSPUtilities.GetSelectedTasksMaxFinish(_prjApp, _matchField, fieldArr(i), tempUIDArray, "BaselineFinish")
                        If currentStartDate <= currentFinishDate Then AddReferenceTaskToImportedTask(tskShp, currentStartDate, currentFinishDate, TaskReferenceType.Baseline)
                    End If
                    If .HasOtherRefTask Then
                        currentStartDate = MSPUtilities.GetSelectedTasksMinStart(_prjApp, _matchField, fieldArr(i), tempUIDArray, .OtherRefTaskStartField)
                        currentFinishDate = MSPUtilities.GetSelectedTasksMaxFinish(_prjApp, _matchField, fieldArr(i), tempUIDArray, .OtherRefTaskFinishField)
                        If currentStartDate <= currentFinishDate Then AddReferenceTaskToImportedTask(tskShp, currentStartDate, currentFinishDate, TaskReferenceType.Other)
                    End If
                End With
                tskShp = ConvertMultiUIDShapeToMilestones(tskShp)
                If _samePlane = True Then AddShapeNamesToArrayForSamePlane(tskShp.Name)

                ' Reset to a single-element array before the next value's lookups.
                ReDim tempUIDArray(0)

                progBar.IncrementProgressBar()
            Next

        Catch ex As Exception
            MsgBox("An error occurred while creating the task shapes: " & ex.Message, MsgBoxStyle.Exclamation, "Presentation Professional")
        End Try
        progBar.CloseProgressBarForm()
    End Sub


    ''' <summary>
    ''' Type for a shape covering several tasks. The override wins when one is set. Otherwise the
    ''' type is "Summary Complete" when complete legends are on or already on the slide and the
    ''' group's percent complete is 100, and "Summary" in every other case.
    ''' </summary>
    Private Function GetHammockTaskType(UIDArray As Integer()) As String
        Dim retStr As String = "Summary"
        If _overrideTaskTypes And Not String.IsNullOrWhiteSpace(_overridingTaskType) Then
            retStr = _overridingTaskType
        ElseIf (Legend.CompleteLegendExistsOnSlide(_pres, _slideID, CompleteLegendType.SummaryComplete) = True Or _addCompleteLegends = True) AndAlso MSPUtilities.GetHammockPercentComplete(UIDArray, _prjApp.ActiveProject, PjPercentCompleteField.PctComplete) = 100 Then
            retStr = "Summary Complete"
        End If
        Return retStr
    End Function

    ''' <summary>
    ''' UBound on a Nothing array throws, so the first name creates a one-element array; each later
    ''' name grows it by one.
    ''' </summary>
    Private Sub AddShapeNamesToArrayForSamePlane(tskShpName As String)
        Try
            ReDim Preserve _shapeNames(UBound(_shapeNames) + 1)
        Catch
            ReDim Preserve _shapeNames(0)
        End Try
        _shapeNames(UBound(_shapeNames)) = tskShpName
    End Sub

    ''' <summary>
    ''' Any error ends the method with a message, keeping whatever shapes were already made.
    ''' </summary>
    Private Sub CreateOneGroupedShape()
        ' The whole page becomes one shape from its earliest start to its latest finish, using the
        ' summary date fields. Unlike the by-field path, its alt text lists every page UID and
        ' also gets the category.
        Try
            Dim minDate As Date? = GetSelectionMinStartDate()
            Dim maxDate As Date? = GetSelectionMaxFinishDate()
            If minDate Is Nothing = False And maxDate Is Nothing = False Then
                Dim tskShp As Microsoft.Office.Interop.PowerPoint.Shape
                ' InputBox returns an empty string when cancelled, which gives a shape with no
                ' text rather than stopping the import.
                Dim taskText As String = InputBox("Please enter a name for the grouped shape.", "Enter shape name")
                Dim taskType As String = GetHammockTaskType(_slideUIDs)
                tskShp = Task.CreateTaskShape(_pres, _slideID, taskType, minDate, maxDate, taskText, _topMargin, _shapeHeight, Task.GetDeafultTaskShapeStyles(_pres, _slideID, taskType), _importAsMilestones)
                Call TextTools.SetTextAlignment("Auto", tskShp)
                tskShp.AlternativeText = "MSP UIDs:" & Join(ArrayUtilities.ConvertArrayIntoStringArray(_slideUIDs), ";")
                tskShp.AlternativeText &= ",MSP MF:" & _matchField & ",MSP CF:" & _codeField
                tskShp.AlternativeText &= String.Format(",MSP DFs:{0}", Me._summaryDateFields)

                AssignCategoryToAltText(tskShp)
                Task.GetGroupedTaskMainShape(tskShp).AlternativeText = tskShp.AlternativeText

                AddDates(tskShp)
                If _addLegends = True AndAlso _importAsMilestones = False Then AddNewLegendForImport(taskType)
                With _additionalShapeOptions
                    AddHammockProgressBar(tskShp, _slideUIDs)
                    If .HasBaselineRefTask Then
                        minDate = MSPUtilities.GetMinStart(_prjApp.ActiveProject, _slideUIDs, "BaselineStart")
                        maxDate = MSPUtilities.GetMaxFinish(_prjApp.ActiveProject, _slideUIDs, "BaselineFinish")
                        ' A missing reference date on either side, or a start after the finish,
                        ' skips the reference bar.
                        If minDate Is Nothing = False AndAlso maxDate Is Nothing = False AndAlso minDate <= maxDate Then AddReferenceTaskToImportedTask(tskShp, minDate, maxDate, TaskReferenceType.Baseline)
                    End If
                    If .HasOtherRefTask Then
                        minDate = MSPUtilities.GetMinStart(_prjApp.ActiveProject, _slideUIDs, .OtherRefTaskStartField)
                        maxDate = MSPUtilities.GetMaxFinish(_prjApp.ActiveProject, _slideUIDs, .OtherRefTaskFinishField)
                        If minDate Is Nothing = False AndAlso maxDate Is Nothing = False AndAlso minDate <= maxDate Then AddReferenceTaskToImportedTask(tskShp, minDate, maxDate, TaskReferenceType.Other)
                    End If
                End With
                Call ConvertMultiUIDShapeToMilestones(tskShp)
            End If
        Catch ex As Exception
            MsgBox("An error occurred while creating the grouped shape: " & ex.Message, MsgBoxStyle.Exclamation, "Presentation Professional")
        End Try
    End Sub

    ''' <summary>
    ''' Converts the configured field name to its enum value, takes the group's percent complete
    ''' across the UIDs, and passes it to the shared progress-bar routine.
    ''' </summary>
    Private Sub AddHammockProgressBar(tskShp As Microsoft.Office.Interop.PowerPoint.Shape, UIDs As Integer())
        If Me._additionalShapeOptions.HasProgressBar = True Then
            Dim tempPctCField As PjPercentCompleteField = MSPUtilities.GetPjPercentCompleteFieldFromString(Me._additionalShapeOptions.MSPPctCompleteField)
            Dim tempPct As Integer = MSPUtilities.GetHammockPercentComplete(UIDs, _prjApp.ActiveProject, tempPctCField)
            AddProgressBarToTaskImportedTask(tskShp, tempPct)
        End If
    End Sub

    ''' <summary>
    ''' Appends ",MSP Cat:" and the project category, but only when category matching is on and the
    ''' category is not blank.
    ''' </summary>
    Private Sub AssignCategoryToAltText(tskShp As Microsoft.Office.Interop.PowerPoint.Shape)
        If _includeCategories = True Then
            Dim cat = MSPUtilities.GetProjectCategory(_prjApp.ActiveProject)
            If String.IsNullOrWhiteSpace(cat) = False Then tskShp.AlternativeText &= ",MSP Cat:" & cat
        End If
    End Sub

    ''' <summary>
    ''' Converts a multi-task shape into a start or finish milestone when importing as milestones.
    ''' With complete legends on or present, a finish milestone is complete once the group has
    ''' finished, and a start milestone once it has started. The Milestone Complete legend is added
    ''' whenever that branch runs, while the Milestone legend is added only when legends are on. The
    ''' Milestone or Milestone Complete default style is applied last.
    ''' </summary>
    Private Function ConvertMultiUIDShapeToMilestones(tskShp As Microsoft.Office.Interop.PowerPoint.Shape) As Microsoft.Office.Interop.PowerPoint.Shape
        If _importAsMilestones = True Then
            Dim taskStyle As ShapeStyles = Task.GetDeafultTaskShapeStyles(_pres, _slideID, "Milestone")
            If _addCompleteLegends = True Or Legend.CompleteLegendExistsOnSlide(_pres, _slideID, CompleteLegendType.MilestoneComplete) = True Then 'complete legends should be added or already exists on slide
                If _milestoneDateIsFinish = True Then
                    If MSPUtilities.HasHammockFinished(Task.GetTaskShapeMSPReferenceUIDs(tskShp), _prjApp.ActiveProject) = True Then
                        tskShp = Task.ConvertTaskShapeToStartOrFinishMilestone(tskShp, _milestoneDateIsFinish, True)
                        AddNewLegendForImport("Milestone Complete")
                        taskStyle = Task.GetDeafultTaskShapeStyles(_pres, _slideID, "Milestone Complete")
                    Else
                        tskShp = Task.ConvertTaskShapeToStartOrFinishMilestone(tskShp, _milestoneDateIsFinish, False)
                        If _addLegends = True Then AddNewLegendForImport("Milestone")
                    End If
                Else
                    If MSPUtilities.HasHammockStarted(Task.GetTaskShapeMSPReferenceUIDs(tskShp), _prjApp.ActiveProject) = True Then
                        tskShp = Task.ConvertTaskShapeToStartOrFinishMilestone(tskShp, _milestoneDateIsFinish, True)
                        AddNewLegendForImport("Milestone Complete")
                        taskStyle = Task.GetDeafultTaskShapeStyles(_pres, _slideID, "Milestone Complete")
                    Else
                        tskShp = Task.ConvertTaskShapeToStartOrFinishMilestone(tskShp, _milestoneDateIsFinish, False)
                        If _addLegends = True Then AddNewLegendForImport("Milestone")
                    End If
                End If
            Else
                tskShp = Task.ConvertTaskShapeToStartOrFinishMilestone(tskShp, _milestoneDateIsFinish, False)
                If _addLegends = True Then AddNewLegendForImport("Milestone")
            End If
            taskStyle.SetShapeStyles(tskShp)
        End If
        Return tskShp
    End Function

    ''' <summary>
    ''' Adds start and finish date labels only when at least one side is enabled in the task
    ''' defaults. The format follows the slide timeline's format: the daily format for "daily" or
    ''' "monthly &amp; daily", the hourly format for "hourly" or "daily &amp; hourly", and the short
    ''' format otherwise. It reads the slide's timeline, so it must run after
    ''' CreateTimelineBasedOnMSPSelection.
    ''' </summary>
    Private Sub AddDates(shp As Microsoft.Office.Interop.PowerPoint.Shape)
        Dim strDateFormat As String
        Dim taskDefaults As TaskDefaultSettings = Globals.PresentationPro.Defaults.TaskDefaults
        If taskDefaults.DisplayFinishLeft Or taskDefaults.DisplayFinishRight Or taskDefaults.DisplayStartLeft Or taskDefaults.DisplayStartRight Then
            Select Case Timeline.ReturnTimelineObject(_pres, _slideID).TimelineFormat.ToLower
                Case "monthly & daily", "daily"
                    strDateFormat = taskDefaults.DailyDateFormat
                Case "daily & hourly", "hourly"
                    strDateFormat = taskDefaults.HourlyDateFormat
                Case Else
                    strDateFormat = taskDefaults.ShortDateFormat
            End Select
            Call Task.AddTaskDates(shp, taskDefaults.DisplayStartLeft, taskDefaults.DisplayFinishLeft, taskDefaults.DisplayStartRight, taskDefaults.DisplayFinishRight, strDateFormat)
        End If
    End Sub

    ''' <summary>
    ''' Collects the distinct non-empty match-field texts in first-seen order, compared
    ''' case-insensitively in the current culture. The first value overwrites the "" placeholder in
    ''' slot 0. Example: "A", "a", "" and "B" give {"A", "B"}; if no task gives any text, {""} is
    ''' returned.
    ''' </summary>
    Private Function GetUniqueFieldTextArray() As String()
        Dim retArr() As String
        Dim fieldText$
        Dim counter = 0
        ReDim retArr(0)
        retArr(0) = ""
        For i = 0 To UBound(_slideUIDs)
            Dim tsk As MSProjectApi.Task
            Try
                tsk = _prjApp.ActiveProject.Tasks.UniqueID(_slideUIDs(i))
            Catch
                tsk = Nothing
            End Try
            If tsk Is Nothing = False Then
                fieldText = tsk.GetField(_prjApp.FieldNameToFieldConstant(_matchField))
                If retArr.Contains(fieldText, StringComparer.CurrentCultureIgnoreCase) = False And fieldText <> "" Then
                    ReDim Preserve retArr(counter)
                    retArr(counter) = fieldText
                    counter += 1
                End If
            End If
        Next
        Return retArr
    End Function

    ''' <summary>
    ''' The summary check comes first, so a task that is both a summary and a milestone uses the
    ''' summary text field; "None" in any case gives empty text.
    ''' </summary>
    Private Function GetMSPText(t As MSProjectApi.Task)
        Dim tempText As String

        If t.Summary = True Then
            If _summaryTextField.ToLower = "none" Then
                tempText = ""
            Else
                tempText = t.GetField(_prjApp.FieldNameToFieldConstant(_summaryTextField))
            End If
        ElseIf t.Milestone = True Then
            If _milestoneTextField.ToLower = "none" Then
                tempText = ""
            Else
                tempText = t.GetField(_prjApp.FieldNameToFieldConstant(_milestoneTextField))
            End If
        Else
            If _taskTextField.ToLower = "none" Then
                tempText = ""
            Else
                tempText = t.GetField(_prjApp.FieldNameToFieldConstant(_taskTextField))
            End If
        End If
        Return tempText
    End Function

    ''' <summary>
    ''' Used for every task converted to a start or finish milestone, whatever its type in Project.
    ''' </summary>
    Private Function GetStartOrFinishMilestoneText(t As MSProjectApi.Task)
        If _milestoneTextField.ToLower = "none" Then
            Return ""
        Else
            Return t.GetField(_prjApp.FieldNameToFieldConstant(_milestoneTextField))
        End If
    End Function
#End Region

End Class

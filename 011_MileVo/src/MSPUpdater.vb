' Refreshes the task shapes on one PowerPoint slide from a Microsoft Project file through
' Project's object model. UpdateAllShapesDatesToMSP finds or opens the project and walks the
' slide's task shapes, passing each one to UpdateShapeToMSP. That method reads the shape's stored
' Unique IDs from its alternative text and takes dates, percent complete, type and text from the
' matching tasks. It then rebuilds reference shapes and progress bars as the advanced options
' direct. Dates taken from the project are also folded into a running earliest start and latest
' finish kept on the instance. When the update had to open the project itself, it closes the file
' without saving and quits Project at the end.
Imports NetOffice
Imports Microsoft.Office.Interop
Imports FentaLin

Public Class MSPUpdater
    ''' <summary>
    ''' Set from the project passed to the constructor, or fetched when an update borrows or opens a
    ''' project. UpdateTaskShapeText, CloseProjectFile and CloseMSProject all call through it, so it
    ''' must be set whenever _prj is.
    ''' </summary>
    Private _prjApp As MSProjectApi.Application
    ''' <summary>
    ''' When this is Nothing at update time, UpdateAllShapesDatesToMSP falls back to the active
    ''' project or asks the user for a file. CloseProjectFile sets it back to Nothing.
    ''' </summary>
    Private _prj As MSProjectApi.Project
    ''' <summary>
    ''' An empty category means every task shape on the slide is updated. A non-empty one limits the
    ''' update to shapes tagged with that category, and to a project whose own category matches it.
    ''' </summary>
    Private _category As String

    ''' <summary>
    ''' _minStart and _maxFinish start at the opposite extremes, Date.MaxValue and Date.MinValue, so
    ''' the first real date replaces each one. Only the constructors reset them, so they span every
    ''' shape and every call made through this instance. If no project date is ever found, MinStart
    ''' still reads Date.MaxValue.
    ''' </summary>
    Private _minStart As Date
    Private _maxFinish As Date

    Private _pres As PowerPoint.Presentation
    Private _slideID As Integer

    ''' <summary>
    ''' Never Nothing after construction, because both constructors supply a default options object.
    ''' </summary>
    Private _advUpdateOps As MSPUpdateAdvancedOptions

    ''' <summary>
    ''' UpdateAllShapesDatesToMSP overwrites this property and SlideID with its own arguments.
    ''' </summary>
    Public Property Pres As PowerPoint.Presentation
        Get
            Return _pres
        End Get
        Set(value As PowerPoint.Presentation)
            _pres = value
        End Set
    End Property

    Public Property SlideID As Integer
        Get
            Return _slideID
        End Get
        Set(value As Integer)
            _slideID = value
        End Set
    End Property

    Public Property Category() As String
        Get
            Return _category
        End Get
        Set(value As String)
            _category = value
        End Set
    End Property

    Public ReadOnly Property MinStart() As Date
        Get
            Return _minStart
        End Get
    End Property

    Public ReadOnly Property MaxFinish() As Date
        Get
            Return _maxFinish
        End Get
    End Property

    ''' <summary>
    ''' Leaves _prj unset, so the first update either uses the project already active in Project or
    ''' prompts for a file.
    ''' </summary>
    Public Sub New()
        _category = ""
        _advUpdateOps = New MSPUpdateAdvancedOptions
        _minStart = Date.MaxValue
        _maxFinish = Date.MinValue
    End Sub

    ''' <summary>
    ''' If Prj is Nothing or its Application cannot be read, the exception is swallowed and _prjApp
    ''' stays Nothing. A Nothing Prj then behaves like the parameterless constructor during an
    ''' update.
    ''' </summary>
    Public Sub New(Prj As MSProjectApi.Project, Optional Category As String = "", Optional UpdateOptions As MSPUpdateAdvancedOptions = Nothing)
        _prj = Prj
        _category = Category

        If Not (UpdateOptions Is Nothing) Then
            _advUpdateOps = UpdateOptions
        Else
            _advUpdateOps = New MSPUpdateAdvancedOptions
        End If

        Try
            _prjApp = Prj.Application
        Catch ex As Exception
        End Try

        _minStart = Date.MaxValue
        _maxFinish = Date.MinValue
    End Sub

    ''' <summary>
    ''' Order matters here. The project is resolved before any shape is touched, and
    ''' UpdateReferenceShapesToNewTypes runs once on the slide before any task shape is updated. The
    ''' project is closed only after the loop, and only if this call opened it, so a project the
    ''' user already had open, or one handed to the constructor, is left running.
    ''' </summary>
    Public Sub UpdateAllShapesDatesToMSP(Pres As PowerPoint.Presentation, SlideID As Integer)
        Dim tsp As PowerPoint.Shape
        Dim pBar As ProgressBarIncrementer

        _pres = Pres
        _slideID = SlideID

        'Reset Task clipboard break answers for each update
        ResetClipAnswers()

        Dim prjAlreadyOpen As Boolean

        ' A _prj that is already set, whether from the constructor or an earlier call, counts as
        ' already open, so this call never closes it.
        If _prj Is Nothing Then
            If ProjectIsOpen() Then
                prjAlreadyOpen = True
                _prjApp = GetMSProjectApp()
                _prj = _prjApp.ActiveProject
            Else
                prjAlreadyOpen = False
                OpenMSProjectFile()
            End If
        Else
            prjAlreadyOpen = True
        End If

        ' If the user cancelled the file dialog or opening failed, _prj is still Nothing and
        ' nothing on the slide changes.
        If Not _prj Is Nothing Then

            ' The bar's maximum is the slide's total shape count, but it only advances for task
            ' shapes that are actually updated, so it can close before reaching its end.
            pBar = New ProgressBarIncrementer(Pres.Slides.FindBySlideID(SlideID).Shapes.Count)
            pBar.ShowProgressBarForm("Reading from " + _prj.Name + "...")

            UpdateReferenceShapesToNewTypes(_pres, _slideID)

            For Each tsp In Pres.Slides.FindBySlideID(SlideID).Shapes
                ' Task shapes are recognised by their name, ignoring case. With a category set,
                ' only shapes whose stored category equals it are updated, and the category is
                ' passed along so the project's own category is checked too.
                If tsp.Name.ToLower.Contains("brasatec task shape") And TaskShapeIsEditable(tsp) Then
                    If _category = "" Then
                        UpdateShapeToMSP(tsp)
                        pBar.IncrementProgressBar()
                    Else
                        If GetTaskShapeMSPCategory(tsp) = _category Then
                            UpdateShapeToMSP(tsp, _category)
                            pBar.IncrementProgressBar()
                        End If
                    End If
                End If
            Next

            ' Only a project opened by OpenMSProjectFile during this call is closed, and Project
            ' itself is then quit.
            If prjAlreadyOpen = False Then
                CloseProjectFile()
                CloseMSProject()
            End If

            pBar.CloseProgressBarForm()

        End If

    End Sub

    ''' <summary>
    ''' Shows a notice, then lets the user pick a file. An empty path from the browser, or any
    ''' failure, leaves _prj Nothing, and the caller treats that as nothing to update.
    ''' </summary>
    Private Sub OpenMSProjectFile()
        Dim pFile As String = ""
        MsgBox("No project files are currently open. Please select a Microsoft Project file you want to be used for the update.", MsgBoxStyle.Exclamation, "Presentation Professional")

        'Get the MS Project file to update off of
        Try
            pFile = BrowseForProjectFile()

            If Not pFile = "" Then
                _prjApp = GetMSProjectApp()
                _prj = SetProjectObject(pFile)
            End If

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Shapes without "msp uids:" in their alternative text are not linked to the project and are
    ''' left untouched. A single UID means a linked task or milestone. More than one marks a hammock
    ''' shape that spans several tasks. For either kind, the display dates and the alternative text
    ''' are rewritten afterwards.
    ''' </summary>
    Public Sub UpdateShapeToMSP(TaskShape As PowerPoint.Shape, Optional Category As String = "")
        Dim UIDs() As Integer
        Dim codeField As String

        'If a Category was passed through the sub, compare it to the MS Project file. If they don't match, get the heck outta the sub.
        If Trim(Category) <> "" Then
            ' A non-blank Category is compared with the project's category after both are trimmed
            ' and lowered. A mismatch, or any failure reading the project's category, skips the
            ' shape.
            Try
                If Trim(GetProjectCategory(_prj).ToLower) <> Trim(Category.ToLower) Then
                    Exit Sub
                End If
            Catch
                Exit Sub
            End Try
        End If

        If TaskShape.AlternativeText.ToLower.Contains("msp uids:") Then
            UIDs = GetTaskShapeMSPReferenceUIDs(TaskShape)

            ' With task-type updates enabled, the code field chosen in the options replaces the
            ' one stored on the shape. That choice is also what gets written back to the
            ' alternative text.
            If _advUpdateOps.UpdateTaskTypes Then
                codeField = _advUpdateOps.TaskTypeCodeField
            Else
                codeField = GetTaskShapeMSPCodeField(TaskShape)
            End If

            'Get valid UIDs if the UIDs came from base or ref tasks whose MSP ID have changed, or were manually written
            'to the Alt Text.
            UIDs = GetValidUniqueIDs(_prj, UIDs)

            ' An empty or Nothing result from GetValidUniqueIDs skips the whole update for this
            ' shape, including the rewrite of its alternative text.
            If Not UIDs Is Nothing AndAlso UIDs.Count > 0 Then
                If UIDs.Count = 1 Then
                    'UPDATE THE DATE FIELDS OF THE TASK SHAPE IN CASE THEY HAVE CHANGED
                    UpdateDateFields(GetNewDateFields(_prj.Tasks.UniqueID(UIDs(0))), TaskShape)

                    ' For a project milestone, GetNewStartAndFinish receives milestone=True, so
                    ' only the finish date feeds the tracked range. The milestone's reference
                    ' shapes (baseline, deadline, other) are refreshed rather than task reference
                    ' bars.
                    If _prj.Tasks.UniqueID(UIDs(0)).Milestone Then
                        GetNewStartAndFinish(UIDs, TaskShape, True)

                        UpdateReferenceMSToMSP(TaskShape, UIDs(0))

                        If codeField.ToLower <> "auto" Then
                            'UPDATE THE TASK SHAPE FROM THE LOOKUP CODE FIELD IF ONE WAS SPECIFIED BY THE USER
                            If _advUpdateOps.UpdateTaskTypes Then
                                'Following method added because Summary Complete was changing Type from code field.
                                UpdateTaskShapeType(TaskShape, GetTaskType(_prj.Tasks.UniqueID(UIDs(0)), codeField, False, True))

                                ' Makes sure the type ends in a milestone form. For example, a
                                ' code-field type of "Critical" is stored as "Critical/Milestone",
                                ' while a plain "Milestone" is kept as it is.
                                If GetTaskShapeType(TaskShape).ToLower <> "milestone" Then
                                    UpdateTaskShapeType(TaskShape, GetTaskShapeType(TaskShape) & "/Milestone")
                                End If
                            End If
                        Else
                            'UPDATE THE TASK SHAPE FROM THE TASK TYPE IF THE LOOKUP CODE FIELD OF THE SHAPE IS "AUTO"
                            'IF NOT AUTO, IT MEANS BRASATECOVERRIDE
                            If codeField <> "BRASATECOverride" Then UpdateTaskShapeType(TaskShape, GetTaskType(_prj.Tasks.UniqueID(UIDs(0)), "Auto", False, True))
                        End If
                    Else
                        ' A non-milestone task passes milestone=False, so both its start and its
                        ' finish can widen the tracked range.
                        GetNewStartAndFinish(UIDs, TaskShape, False)

                        If codeField.ToLower <> "auto" Then
                            'UPDATE THE TASK SHAPE FROM THE LOOKUP CODE FIELD IF ONE WAS SPECIFIED BY THE USER
                            If _advUpdateOps.UpdateTaskTypes Then
                                'Changing this code because it updates the shape type even if the new type is not a milestone
                                If Not IsTaskTypeAStartOrFinishMilestone(TaskShape) Then
                                    ' A shape that is not drawn as a start or finish milestone
                                    ' takes the code-field type directly.
                                    UpdateTaskShapeType(TaskShape, GetTaskType(_prj.Tasks.UniqueID(UIDs(0)), codeField, False, True))
                                Else
                                    ' A shape drawn as a start or finish milestone keeps its
                                    ' secondary type. A task or summary type from the code field
                                    ' is dropped, and any other type is prefixed: "Critical" with
                                    ' secondary "FMilestone" becomes "Critical/FMilestone".
                                    Dim taskType As String = GetTaskType(_prj.Tasks.UniqueID(UIDs(0)), codeField, False, True)
                                    If IsTaskTypeATaskOrSummaryType(taskType) Then
                                        UpdateTaskShapeType(TaskShape, GetTaskShapeSecondaryType(TaskShape))
                                    Else
                                        UpdateTaskShapeType(TaskShape, taskType & "/" & GetTaskShapeSecondaryType(TaskShape))
                                    End If
                                End If
                            End If
                        Else
                            'UPDATE THE TASK SHAPE FROM THE TASK TYPE IF THE LOOKUP CODE FIELD OF THE SHAPE IS "AUTO"
                            'IF NOT AUTO, IT MEANS BRASATECOVERRIDE
                            If codeField <> "BRASATECOverride" Then
                                ' Only shapes already drawn as start or finish milestones pass
                                ' True as GetTaskType's third argument. The fourth argument is
                                ' False only when the secondary type lacks "FMilestone".
                                If IsTaskTypeAStartOrFinishMilestone(TaskShape) Then
                                    If GetTaskShapeSecondaryType(TaskShape).Contains("FMilestone") Then
                                        UpdateTaskShapeType(TaskShape, GetTaskType(_prj.Tasks.UniqueID(UIDs(0)), "Auto", True, True)) 'Start milestone
                                    Else
                                        UpdateTaskShapeType(TaskShape, GetTaskType(_prj.Tasks.UniqueID(UIDs(0)), "Auto", True, False)) 'Finish milestone
                                    End If
                                Else
                                    UpdateTaskShapeType(TaskShape, GetTaskType(_prj.Tasks.UniqueID(UIDs(0)), "Auto", False, True))
                                End If
                            End If
                        End If

                        'UPDATE REFERENCE SHAPES AND PROGRESS BARS IF THE TASK SHAPE IS A TASK-TYPE SHAPE
                        If Not IsTaskTypeAStartOrFinishMilestone(TaskShape) Then
                            ' Task reference bars and the progress bar apply only while the shape
                            ' is still drawn as a bar. Once it is converted to a start or finish
                            ' milestone, it gets reference milestones instead, keyed on the first
                            ' UID.
                            UpdateReferenceTaskToMSP(TaskShape, UIDs)
                            UpdateProgressBar(TaskShape, UIDs(0))
                        Else
                            'UPDATE THE REFERENCE MILESTONE OF A TASK-TYPE SHAPE THAT HAS BEEN CONVERTED TO A MILESTONE
                            UpdateReferenceMSToMSP(TaskShape, UIDs(0))
                        End If
                    End If

                    'UPDATE THE TEXT SO THAT ANY NEW FIELDS OR FORMATTING PICKED UP FROM BRASATEC DEFAULTS
                    If _advUpdateOps.UpdateShapeText Then
                        ' A single-task shape takes its text from its one UID. Hammock shapes skip
                        ' the text update entirely.
                        UpdateTaskShapeText(TaskShape, UIDs(0))
                    End If

                Else
                    'SET THE DATE FIELDS TO THE ORIGINAL ADVANCED SETTINGS AS MULTIPLE UIDS
                    UpdateDateFields(_advUpdateOps.SummaryDateFields, TaskShape)

                    'MULTIPLE UIDS INDICATES A HAMMOCK SHAPE
                    GetNewStartAndFinish(UIDs, TaskShape, False)
                    ' Hammock dates are the earliest start and the latest finish across all UIDs,
                    ' and the same UID set drives the reference bars.
                    UpdateReferenceTaskToMSP(TaskShape, UIDs)

                    If Not IsTaskTypeAStartOrFinishMilestone(TaskShape) Then
                        If codeField <> "BRASATECOverride" Then
                            ' Unless the shape is marked "BRASATECOverride", its type becomes
                            ' "Summary" or "Summary Complete" as GetHammockTaskType decides.
                            UpdateTaskShapeType(TaskShape, GetHammockTaskType(UIDs))
                        End If

                        UpdateHammockProgressBar(TaskShape, UIDs)
                    Else
                        ' A hammock drawn as a milestone gets no progress bar. Its combined
                        ' completion instead chooses between the plain and the "Complete"
                        ' milestone type.
                        Dim hammockPctComplete As Integer = GetHammockPercentComplete(UIDs, _prj, PjPercentCompleteField.PctComplete)

                        If GetTaskShapeSecondaryType(TaskShape).Contains("FMilestone") Then
                            UpdateTaskShapeType(TaskShape, GetMilestoneTypeForHammockShape(False, hammockPctComplete)) 'Finish milestone
                        Else
                            UpdateTaskShapeType(TaskShape, GetMilestoneTypeForHammockShape(True, hammockPctComplete)) 'Start milestone
                        End If
                    End If
                End If

                'UPDATE THE DISPLAY DATES IN CASE THEY CHANGED FROM BRASATEC DEFAULTS
                UpdateDisplayDates(TaskShape)

                'UPDATE THE TASK SHAPE'S ALTERNATIVE TEXT WITH MSP UID AND A CATEGORY, IF APPLICABLE
                If Category = "" Then
                    ' Rebuilt in the form "MSP UIDs:12;15,MSP MF:...,MSP CF:...,MSP DFs:...", so
                    ' the UID list reflects any IDs remapped by GetValidUniqueIDs. The getters run
                    ' before the assignment, so they return values from the shape as it stood.
                    ' Without a Category the ",MSP Cat:" part is omitted, which drops any category
                    ' the text carried before.
                    TaskShape.AlternativeText = "MSP UIDs:" & Join(ArrayUtilities.ConvertArrayIntoStringArray(UIDs), ";") & _
                        ",MSP MF:" & GetTaskShapeMSPMatchField(TaskShape) & _
                        ",MSP CF:" & codeField & _
                        ",MSP DFs:" & GetTaskShapeMSPDateFields(TaskShape)
                Else
                    TaskShape.AlternativeText = "MSP UIDs:" & Join(ArrayUtilities.ConvertArrayIntoStringArray(UIDs), ";") & _
                        ",MSP MF:" & GetTaskShapeMSPMatchField(TaskShape) & _
                        ",MSP CF:" & codeField & _
                        ",MSP DFs:" & GetTaskShapeMSPDateFields(TaskShape) & _
                        ",MSP Cat:" & Category
                End If

                'UPDATE ALT TEXT OF THE GROUPED TASK SHAPE IF IT HAS CHANGED
                GetGroupedTaskMainShape(TaskShape).AlternativeText = TaskShape.AlternativeText
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns "Summary" by default. It returns "Summary Complete" only when the active slide has a
    ''' Summary Complete legend and the hammock's percent complete over its UIDs is exactly 100. The
    ''' legend is looked up on the active presentation and slide, not on _pres and _slideID.
    ''' </summary>
    Private Function GetHammockTaskType(UIDArray() As Integer) As String
        Dim hammockType As String = "Summary"

        Dim legendExists As Boolean = Legend.CompleteLegendExistsOnSlide(GetActivePpt, GetActiveSlideID, CompleteLegendType.SummaryComplete)

        If legendExists Then
            Dim hammockPctComplete As Integer = GetHammockPercentComplete(UIDArray, _prj, PjPercentCompleteField.PctComplete)
            If hammockPctComplete = 100 Then hammockType = "Summary Complete"
        End If

        Return hammockType
    End Function

    ''' <summary>
    ''' Start and finish milestones use different thresholds. A start milestone counts as complete
    ''' once there is any progress, and a finish milestone only at 100 or more; both also need a
    ''' "Milestone Complete" legend on the active slide. At 40 percent, a start milestone becomes
    ''' "SMilestone Complete" and a finish milestone stays "FMilestone".
    ''' </summary>
    Private Function GetMilestoneTypeForHammockShape(startMilestone As Boolean, pctComplete As Integer) As String
        Dim milestoneType As String
        Dim msCompleteExists As Boolean = Legend.DoesLegendExistOnSlide(GetActivePpt, GetActiveSlideID, "Milestone Complete")

        If startMilestone Then
            If msCompleteExists And pctComplete > 0 Then
                milestoneType = "SMilestone Complete"
            Else
                milestoneType = "SMilestone"
            End If
        Else
            If msCompleteExists And pctComplete >= 100 Then
                milestoneType = "FMilestone Complete"
            Else
                milestoneType = "FMilestone"
            End If
        End If

        Return milestoneType
    End Function

    ''' <summary>
    ''' Leaves the shape's date fields alone when the shape is Nothing, the UpdateShapeDateFields
    ''' option is off, or the requested field string is blank or whitespace.
    ''' </summary>
    Private Sub UpdateDateFields(dateFields As String, taskShp As PowerPoint.Shape)
        If Not taskShp Is Nothing Then
            If _advUpdateOps.UpdateShapeDateFields Then
                If Not String.IsNullOrWhiteSpace(dateFields) Then
                    UpdateTaskShapeDateFields(taskShp, dateFields)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Milestone is checked first, so a task flagged as both milestone and summary gets the
    ''' milestone date field.
    ''' </summary>
    Private Function GetNewDateFields(t As MSProjectApi.Task) As String
        If t.Milestone Then
            Return _advUpdateOps.MilestoneDateField
        ElseIf t.Summary Then
            Return _advUpdateOps.SummaryDateFields
        Else
            Return _advUpdateOps.TaskDateFields
        End If
    End Function

    ''' <summary>
    ''' Each side uses the date field stored on the shape: the start field for the minimum and the
    ''' finish field for the maximum. For a milestone only the finish date feeds the tracked range.
    ''' With a start on day 1 and a finish on day 3, both _minStart and _maxFinish are compared with
    ''' day 3, while the shape still receives both dates.
    ''' </summary>
    Private Sub GetNewStartAndFinish(UIDs() As Integer, taskShape As PowerPoint.Shape, milestone As Boolean)
        Dim dBegin As Date = GetMinStart(_prj, UIDs, GetTaskShapeMSPDateField(taskShape, True))
        Dim dEnd As Date = GetMaxFinish(_prj, UIDs, GetTaskShapeMSPDateField(taskShape, False))

        ' Date.MaxValue or Date.MinValue means no date was found. If either side is missing, the
        ' shape and the tracked range are left as they were.
        If dBegin <> Date.MaxValue And dEnd <> Date.MinValue Then
            If Not milestone Then
                If dBegin < _minStart Then _minStart = dBegin
                If dEnd > _maxFinish Then _maxFinish = dEnd
            Else
                If dEnd < _minStart Then _minStart = dEnd
                If dEnd > _maxFinish Then _maxFinish = dEnd
            End If

            UpdateTaskShapeStartDate(taskShape, dBegin)
            UpdateTaskShapeFinishDate(taskShape, dEnd)
        End If
    End Sub

    ''' <summary>
    ''' Keeps up to two reference bars per task shape: slot 0 for the baseline bar and slot 1 for
    ''' one other bar. A slot is processed when its option is on or a matching shape already exists.
    ''' An enabled reference is deleted and recreated from the defaults, while a disabled one is
    ''' only moved to the new dates.
    ''' </summary>
    Private Sub UpdateReferenceTaskToMSP(ByVal TaskShape As PowerPoint.Shape, ByVal UIDs() As Integer)
        Dim RShps() As PowerPoint.Shape = GetTaskReferenceShapes(TaskShape)
        Dim Shps(1) As PowerPoint.Shape
        Dim smsp As String = ""
        Dim fmsp As String = ""

        Dim dStart As Date
        Dim dFinish As Date

        'Populate the RefShp array with reference shapes.
        'Position 0 = Baseline shape, Postiion 1 = Other Shape
        Shps(0) = Nothing
        Shps(1) = Nothing

        If Not RShps Is Nothing Then
            ' Any reference shape whose finish field is not "baselinefinish" lands in slot 1, so
            ' when there are several, the last one wins.
            For k As Integer = 0 To UBound(RShps)
                If GetRefTaskShapeMSPFinishField(RShps(k)).ToLower = "baselinefinish" Then
                    Shps(0) = RShps(k)
                Else
                    Shps(1) = RShps(k)
                End If
            Next
        End If

        'i will be 0 if you are populating the Baseline fields; if 1, the Other fields.
        For i As Integer = 0 To UBound(Shps)
            If i = 0 Then
                If _advUpdateOps.AdditionalShapeOptions.HasBaselineRefTask Then
                    smsp = "BaselineStart"
                    fmsp = "BaselineFinish"
                Else
                    If Not Shps(i) Is Nothing Then
                        smsp = "BaselineStart"
                        fmsp = "BaselineFinish"
                    End If
                End If
            Else
                If _advUpdateOps.AdditionalShapeOptions.HasOtherRefTask Then
                    smsp = _advUpdateOps.AdditionalShapeOptions.OtherRefTaskStartField
                    fmsp = _advUpdateOps.AdditionalShapeOptions.OtherRefTaskFinishField
                Else
                    If Not Shps(i) Is Nothing Then
                        smsp = GetRefTaskShapeMSPStartField(Shps(i))
                        fmsp = GetRefTaskShapeMSPFinishField(Shps(i))
                    End If
                End If
            End If

            ' Dates are the minimum start and maximum finish over all UIDs. When the project gives
            ' none, the existing reference shape's own date is used as a fallback, and such
            ' fallback dates do not widen the tracked range.
            If smsp <> "" And fmsp <> "" Then
                'Get new dates
                dStart = GetMinStart(_prj, UIDs, smsp)
                If dStart <> Date.MaxValue Then
                    If dStart < _minStart Then _minStart = dStart
                Else
                    If Not Shps(i) Is Nothing Then dStart = GetTaskShapeStart(Shps(i))
                End If

                dFinish = GetMaxFinish(_prj, UIDs, fmsp)
                If dFinish <> Date.MinValue Then
                    If dFinish > _maxFinish Then _maxFinish = dFinish
                Else
                    If Not Shps(i) Is Nothing Then dFinish = GetTaskShapeFinish(Shps(i))
                End If

                'Create or update ref shape to represent dates.
                'This formats an array of shapes, and only for dates (not timephased fields).
                If dStart <= dFinish Then
                    ' Nothing is drawn when the start falls after the finish, or when either date
                    ' is still at its extreme, for example when the project had no date and no
                    ' existing shape supplied one.
                    If dStart <> Date.MaxValue And dFinish <> Date.MinValue Then
                        Dim isReferenceActive As Boolean = False
                        Dim refType As TaskReferenceType
                        Dim shapeText As String

                        If i = 0 Then
                            isReferenceActive = _advUpdateOps.AdditionalShapeOptions.HasBaselineRefTask
                            refType = TaskReferenceType.Baseline
                            shapeText = _advUpdateOps.AdditionalShapeOptions.BaselineRefTaskText
                        Else
                            isReferenceActive = _advUpdateOps.AdditionalShapeOptions.HasOtherRefTask
                            refType = TaskReferenceType.Other
                            shapeText = _advUpdateOps.AdditionalShapeOptions.OtherRefTaskText
                        End If

                        If isReferenceActive Then
                            Dim refStyles As ShapeStyles = GetReferenceShapeStyles(TaskShape, refType)
                            Dim refDefaults As RefTaskDefaultSettings = Globals.PresentationPro.Defaults.ReferenceTaskDefaults(refType)

                            'Strange but if a refShp is not nothing by the time it gets here, it'll NOT be populated to the shp on
                            'the slide. This cause problems if the shape was moved, rotated, etc. by the user on a slide but ref it manually
                            'as a Baseline or Other combo in the MSP options.
                            If Not Shps(i) Is Nothing Then Shps(i).Delete()

                            ' The old shape is deleted first, so the recreated one replaces it
                            ' rather than sitting beside it.
                            Shps(i) = CreateReferenceTaskShape(TaskShape, refType, dStart, dFinish, shapeText, refDefaults.TextAlignment, refDefaults.RelativeSize, refStyles, -1)

                            refDefaults = Nothing
                        Else
                            If Not Shps(i) Is Nothing Then UpdateDateRangeTaskShape(Shps(i), dStart, dFinish)
                        End If

                        ' Tags the reference shape with its field names, for example "MSP
                        ' SF:BaselineStart,MSP FF:BaselineFinish".
                        If Not Shps(i) Is Nothing Then Shps(i).AlternativeText = "MSP SF:" & smsp & ",MSP FF:" & fmsp
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Milestone counterpart of UpdateReferenceTaskToMSP, with three slots: baseline, deadline and
    ''' other. Connector shapes are filtered out before classifying. For each enabled option, the
    ''' existing reference milestone and its connector are deleted up front so the loop creates a
    ''' fresh one. References whose option is off are only moved to the new date.
    ''' </summary>
    Private Sub UpdateReferenceMSToMSP(ByVal TaskShape As PowerPoint.Shape, ByVal UID As Integer)
        Dim RShps() As PowerPoint.Shape = GetTaskReferenceShapes(TaskShape)
        Dim Shps(2) As PowerPoint.Shape
        Dim msp As String = ""

        Dim connectorShp As PowerPoint.Shape
        Dim dDate As Date

        'Populate the RefShp array with reference shapes.
        'Position 0 = Baseline shape, Position 1 = Deadline shape, Position 2 = Other shape
        Shps(0) = Nothing
        Shps(1) = Nothing
        Shps(2) = Nothing

        If Not RShps Is Nothing Then
            RShps = (From shp As PowerPoint.Shape In RShps
                     Where GetTaskShapeType(shp) <> "Reference Connector"
                     Select shp).ToArray
            For k As Integer = 0 To UBound(RShps)
                ' Classifies shapes by their stored date field, ignoring case. Anything other than
                ' baseline finish or deadline goes to slot 2, and the last such shape wins.
                Select Case GetRefMSShapeMSPDateField(RShps(k)).ToLower
                    Case "baselinefinish"
                        Shps(0) = RShps(k)
                    Case "deadline"
                        Shps(1) = RShps(k)
                    Case Else
                        Shps(2) = RShps(k)
                End Select
            Next

            'Delete the existing reference shapes (and their connectors) that are going to be recreated.
            With _advUpdateOps.AdditionalShapeOptions
                If .HasBaselineRefMilestone Then
                    If Not Shps(0) Is Nothing Then
                        connectorShp = GetReferenceConnectorShape(Shps(0))
                        If Not connectorShp Is Nothing Then connectorShp.Delete()
                        Shps(0).Delete()
                        Shps(0) = Nothing
                    End If
                End If

                If .HasDeadlineRefMilestone Then
                    If Not Shps(1) Is Nothing Then
                        connectorShp = GetReferenceConnectorShape(Shps(1))
                        If Not connectorShp Is Nothing Then connectorShp.Delete()
                        Shps(1).Delete()
                        Shps(1) = Nothing
                    End If
                End If

                If .HasOtherRefMilestone Then
                    If Not Shps(2) Is Nothing Then
                        connectorShp = GetReferenceConnectorShape(Shps(2))
                        If Not connectorShp Is Nothing Then connectorShp.Delete()
                        Shps(2).Delete()
                        Shps(2) = Nothing
                    End If
                End If
            End With
        End If

        For i As Integer = 0 To UBound(Shps)
            ' msp is reset for each slot. Comparing a String with Nothing using = treats Nothing
            ' as an empty string, so both Nothing and "" cause the slot to be skipped.
            msp = Nothing

            Select Case i
                Case 0
                    If _advUpdateOps.AdditionalShapeOptions.HasBaselineRefMilestone Then
                        msp = "BaselineFinish"
                    Else
                        If Not Shps(i) Is Nothing Then msp = "BaselineFinish"
                    End If
                Case 1
                    If _advUpdateOps.AdditionalShapeOptions.HasDeadlineRefMilestone Then
                        msp = "Deadline"
                    Else
                        If Not Shps(i) Is Nothing Then msp = "Deadline"
                    End If
                Case 2
                    If _advUpdateOps.AdditionalShapeOptions.HasOtherRefMilestone Then
                        msp = _advUpdateOps.AdditionalShapeOptions.OtherRefMSDateField
                    Else
                        If Not Shps(i) Is Nothing Then msp = GetRefMSShapeMSPDateField(Shps(i))
                    End If
            End Select

            If Not msp = Nothing Then
                'Get new dates
                dDate = GetTaskDate(_prj.Tasks.UniqueID(UID), msp)
                ' A date at either extreme is treated as missing. The existing shape's finish is
                ' then reused, and the tracked range is not widened.
                If dDate <> Date.MinValue And dDate <> Date.MaxValue Then
                    If dDate < _minStart Then _minStart = dDate
                    If dDate > _maxFinish Then _maxFinish = dDate
                Else
                    If Not Shps(i) Is Nothing Then
                        dDate = GetTaskShapeFinish(Shps(i))
                    End If
                End If

                'Create or update ref shape to represent dates.
                'This formats an array of shapes, and only for dates (not timephased fields).
                If dDate <> Date.MaxValue And dDate <> Date.MinValue Then
                    Dim refIsActive As Boolean = False
                    Dim refType As TaskReferenceType
                    Dim shapeText As String

                    Select Case i
                        Case 0
                            refIsActive = _advUpdateOps.AdditionalShapeOptions.HasBaselineRefMilestone
                            refType = TaskReferenceType.Baseline
                            shapeText = _advUpdateOps.AdditionalShapeOptions.BaselineRefMSText
                        Case 1
                            refIsActive = _advUpdateOps.AdditionalShapeOptions.HasDeadlineRefMilestone
                            refType = TaskReferenceType.Deadline
                            shapeText = _advUpdateOps.AdditionalShapeOptions.DeadlineRefMSText
                        Case Else
                            refIsActive = _advUpdateOps.AdditionalShapeOptions.HasOtherRefMilestone
                            refType = TaskReferenceType.Other
                            shapeText = _advUpdateOps.AdditionalShapeOptions.OtherRefMSText
                    End Select

                    If refIsActive Then
                        Dim refStyles As ShapeStyles = GetReferenceShapeStyles(TaskShape, refType)
                        Dim refDefaults As RefMilestoneDefaultSettings = Globals.PresentationPro.Defaults.ReferenceMilestoneDefaults(refType)

                        ' No delete is needed here, because the enabled slots were already emptied
                        ' and their shapes deleted above.
                        Shps(i) = CreateReferenceMilestone(TaskShape, refType, dDate, shapeText, refDefaults.TextAlignment, refDefaults.RelativeSize, refStyles, -1, refDefaults.AddConnectingLine)

                        refDefaults = Nothing
                    Else
                        If Not Shps(i) Is Nothing Then UpdateReferenceMilestoneShape(TaskShape, Shps(i), dDate)
                    End If

                    ' Tagged as "MSP DF:" plus the field name, for example "MSP DF:Deadline".
                    If Not Shps(i) Is Nothing Then Shps(i).AlternativeText = "MSP DF:" & msp
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' The percent field comes from the options when progress bars are enabled, otherwise from the
    ''' existing bar; with neither, nothing happens. Values below 1 leave any existing bar
    ''' untouched, and values above 100 are capped at 100.
    ''' </summary>
    Private Sub UpdateProgressBar(ByVal taskShape As PowerPoint.Shape, UID As Integer)
        Dim pBar As PowerPoint.Shape = ProgressBar.GetTaskProgressBarShape(taskShape)
        Dim pField As String = ""

        'First establish the PctComplete field we're going to use for checking for progress bar updates
        If _advUpdateOps.AdditionalShapeOptions.HasProgressBar Then
            pField = _advUpdateOps.AdditionalShapeOptions.MSPPctCompleteField
        Else
            If Not pBar Is Nothing Then
                pField = ProgressBar.GetProgressBarMSPPctCompleteField(pBar)
            End If
        End If

        If Not pField = "" Then
            Dim newPctComplete As String = _prj.Tasks.UniqueID(UID).GetField(_prj.Application.FieldNameToFieldConstant(pField))

            ' When the text contains "%", its last character is cut, so "75%" becomes "75". A
            ' value that is still non-numeric makes CInt throw, and the exception is not caught
            ' here.
            If newPctComplete.Contains("%") Then newPctComplete = Left(newPctComplete, newPctComplete.Length - 1)

            If CInt(newPctComplete) >= 1 Then
                If CInt(newPctComplete) > 100 Then newPctComplete = "100"

                If Not pBar Is Nothing Then
                    UpdateExistingProgressBar(pBar, CInt(newPctComplete))
                Else
                    CreateNewProgressBar(taskShape, CInt(newPctComplete))
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Unlike UpdateProgressBar, a zero result reaches UpdateExistingProgressBar and deletes the
    ''' bar. A new bar is created only for a positive value.
    ''' </summary>
    Private Sub UpdateHammockProgressBar(ByVal taskShape As PowerPoint.Shape, UIDs() As Integer)
        Dim pBar As PowerPoint.Shape = ProgressBar.GetTaskProgressBarShape(taskShape)
        Dim pctField As PjPercentCompleteField
        Dim hasPctField As Boolean = False

        If _advUpdateOps.AdditionalShapeOptions.HasProgressBar Then
            pctField = GetPjPercentCompleteFieldFromString(_advUpdateOps.AdditionalShapeOptions.MSPPctCompleteField)
            hasPctField = True
        Else
            If Not pBar Is Nothing Then
                pctField = GetPjPercentCompleteFieldFromString(ProgressBar.GetProgressBarMSPPctCompleteField(pBar))
                hasPctField = True
            End If
        End If

        If hasPctField Then
            Dim pctComplete As Integer = GetHammockPercentComplete(UIDs, _prj, pctField)

            If Not pBar Is Nothing Then
                UpdateExistingProgressBar(pBar, pctComplete)
            Else
                If pctComplete > 0 Then CreateNewProgressBar(taskShape, pctComplete)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Does nothing and returns Nothing unless progress bars are enabled in the options. After
    ''' creation, the bar is located again through the parent shape and tagged "MSP %F:" with the
    ''' percent field name.
    ''' </summary>
    Private Function CreateNewProgressBar(parentTaskShape As PowerPoint.Shape, pctComplete As Integer) As PowerPoint.Shape
        Dim pBar As PowerPoint.Shape = Nothing

        If _advUpdateOps.AdditionalShapeOptions.HasProgressBar Then
            Dim progDefaults As ProgressbarDefaultSettings = Globals.PresentationPro.Defaults.ProgressBarDefaults

            Dim progBar As New ProgressBar(progDefaults.ProgressBarFillColorARGB, pctComplete, progDefaults.Position, progDefaults.TextAlignment)

            progBar.CreateProgressBarShape(parentTaskShape)

            pBar = ProgressBar.GetTaskProgressBarShape(parentTaskShape)

            pBar.AlternativeText = "MSP %F:" & _advUpdateOps.AdditionalShapeOptions.MSPPctCompleteField

            progDefaults = Nothing
        End If

        Return pBar
    End Function

    ''' <summary>
    ''' Zero deletes the bar outright. Any other value updates the fill, and the label is rewritten,
    ''' for example to "60%", only if it already showed a percent sign.
    ''' </summary>
    Private Shared Sub UpdateExistingProgressBar(ByVal progBar As PowerPoint.Shape, ByVal pctComplete As Integer)
        'Task has no progress, delete progress bar
        If pctComplete = 0 Then
            progBar.Delete()
            Exit Sub
        End If

        'Otherwise update existing progress bar
        ProgressBar.UpdateProgressBarPctComplete(progBar, pctComplete)

        If progBar.TextFrame.TextRange.Text.Contains("%") Then progBar.TextFrame.TextRange.Text = pctComplete & "%"
    End Sub

    ''' <summary>
    ''' The task type decides the source field: "task", "summary" and "milestone" map to the
    ''' matching text-field option, and "none" clears the text. The shape's text is replaced only
    ''' when its match field is "unique id". For Gantt-formatted shapes the text box is tried first,
    ''' with the grouped main shape as the fallback if that fails.
    ''' </summary>
    Private Sub UpdateTaskShapeText(ByVal taskShape As PowerPoint.Shape, UID As Integer)
        Dim t As MSProjectApi.Task
        Dim updateField As String = ""
        Dim fieldValue As String

        'Make sure there's an existing task in the project to catch empty UIDs that
        'are read from the data util file.
        Try
            ' If the lookup fails, t is left Nothing and the shape's text is not changed.
            t = _prj.Tasks.UniqueID(UID)
        Catch ex As Exception
            t = Nothing
        End Try

        If Not t Is Nothing Then
            'Get the constant value of the field header that the user wants the ground truth field to update taskshape
            If _advUpdateOps.UpdateShapeText Then
                Select Case GetTaskType(t, "Auto", False, True).ToLower
                    Case "task"
                        updateField = _advUpdateOps.TaskTextField
                    Case "summary"
                        updateField = _advUpdateOps.SummaryTextField
                    Case "milestone"
                        updateField = _advUpdateOps.MilestoneTextField
                End Select

                If updateField.ToLower = "none" Then
                    fieldValue = ""
                Else
                    fieldValue = t.GetField(_prjApp.FieldNameToFieldConstant(updateField))
                End If

                'Update the main shape if it is the BRASATEC unique ID
                If GetTaskShapeMSPMatchField(taskShape).ToLower = "unique id" Then
                    If TaskIsFormattedGantt(taskShape) Then
                        Try
                            GetGanttTaskTextBox(taskShape).TextFrame.TextRange.Text = fieldValue
                        Catch
                            GetGroupedTaskMainShape(taskShape).TextFrame.TextRange.Text = fieldValue
                        End Try
                    Else
                        GetGroupedTaskMainShape(taskShape).TextFrame.TextRange.Text = fieldValue
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reads which of start and finish should appear to the left and right of the shape, writes the
    ''' main text back, then adds the dates in the shape's date format. An unrecognised setting
    ''' leaves both flags for that side False. Any failure is swallowed, and the shape stays however
    ''' far the update got.
    ''' </summary>
    Private Sub UpdateDisplayDates(ByVal shp As PowerPoint.Shape)
        Dim SDLeft As Boolean = False
        Dim SDRight As Boolean = False
        Dim FDRight As Boolean = False
        Dim FDLeft As Boolean = False

        ' Gantt-formatted shapes carry their display settings and dates on the text box, so shp is
        ' swapped for it.
        If TaskIsFormattedGantt(shp) Then shp = GetGanttTaskTextBox(shp)

        Try
            Select Case GetTaskLeftDisplayDate(shp).ToLower
                Case "start date left"
                    SDLeft = True
                    FDLeft = False
                Case "finish date left"
                    FDLeft = True
                    SDLeft = False
            End Select

            Select Case GetTaskRightDisplayDate(shp).ToLower
                Case "start date right"
                    SDRight = True
                    FDRight = False
                Case "finish date right"
                    FDRight = True
                    SDRight = False
            End Select

            ' The main text is written first, and the dates are added after it.
            GetGroupedTaskMainShape(shp).TextFrame.TextRange.Text = GetTaskMainText(shp)
            AddTaskDates(shp, SDLeft, FDLeft, SDRight, FDRight, GetTaskDisplayDateFormat(shp))
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' FileCloseEx acts on the active project, so the file is first brought forward with a
    ''' read-only FileOpenEx and then closed without saving. Screen updating is off meanwhile to
    ''' hide the switch. _prjApp must be set whenever _prj is.
    ''' </summary>
    Public Sub CloseProjectFile()
        If Not _prj Is Nothing Then
            _prjApp.ScreenUpdating = False
            _prjApp.FileOpenEx(Name:=_prj.FullName, [ReadOnly]:=True)
            _prjApp.FileCloseEx(MSProjectApi.Enums.PjSaveType.pjDoNotSave)
            _prj = Nothing
            _prjApp.ScreenUpdating = True
        End If
    End Sub

    ''' <summary>
    ''' Quits the whole Project application. UpdateAllShapesDatesToMSP calls it only when it opened
    ''' the project itself, after CloseProjectFile.
    ''' </summary>
    Public Sub CloseMSProject()
        If Not _prjApp Is Nothing Then
            _prjApp.Quit()
            _prjApp = Nothing
        End If
    End Sub
End Class

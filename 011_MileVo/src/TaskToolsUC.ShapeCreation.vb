Imports ExcelUtilities
Imports Microsoft.Office.Interop
Imports NetOffice.MSProjectApi
Imports MileVo.Globals

Partial Public Class TaskToolsUC
    Inherits System.Windows.Forms.UserControl

#Region "Task Management Processes"

    ''' <summary>
    ''' Adds a baseline, deadline or other reference to shp. When linked, dates come from the
    ''' project over all entered UIDs (earliest start, latest finish). Otherwise they come from the
    ''' advOps values.
    ''' </summary>
    Private Sub CreateReferenceShape(ByVal shp As PowerPoint.Shape, ByVal reftype As TaskReferenceType)
        Dim refStartDate As Date, refFinishDate As Date
        'Declare the refStartDate to hold the reference shape start date
        'Declare the refFinishDate to hold the reference shape finish dates

        If radLinkToMSP.Checked = True Then
            ' Returns Nothing when the selected file cannot be accessed. The Else branch below
            ' handles that case.
            Dim mspProject As Project = MSPUtilities.SetProjectObject(cboMSProjectFileNames.Text)
            Dim uniqueids As Integer() = Nothing
            'Declare mspProject as the Microsoft Project Project object of the selected project
            'Declare uniqueids as an array of integers holding the unique IDs of linked tasks

            If Not mspProject Is Nothing Then
                'If the project is not nothing, meaning it was able to access the file
                uniqueids = ArrayUtilities.ConvertArrayIntoIntArray(Split(txtMSPLinkUIDs.Text, ","))
                'Set uniqueids to the split of the MS Project UID textbox value

                If uniqueids IsNot Nothing Then
                    'If uniqueids is not nothing
                    Select Case reftype
                        ' These field names are also written into the reference shape's
                        ' alternative text in AddReferenceTask and AddReferenceMS. Keep both
                        ' places in step.
                        Case TaskReferenceType.Baseline
                            'If a baseline type reference is being added
                            refStartDate = MSPUtilities.GetMinStart(mspProject, uniqueids, "BaselineStart")
                            refFinishDate = MSPUtilities.GetMaxFinish(mspProject, uniqueids, "BaselineFinish")
                            'Set refStartDate and refFinishDate to the baseline min start and max finish dates

                        Case TaskReferenceType.Deadline
                            'If a deadline type reference is being added
                            refFinishDate = MSPUtilities.GetMaxFinish(mspProject, uniqueids, "Deadline")
                            'Set refFinischDate to the max deadline value

                        Case TaskReferenceType.Other
                            'If an other type reference is being added
                            If Task.GetTaskShapePrimaryType(shp).ToLower = "milestone" Or Task.GetTaskShapeSecondaryType(shp).ToLower = "milestone" Then
                                'If the task shape is a milestone
                                refFinishDate = MSPUtilities.GetMaxFinish(mspProject, uniqueids, advOps.OtherRefMSDateField)
                                'Set refFinishDate to the max value of the selected milestone date field
                            Else
                                'If the task shape is not a milestone
                                refStartDate = MSPUtilities.GetMinStart(mspProject, uniqueids, advOps.OtherRefTaskStartField)
                                ' For Other references, the start and finish field names come from
                                ' advOps rather than fixed names.
                                refFinishDate = MSPUtilities.GetMaxFinish(mspProject, uniqueids, advOps.OtherRefTaskFinishField)
                                'Set refStartDate and refFinishDate to the min start and max finish dates of the selected task dates fields
                            End If

                    End Select

                Else
                    'If uniqueids is nothing
                    MsgBox("Reference shape data for the UIDs entered could not be found.", MsgBoxStyle.Exclamation, "Presentation Professional")
                    'Communicate to the user that there could be a problem with the entered data
                End If

            Else
                'If mspProject is nothing, meaning SetProjectObject did not successfully access the file
                MsgBox("Unable to access " & cboMSProjectFileNames.Text & ". Reference shapes cannot be added.", MsgBoxStyle.Exclamation, "Presentation Professional")
                'Communicate the error to the user
            End If

        Else
            'If radLinkToMSP.Checked = False
            If Task.GetTaskShapePrimaryType(shp).ToLower = "milestone" Or Task.GetTaskShapeSecondaryType(shp).ToLower = "milestone" Then
                'If the task shape is a milestone
                refFinishDate = advOps.OtherRefMSDate
                'Set refFinishDate to the other reference milestone date

            Else
                'If the task shape is not a milestone
                refStartDate = advOps.OtherRefTaskStart
                ' Without a project link, every reftype, including Baseline and Deadline, takes
                ' its dates from the advOps other-reference values.
                refFinishDate = advOps.OtherRefTaskFinish
                'Set refStartDate and refFinishDate to the other ref min start and max finish dates
            End If

        End If

        ' Shapes whose primary or secondary type is "milestone" (any case) take a single date,
        ' refFinishDate. Start-finish references are only for other tasks. If the project or UIDs
        ' could not be read above, both dates still hold Date's default, Date.MinValue. The Add
        ' routines below then reject them and show their own message.
        If Task.GetTaskShapePrimaryType(shp).ToLower = "milestone" Or Task.GetTaskShapeSecondaryType(shp).ToLower = "milestone" Then
            'If the task shape is a milestone
            AddReferenceMS(shp, refFinishDate, reftype)
            'Add the reference milestone with a date of refFinishDate

        Else
            'If the task shape is not a milestone
            If refStartDate <= refFinishDate Then
                'If the refStartDate is less than or equal to refFinishDate
                AddReferenceTask(shp, refStartDate, refFinishDate, reftype)
                'Add the reference task with selected dates
            End If
        End If

    End Sub

    ''' <summary>
    ''' Returns a new task shape object based on current task inputs
    ''' </summary>
    ''' <returns></returns>
    Private Function ReturnNewManualTaskShape(ByVal shpStyles As ShapeStyles) As PowerPoint.Shape
        Dim ppt As PowerPoint.Presentation = PPTUtilities.GetActivePpt()
        Dim sldID As Integer = PPTUtilities.GetActiveSlideID()
        Dim taskStart As Date
        'Declare the Start and Finish dates for the task
        'Declare the ability to access the necessary values of PowerPoint

        If cboTaskType.Text.ToLower = "milestone" Then
            'If the selected task type is a milestone
            taskStart = dtFinish.Value
            'Set the given task start to the milestone date
        Else
            'If the selected task type is not a milestone
            taskStart = dtStart.Value
            'Set the given task start to the task start value
        End If

        ' Milestones use the finish date for both ends, so the timeline covers a single day for
        ' them.
        CheckTimeline(ppt, sldID, GetInputtedMinStart(taskStart), GetInputtedMaxFinish(dtFinish.Value))

        Return Task.CreateTaskShape(ppt, sldID, cboTaskType.Text, taskStart, dtFinish.Value, txtTaskText.Text, numUpDownTopMargin.Value, numUpDownHeight.Value, shpStyles, False)
        'Return a manually created new task shape based on entered values

    End Function

    ''' <summary>
    ''' Returns a new task shape object based on current task inputs and data in ms project
    ''' </summary>
    ''' <returns></returns>
    Private Function ReturnNewMSPLinkedTaskShape(ByVal shpStyles As ShapeStyles) As Object
        ' Returns Object. The result is Nothing on every path that does not reach CreateTaskShape.
        Dim shp As PowerPoint.Shape = Nothing
        'Declare shp to hold the MS Project Linked Task Shape
        Dim ppt As PowerPoint.Presentation = PPTUtilities.GetActivePpt()
        Dim sldID As Integer = PPTUtilities.GetActiveSlideID()
        'Declare ppt as the active PowerPoint presentation
        'Declare sldID as the active slide ID
        Dim uniqueids As Integer() = Nothing
        Dim finaluids As Integer() = Nothing
        Dim notfound As Integer() = Nothing
        Dim input As Integer, i As Integer
        Dim tskStart As Date, tskFinish As Date
        Dim tskType As String
        Dim tskText As String = ""
        ' msp is needed alongside mspProject to turn field names into field constants for
        ' GetField.
        Dim msp As NetOffice.MSProjectApi.Application = Nothing
        Dim mspProject As Project = Nothing
        'Declare uniqueids as an array to hold all the integers for the unique IDs in the UID textbox
        'Declare finaluids as an array to hold only the uids that can be found in the given project
        'Declare notfound as an array to hold the uids that cannot be found in the given project
        'Declare input as the response from the user if there are any non-existant UIDs
        'Declare tskStart as the task start
        'Declare tskFinish as the task finish
        'Declare tskType as the task type
        'Declare tskText as the shape text
        'Declare msp as the MS Project Application object
        'Declare mspProject as the MS Project Project object of the selected project

        uniqueids = ArrayUtilities.ConvertArrayIntoIntArray(Split(txtMSPLinkUIDs.Text, ","))
        'Set uniqueids to the list of unique task IDs

        msp = MSPUtilities.GetMSProjectApp()
        'Set msp to the MS Project Application object

        If Not msp Is Nothing Then
            'If MS Project is able to be accessed, meaning it is currently open or able to be opened
            mspProject = MSPUtilities.SetProjectObject(cboMSProjectFileNames.Text)
            'Set mspProject as the object of the project that is chosen from the combobox with the file names

            If Not mspProject Is Nothing Then
                'If MS Project can actually open the selected file
                finaluids = MSPUtilities.GetValidUniqueIDs(mspProject, uniqueids)
                'Set finaluids to the array of ids that are found 
                notfound = MSPUtilities.GetInvalidUniqueIDs(mspProject, uniqueids)
                'Set notfound to the array of ids that could not be found in the project

                If finaluids IsNot Nothing And finaluids.Length > 0 Then
                    'If there are unique IDs that can be found in the project
                    If notfound IsNot Nothing And notfound.Length > 0 Then
                        'If there are unique IDs that cannot be found in the project
                        input = MsgBox("the following unique IDs could not be found in the project " & cboMSProjectFileNames.Text & vbCrLf & vbCrLf & String.Join(",", notfound) & vbCrLf & vbCrLf & "Start and finish dates will be determined by the unique IDs that were found. would you like to continue?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "Presentation Professional")
                        'Note which IDs cannot be found, but tell the user that the task shape can still be created
                    Else
                        'If there are no unique IDs that cannot be found
                        input = vbYes
                        'Set input to a yes response so task creation can continue
                    End If

                    ' A "No" answer leaves shp as Nothing, so the caller gets Nothing back.
                    ' Nothing is also returned when MS Project cannot be reached (no message), the
                    ' file cannot be opened, or no valid IDs exist.
                    If input = vbYes Then
                        'If the user gives the response that the task shape can be created
                        txtMSPLinkUIDs.Text = Join(ArrayUtilities.ConvertArrayIntoStringArray(finaluids), ",")
                        'Set the textbox text to only contain the uniqueIDs that can be found, this way if a non-existent one was entered, it is removed
                        tskStart = MSPUtilities.GetMinStart(mspProject, finaluids, "Start")
                        tskFinish = MSPUtilities.GetMaxFinish(mspProject, finaluids, "Finish")
                        'Set tskStart and tskFinish to the min start and max finish date of the given uniqueIDs Ignores summary task dates

                        If finaluids.Length > 1 Then
                            'If more than one uniqueID was entered
                            tskType = "Summary"
                            ' Only multi-task summaries prompt for a name. Cancelling the InputBox
                            ' returns an empty string, and the shape is still created with no
                            ' text.
                            tskText = InputBox("Please enter a name for the task shape.", "Enter name")
                            'Set the task type to a summary
                            'Prompt the user to enter a name for the task shape

                        Else
                            'If only one task is applied
                            Dim mspTask As NetOffice.MSProjectApi.Task = mspProject.Tasks.UniqueID(finaluids(0))
                            'Declare a variable as the task object of the only applicable task

                            If cboMSPNameField.Text <> "None" Then
                                ' "None" keeps tskText empty, so the shape gets no text from the
                                ' project.
                                tskText = mspTask.GetField(msp.FieldNameToFieldConstant(cboMSPNameField.Text))
                            End If

                            If chkAddAdditionalTextGantt.Checked = True Then
                                ' Overwrites whatever the user typed in the additional-text box
                                ' with the project field's value.
                                txtGanttAdditionalText.Text = mspTask.GetField(msp.FieldNameToFieldConstant(cboMSPGanttTextField.Text))
                            End If

                            tskType = MSPUtilities.GetTaskType(mspTask, cboMSPCodeField.Text, False, True)
                            ' The styles are rebuilt from the code-field type for a single task
                            ' only. A multi-task summary keeps the shpStyles passed in. The styles
                            ' are built before "/Milestone" is appended, so they follow the code
                            ' alone.
                            shpStyles = CreateShapeStylesObject(tskType)
                            'Set the task type variable to be based upon the selected code field

                            If mspTask.Milestone And tskType <> "Milestone" Then
                                'If the selected code does not include information for dates, but the task is actually a milestone
                                tskType &= "/Milestone"
                                'Designate the task type as Code letter/Milestone
                            End If

                            If advOps.HasProgressBar = True Then
                                'Determine the applicable progress bar options for a single task only
                                Try
                                    Dim taskPct As String = mspTask.GetField(msp.FieldNameToFieldConstant(advOps.MSPPctCompleteField))
                                    'Set taskPct to the pct complete value of the task
                                    If taskPct.Contains("%") Then
                                        ' Example: "45%" becomes "45". The string is converted to
                                        ' a number on assignment. A non-numeric value throws and
                                        ' lands in the Catch below, which drops the progress bar.
                                        advOps.ProgBar.PctComplete = Strings.Left(taskPct, taskPct.Length - 1)
                                        'IF the pct complete value contained a % symbol, remove that symbol
                                    Else
                                        advOps.ProgBar.PctComplete = taskPct
                                        'Otherwise, set the progress bar PctComplete value to the pct complete value of the task
                                    End If

                                    ' A task under 1% complete, including 0%, gets no progress
                                    ' bar. The flag is cleared on the advOps field itself, so it
                                    ' stays off for later uses of advOps until something sets it
                                    ' again.
                                    If advOps.ProgBar.PctComplete < 1 Then
                                        advOps.HasProgressBar = False
                                        'If the pct complete value is less than 1, do not add a progress bar
                                    End If

                                    If advOps.ProgBar.PctComplete > 100 Then
                                        advOps.ProgBar.PctComplete = 100
                                        'If the pct complete value is greater than 100, set it to 100
                                    End If

                                Catch ex As Exception
                                    'If anything goes wrong, do not add the progress bar
                                    advOps.HasProgressBar = False
                                End Try
                            End If

                        End If

                        ' The timeline is checked before the shape is created, so the shape is
                        ' placed against the final timescale.
                        CheckTimeline(ppt, sldID, GetInputtedMinStart(tskStart), GetInputtedMaxFinish(tskFinish))
                        shp = Task.CreateTaskShape(ppt, sldID, tskType, tskStart, tskFinish, tskText, numUpDownTopMargin.Value, numUpDownHeight.Value, shpStyles, False)
                        'Add a task shape with the given information

                        shp.AlternativeText = "MSP UIDs:"
                        ' Builds the link text. Semicolons separate IDs and commas separate
                        ' sections. Example: UIDs 4 and 7 with code field Text1 give "MSP
                        ' UIDs:4;7,MSP MF:Unique ID,MSP CF:Text1".
                        For i = 0 To UBound(finaluids)
                            shp.AlternativeText = shp.AlternativeText & finaluids(i) & ";"
                        Next
                        ' Drops the trailing ";" left by the loop.
                        shp.AlternativeText = Strings.Left(shp.AlternativeText, shp.AlternativeText.Length - 1)
                        shp.AlternativeText = shp.AlternativeText & ",MSP MF:Unique ID,MSP CF:" & cboMSPCodeField.Text
                        'Set the MS Project link information to the AlternativeText property of the shape

                        Task.GetGroupedTaskMainShape(shp).AlternativeText = shp.AlternativeText
                        'Set the AlternativeText property of the MainShape as the same link information
                    End If

                Else
                    'If there are no valid unique IDs in the given project
                    MsgBox("None of the unique IDs entered could be found in the project " & cboMSProjectFileNames.Text & vbCrLf & vbCrLf & "Please enter valid unique IDs or change the project file and try again.", MsgBoxStyle.Critical, "Presenation Professional")
                    txtMSPLinkUIDs.BackColor = ColorTranslator.FromHtml("#FF9999")
                    'Communicate to the user that there are no valid unique IDs in the given project and highlight the UID field in red to denote error
                End If

            Else
                'If MS Project is unable to open the selected file
                MsgBox("Unable to open the project file selected. Please select a different project file.", MsgBoxStyle.Critical, "Presentation Professional")
                cboMSProjectFileNames.BackColor = ColorTranslator.FromHtml("#FF9999")
                'Communicate to the user that a different project file must be selected and highlight the projects combobox in red to denote error
            End If
        End If

        Return shp
        'Return the shape

    End Function

    ''' <summary>
    ''' Makes sure the slide's timeline covers minStart to maxFinish before a task is drawn or
    ''' moved. With no timeline, a suggested one spanning that range is created. Otherwise the range
    ''' is widened to the union of the timeline and the task, and the user is asked about updating.
    ''' Example: timeline 1 Mar to 30 Jun, task 15 Feb to 10 Apr. The start is not covered, so
    ''' tmlChanged is set and minStart stays 15 Feb. The finish is covered, so maxFinish becomes 30
    ''' Jun, and the prompt offers 15 Feb to 30 Jun.
    ''' </summary>
    Private Sub CheckTimeline(ByVal pres As PowerPoint.Presentation, ByVal slideID As Integer, ByVal minStart As Date, ByVal maxFinish As Date)
        Dim tml As Timeline = Timeline.ReturnTimelineObject(pres, slideID)
        'Declare tml to hold the timeline object for the selected slide
        Dim tmlChanged As Boolean = False
        'Declare tmlChanged to determine if the timeline changed


        If tml Is Nothing Then
            'If there is no timeline on the slide already
            tml = Timeline.ReturnSuggestedTimeline(pres, slideID, minStart, maxFinish)
            'Set tml to the suggested timeline object

            tml.CreateTimeline(pres, slideID)
            'Create a timeline on the slide
            'Automatically set the min start of the task and max finish of the task as the timeline range
            'Set the start and finish as the suggested timeline dates

        Else
            'If a timeline has already been created
            If tml.Start < minStart Then
                'If the timeline start defined is less than the minStart of task
                minStart = tml.Start
                'Set the minStart to the timeline start
            Else
                'If the timeline definition already exists within range of the task
                tmlChanged = True
            End If

            ' Equal dates fall into the Else branch, so a task finishing exactly on the timeline
            ' finish still sets tmlChanged. The same holds for the start test above.
            If tml.Finish > maxFinish Then
                'If the timeline finish defined is greater than the maxFinish of task
                maxFinish = tml.Finish
                'Set the maxFinish to the timeline finish
            Else
                'If the timeline definition already exists within range of the task
                tmlChanged = True
            End If

            If tmlChanged = True Then
                'If the timeline was changed, ask user if the timeline can be changed if applicable
                Timeline.AskToUpdateExistingTimelineTimescale(tml, minStart, maxFinish)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Determines the min task start date of the input date time array
    ''' </summary>
    ''' <returns>Date</returns>
    ''' <remarks></remarks>
    Private Function GetInputtedMinStart(ByVal taskStart As Date) As Date
        ' Returns taskStart, or Date.MaxValue when taskStart is Date.MinValue or Date.MaxValue.
        ' Those two values mean "no date", so the result never becomes one of them by accident.
        ' Example: 3 May gives 3 May, and Date.MinValue gives Date.MaxValue.
        Dim vntValues() As Date
        Dim i As Integer
        Dim result As Date = Date.MaxValue
        Dim length As Integer = 0
        'Declare vntValues as the date variant array
        'Declare i as the integer iterator
        'Declare result as the minimum start date value that will eventually be identified
        'Declare length as the length of the array
        'For every value in the date array

        ReDim Preserve vntValues(0)

        vntValues(0) = taskStart

        length += 1
        'Add one to the array

        For i = 0 To UBound(vntValues)
            'Add the dates to the array
            Try
                If vntValues(i) < result And vntValues(i) <> Date.MaxValue And vntValues(i) <> Date.MinValue Then
                    'If the current date in the array is earlier than the current minimumStart
                    'And current value in the array is not a date max value
                    'And current value in the array is not a filler, meaning a milestone did not use it
                    result = vntValues(i)
                    'Set the minimum value to the current date
                End If
            Catch ex As Exception

            End Try
        Next

        Return result
        'Return the result value

    End Function

    ''' <summary>
    ''' Determines the max task finish date of the input date time array
    ''' </summary>
    ''' <returns>Date</returns>
    ''' <remarks></remarks>
    Private Function GetInputtedMaxFinish(ByVal taskFinish As Date) As Date
        ' Mirror of GetInputtedMinStart. Returns taskFinish, or Date.MinValue when taskFinish is
        ' Date.MinValue or Date.MaxValue.
        Dim vntValues() As Date
        Dim i As Integer
        Dim result As Date = Date.MinValue
        Dim length As Integer = 0
        'Declare vntValues as the date variant array
        'Declare i as the integer iterator
        'Declare result as the minimum start date value that will eventually be identified
        'Declare length as the length of the array
        'For every value in the date array

        ReDim Preserve vntValues(0)

        vntValues(0) = taskFinish

        length += 1
        'Add one to the array

        For i = 0 To UBound(vntValues)
            'Add the dates to the array
            Try
                If vntValues(i) > result And vntValues(i) <> Date.MaxValue And vntValues(i) <> Date.MinValue Then
                    'If the current date in the array is later than the current maximumFinish
                    'And current value in the array is not a date max value
                    'And current value in the array is not a filler, meaning a milestone did not use it
                    result = vntValues(i)
                    'Set the maximum value to the current date
                End If
            Catch ex As Exception

            End Try
        Next

        Return result
        'Return the result value

    End Function

    Private Function ReturnManuallyEditedExistingTask(ByVal shpStyles As ShapeStyles) As PowerPoint.Shape
        ' Applies the typed text and dates to the selected task. Unlike the new-task path, it does
        ' not call CheckTimeline. The timeline is taken from the active slide.
        Dim shp As PowerPoint.Shape = Task.GetGroupedTaskMainShape(_existingTask)
        'Declare shp as the shape that is selected to be edited
        Dim tml As Timeline = Timeline.ReturnTimelineObject(PPTUtilities.GetActivePpt(), PPTUtilities.GetActiveSlideID())
        'Declare tml as the timeline in the slide the task is in
        'Set shp to the active task main shape

        DeleteOldAdditionalShapes()
        ' DeleteOldAdditionalShapes finds its shapes through _existingTask, so it must run before
        ' the grouped items are removed here.
        Task.RemoveTaskShapeGroupedItems(_existingTask)
        'Remove the progress bar and reference items from the original shape

        shp.TextFrame.TextRange.Text = txtTaskText.Text
        Task.UpdateTaskShapeStartDate(shp, dtStart.Value)
        Task.UpdateTaskShapeFinishDate(shp, dtFinish.Value)
        ' Runs after both dates are set, so the shape is laid out against the timeline using the
        ' new range.
        Task.AdjustTaskToTimeline(tml, shp)
        'Update the task dates of the selected shape

        shpStyles.SetShapeStyles(shp)
        'Make sure the correct style type is applied to the shape

        _existingTask = Task.GetTaskShapeByID(tml.Presentation, tml.SlideID, Task.GetTaskShapeID(shp))
        'Set the existing task as the task object of the shape so the PE is not messed up

        Return _existingTask
        'Return existing

    End Function

    ''' <summary>
    ''' Deletes the progress bar, the reference shapes with their connector lines, and the gantt
    ''' text and line that belong to _existingTask. A lookup returning Nothing means there is
    ''' nothing of that kind to delete.
    ''' </summary>
    Private Sub DeleteOldAdditionalShapes()
        Dim pb As PowerPoint.Shape = ProgressBar.GetTaskProgressBarShape(_existingTask)

        If Not pb Is Nothing Then
            pb.Delete()
        End If
        'Remove the progress bar on the shape, if applicable

        Dim ref As PowerPoint.Shape() = Task.GetTaskReferenceShapes(_existingTask)
        'Declare ref as the Task Reference Shapes

        If Not ref Is Nothing Then
            'If ref is not nothing, meaning there are reference shapes
            Dim refLine As PowerPoint.Shape() = Task.GetReferenceConnectorShapes(_existingTask)
            'Declare refLine as the Reference Connector Shapes
            Dim i As Integer

            For i = 0 To UBound(ref)
                'For every reference shape on the task shape
                ref(i).Delete()
                'Delete the reference shape
            Next i

            If Not refLine Is Nothing Then
                For i = 0 To UBound(refLine)
                    'For every reference connector line on the task shape
                    refLine(i).Delete()
                    'Delete the reference line
                Next i
            End If

        End If
        'Remove the reference shapes, if applicable

        Try
            Call Task.GetGanttTaskTextBox(_existingTask).Delete()
            'Remove the gantt text shape, if applicable
            Call Task.GetTaskGanttLineShp(_existingTask).Delete()
            'Remove the gantt line shape, if applicable

        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' Updates all of the shape.Alternative text and Shape text
    ''' </summary>
    ''' <remarks></remarks>>
    Private Function ReturnMSPLinkedEditedExistingTask(ByVal shpStyles As ShapeStyles) As PowerPoint.Shape
        ' Re-reads dates, type, text and progress from the linked project and applies them to the
        ' existing task. Unlike the new-task path, it always returns _existingTask, and on the
        ' failure paths that shape has not been re-dated.
        Dim shp As PowerPoint.Shape = Task.GetGroupedTaskMainShape(_existingTask)
        'Declare shp as the shape that is selected to be edited
        Dim tml As Timeline
        'Declare tml as the timeline in the slide the task is in
        'Set shp to the active task main shape
        Dim uniqueids As Integer() = Nothing
        Dim finaluids As Integer() = Nothing
        Dim notfound As Integer() = Nothing
        Dim input As Integer, i As Integer
        Dim tskStart As Date, tskFinish As Date
        Dim tskType As String
        Dim tskText As String = ""
        Dim msp As NetOffice.MSProjectApi.Application = Nothing
        Dim mspProject As Project = Nothing
        'Declare uniqueids as an array to hold all the integers for the unique IDs in the UID textbox
        'Declare finaluids as an array to hold only the uids that can be found in the given project
        'Declare notfound as an array to hold the uids that cannot be found in the given project
        'Declare input as the response from the user if there are any non-existant UIDs
        'Declare tskStart as the task start
        'Declare tskFinish as the task finish
        'Declare tskType as the task type
        'Declare tskText as the shape text
        'Declare msp as the MS Project Application object
        'Declare mspProject as the MS Project Project object of the selected project

        uniqueids = ArrayUtilities.ConvertArrayIntoIntArray(Split(txtMSPLinkUIDs.Text, ","))
        'Set uniqueids to the list of unique task IDs

        tml = Timeline.ReturnTimelineObject(PPTUtilities.GetActivePpt(), PPTUtilities.GetActiveSlideID())
        'Set tml as the timeline based on the selected task shape
        DeleteOldAdditionalShapes()
        'Delete the additional shapes from the Task shape

        msp = MSPUtilities.GetMSProjectApp()
        'Set msp to the MS Project Application object

        If Not msp Is Nothing Then
            'If MS Project is able to be accessed, meaning it is currently open or able to be opened
            mspProject = MSPUtilities.SetProjectObject(cboMSProjectFileNames.Text)
            'Set mspProject as the project object of the selected project

            If Not mspProject Is Nothing Then
                'If MS Project can actually open the selected file
                finaluids = MSPUtilities.GetValidUniqueIDs(mspProject, uniqueids)
                'Set finaluids to the array of ids that are found 
                notfound = MSPUtilities.GetInvalidUniqueIDs(mspProject, uniqueids)
                'Set notfound to the array of ids that could not be found in the project

                If finaluids IsNot Nothing And finaluids.Length > 0 Then
                    'If there are unique IDs that can be found in the project
                    If notfound IsNot Nothing And notfound.Length > 0 Then
                        'If there are unique IDs that cannot be found in the project
                        input = MsgBox("the following unique IDs could not be found in the project " & cboMSProjectFileNames.Text & vbCrLf & vbCrLf & String.Join(",", notfound) & vbCrLf & vbCrLf & "Start and finish dates will be determined by the unique IDs that were found. would you like to continue?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "Presentation Professional")
                        'Note which IDs cannot be found, but tell the user that the task shape can still be created
                    Else
                        'If there are no unique IDs that cannot be found
                        input = vbYes
                        'Set input to a yes response so task creation can continue
                    End If

                    If input = vbYes Then
                        'If the user gives the response that the task shape can be created
                        txtMSPLinkUIDs.Text = Join(ArrayUtilities.ConvertArrayIntoStringArray(finaluids), ",")
                        'Set the textbox text to only contain the uniqueIDs that can be found, this way if a non-existent one was entered, it is removed
                        tskStart = MSPUtilities.GetMinStart(mspProject, finaluids, "Start")
                        tskFinish = MSPUtilities.GetMaxFinish(mspProject, finaluids, "Finish")
                        'Set tskStart and tskFinish to the min start and max finish date of the given uniqueIDs Ignores summary task dates

                        If finaluids.Length > 1 Then
                            'If more than one uniqueID was entered
                            tskType = "Summary"
                            ' A summary edit keeps the shape's current text instead of prompting,
                            ' as the new-shape path does.
                            tskText = shp.TextFrame.TextRange.Text
                            'Set the task type to a summary
                            'Keep the current text of the task shape

                        Else
                            'If only one task is applied
                            Dim mspTask As NetOffice.MSProjectApi.Task = mspProject.Tasks.UniqueID(finaluids(0))
                            'Declare a variable as the task object of the only applicable task

                            If cboMSPNameField.Text <> "None" Then
                                tskText = mspTask.GetField(msp.FieldNameToFieldConstant(cboMSPNameField.Text))
                            End If

                            If chkAddAdditionalTextGantt.Checked = True Then
                                txtGanttAdditionalText.Text = mspTask.GetField(msp.FieldNameToFieldConstant(cboMSPGanttTextField.Text))
                                'Set the gantt additional textbox text if using a single text field
                            End If

                            tskType = MSPUtilities.GetTaskType(mspTask, cboMSPCodeField.Text, False, True)
                            'Set the task type variable to be based upon the selected code field
                            shpStyles = CreateShapeStylesObject(tskType)

                            'If the task is a milestone, even though the MSPCodeField excludes that
                            If mspTask.Milestone And tskType <> "Milestone" Then
                                'If the selected code does not include information for dates, but the task is actually a milestone
                                tskType &= "/Milestone"
                                'Designate the task type as Code letter/Milestone

                                If chkFollowLegend.Checked = True Then
                                    ' When the legend style for this code is not a milestone
                                    ' style, the style already on the shape is kept, so a project
                                    ' milestone is not redrawn with a task style.
                                    If ShapeStyles.ShapeStyleIsMilestoneShape(shpStyles.ShapeStyle) = False Then
                                        'If the milestone shape style is linked to the legend and not a milestone style
                                        shpStyles.ShapeStyle = Task.GetTaskShapeStyle(_existingTask)
                                        'Set the shape style to the task shape style currently on the slide
                                    End If
                                End If
                            End If

                            If advOps.HasProgressBar = True Then
                                'Determine the applicable progress bar options for a single task only
                                Try
                                    Dim taskPct As String = mspTask.GetField(msp.FieldNameToFieldConstant(advOps.MSPPctCompleteField))
                                    'Set taskPct to the pct complete value of the task
                                    If taskPct.Contains("%") Then
                                        advOps.ProgBar.PctComplete = Strings.Left(taskPct, taskPct.Length - 1)
                                        'IF the pct complete value contained a % symbol, remove that symbol
                                    Else
                                        advOps.ProgBar.PctComplete = taskPct
                                        'Otherwise, set the progress bar PctComplete value to the pct complete value of the task
                                    End If

                                    If advOps.ProgBar.PctComplete < 1 Then
                                        advOps.HasProgressBar = False
                                        'If the pct complete value is less than 1, do not add a progress bar
                                    End If

                                    If advOps.ProgBar.PctComplete > 100 Then
                                        advOps.ProgBar.PctComplete = 100
                                        'If the pct complete value is greater than 100, set it to 100
                                    End If

                                Catch ex As Exception
                                    'If anything goes wrong, do not add the progress bar
                                    advOps.HasProgressBar = False
                                End Try
                            End If

                            ' For a single milestone, the other-reference milestone date is
                            ' refreshed from the task's baseline finish before any reference is
                            ' added.
                            If advOps.HasOtherRefMilestone And mspTask.Milestone Then
                                'If the user wanted to also add a reference milestone
                                advOps.OtherRefMSDate = MSPUtilities.GetTaskDate(mspTask, "Baseline Finish")
                                'Determines the date of the reference milestone, if applicable
                                'Set the date to be the baseline finish date
                            End If
                        End If

                        ' Runs for any number of UIDs, outside the single-task branch, so the
                        ' reference task spans all found tasks.
                        If advOps.HasOtherRefTask = True Then
                            'If the user wanted to add a reference task
                            advOps.OtherRefTaskStart = MSPUtilities.GetMinStart(mspProject, finaluids, advOps.OtherRefTaskStartField)
                            advOps.OtherRefTaskFinish = MSPUtilities.GetMaxFinish(mspProject, finaluids, advOps.OtherRefTaskFinishField)
                            'Sets the reference task dates to be that of the task shape
                        End If

                        ' The timeline check uses the presentation and slide of _existingTask,
                        ' while tml above comes from the active slide.
                        CheckTimeline(ShapeUtilities.GetShapePresentation(_existingTask), ShapeUtilities.GetShapeSlideID(_existingTask), GetInputtedMinStart(tskStart), GetInputtedMaxFinish(tskFinish))
                        Task.RemoveTaskShapeGroupedItems(_existingTask)
                        'Remove the progress bar and reference items from the original shape

                        shp.TextFrame.TextRange.Text = tskText
                        ' The type is updated before the dates so that the date updates apply to
                        ' the new type.
                        Task.UpdateTaskShapeType(shp, tskType)
                        Task.UpdateTaskShapeStartDate(shp, tskStart)
                        Task.UpdateTaskShapeFinishDate(shp, tskFinish)
                        Task.AdjustTaskToTimeline(tml, shp)
                        'Update the task dates of the selected shape

                        shpStyles.SetShapeStyles(shp)
                        'Make sure the correct style type is applied to the shape

                        Try
                            ' If the lookup throws, _existingTask keeps its previous reference,
                            ' and the link text below is written to that shape.
                            _existingTask = Task.GetTaskShapeByID(tml.Presentation, tml.SlideID, Task.GetTaskShapeID(shp))
                            'Set existing to the correct shape so once data is added, the correct shape is needed for pre-population when adding additional shapes
                        Catch ex As Exception

                        End Try

                        ' Same link-text format as in ReturnNewMSPLinkedTaskShape.
                        _existingTask.AlternativeText = "MSP UIDs:"
                        For i = 0 To UBound(finaluids)
                            _existingTask.AlternativeText = _existingTask.AlternativeText & finaluids(i) & ";"
                        Next
                        _existingTask.AlternativeText = Strings.Left(_existingTask.AlternativeText, _existingTask.AlternativeText.Length - 1)
                        _existingTask.AlternativeText = _existingTask.AlternativeText & ",MSP MF:Unique ID,MSP CF:" & cboMSPCodeField.Text
                        'Adds to the alternative text of the shape so it can be called later

                        Task.GetGroupedTaskMainShape(_existingTask).AlternativeText = _existingTask.AlternativeText
                        'Set the AlternativeText property of the MainShape as the same link information

                    End If

                Else
                    'If there are no valid unique IDs in the given project
                    MsgBox("None of the unique IDs entered could be found in the project " & cboMSProjectFileNames.Text & vbCrLf & vbCrLf & "Please enter valid unique IDs or change the project file and try again.", MsgBoxStyle.Critical, "Presenation Professional")
                    txtMSPLinkUIDs.BackColor = ColorTranslator.FromHtml("#FF9999")
                    'Communicate to the user that there are no valid unique IDs in the given project and highlight the UID field in red to denote error
                End If

            Else
                'If MS Project is unable to open the selected file
                MsgBox("Unable to open the project file selected. Please select a different project file.", MsgBoxStyle.Critical, "Presentation Professional")
                cboMSProjectFileNames.BackColor = ColorTranslator.FromHtml("#FF9999")
                'Communicate to the user that a different project file must be selected and highlight the projects combobox in red to denote error
            End If
        End If

        Return _existingTask

    End Function

    ''' <summary>
    ''' Creates and adds a reference shape to a task shape on the powerpoint slide
    ''' </summary>
    ''' <param name="TaskShape"></param>
    ''' <param name="start"></param>
    ''' <param name="finish"></param>
    ''' <param name="refType"></param>
    ''' <remarks></remarks>
    Private Sub AddReferenceTask(ByVal TaskShape As PowerPoint.Shape, ByVal start As Date, ByVal finish As Date, ByVal refType As TaskReferenceType)
        Dim shp As PowerPoint.Shape
        'Declare shp to hold the final reference shape
        Dim refText As String, spField As String, fpField As String
        'Declare refText to hold the reference shape name
        'Declare spField to hold the MS Project Field that the start date is connected to
        'Declare fpField to hold the MS Project Field that the finish date is connected to

        If refType = TaskReferenceType.Baseline Then
            'If a baseline reference is to be added
            refText = advOps.BaselineRefTaskText
            spField = "BaselineStart"
            fpField = "BaselineFinish"
            'Set the reference text, start and finish fields to the baseline reference information

        Else
            'If another reference is to be added
            refText = advOps.OtherRefTaskText
            spField = advOps.OtherRefTaskStartField
            fpField = advOps.OtherRefTaskFinishField
            'Set the reference text, start and finish fields to the other reference information

        End If

        ' A start of Date.MaxValue or a finish of Date.MinValue is treated as no date, the same
        ' convention as GetInputtedMinStart and GetInputtedMaxFinish.
        If start <> Date.MaxValue And finish <> Date.MinValue Then
            'If the start and finish dates are valid task dates
            Dim refStyles As ShapeStyles = Task.GetReferenceShapeStyles(TaskShape, refType)

            ' Text alignment and relative size come from per-reftype defaults, indexed by refType.
            With Globals.PresentationPro.Defaults.ReferenceTaskDefaults(refType)
                shp = Task.CreateReferenceTaskShape(TaskShape, refType, start, finish, refText, .TextAlignment, .RelativeSize, refStyles, -1)
                Task.AddTaskDates(shp, chkStartDateLeft.Checked, chkFinishDateLeft.Checked, chkStartDateRight.Checked, chkFinishDateRight.Checked, cboDisplayDateFormat.Text)
                'Set shp to the create reference shape
                'Add the task dates based upon the selections made on the task toolbox
            End With

            If radLinkToMSP.Checked = True Then
                ' Written only when linked. Example for a baseline: "MSP SF:BaselineStart,MSP
                ' FF:BaselineFinish".
                shp.AlternativeText = "MSP SF:" & spField & ",MSP FF:" & fpField
                'Add alternative text information to compare to MS Project
            End If

            If chkAddLegend.Checked = True Then
                AddReferenceShapeLegend(shp, refStyles)
                'Add a legend item if applicable
            End If

        Else
            'If the start and finish dates are invalid, possibly because the field type chosen in MS Project is not given in this task
            MsgBox("Reference task could not be added. Dates in MS Project may be NA.", MsgBoxStyle.Exclamation, "Presentation Professional")
            'Communicate with the user that the reference shape could not be added
        End If

    End Sub

    ''' <summary>
    ''' Creates and adds a reference shape to a milestone shape on the powerpoint slide
    ''' </summary>
    ''' <param name="MSShape"></param>
    ''' <param name="refDate"></param>
    ''' <param name="refType"></param>
    ''' <remarks></remarks>
    Private Sub AddReferenceMS(ByVal MSShape As PowerPoint.Shape, ByVal refDate As Date, ByVal refType As TaskReferenceType)
        Dim shp As PowerPoint.Shape
        'Declare shp to hold the reference shape
        Dim refText As String, FieldName As String
        'Declare refText to hold the reference shape name
        'Declare FieldName to hold the MS Project Field that the reference date is connected to

        Select Case refType
            Case TaskReferenceType.Baseline
                refText = advOps.BaselineRefMSText
                FieldName = "BaselineFinish"
                'Set the reference text and field to the baseline reference information

            Case TaskReferenceType.Deadline
                refText = advOps.DeadlineRefMSText
                FieldName = "Deadline"
                'Set the reference text and field to the deadline reference information

            Case Else
                refText = advOps.OtherRefMSText
                FieldName = CStr(advOps.OtherRefMSDateField)
                'Set the reference text and field to the other reference milestone information
        End Select

        ' Either sentinel value, Date.MinValue or Date.MaxValue, means the date was not found, and
        ' no shape is added.
        If refDate <> Date.MinValue And refDate <> Date.MaxValue Then
            'If the reference date is a valid task date
            Dim refStyles As ShapeStyles = Task.GetReferenceShapeStyles(MSShape, refType)

            With Globals.PresentationPro.Defaults.ReferenceMilestoneDefaults(refType)
                shp = Task.CreateReferenceMilestone(MSShape, refType, refDate, refText, .TextAlignment, .RelativeSize, refStyles, -1, .AddConnectingLine)
                Task.AddTaskDates(shp, chkStartDateLeft.Checked, chkFinishDateLeft.Checked, chkStartDateRight.Checked, chkFinishDateRight.Checked, cboDisplayDateFormat.Text)
                'Set shp to the created reference shape
                'Add the task dates based upon the selections made on the task toolbox
            End With

            If radLinkToMSP.Checked = True Then
                ' Example for a deadline: "MSP DF:Deadline".
                shp.AlternativeText = "MSP DF:" & FieldName
                'Add alternative text information to compare to MS Project
            End If

            If chkAddLegend.Checked = True Then
                AddReferenceShapeLegend(shp, refStyles)
                'Add a legend item if applicable
            End If

        Else
            'If the start and finish dates are invalid, possibly because the field type chosen in MS Project is not given in this milestone
            MsgBox("Reference milestone could not be added. Dates in MS Project may be NA.", MsgBoxStyle.Exclamation, "Presentation Professional")
            'Communicate with the user that the reference shape could not be added
        End If

    End Sub

    ''' <summary>
    ''' Adds a legend item to the PowerPoint presentation based on the created reference shape if chkAddLegend.Checked = True
    ''' </summary>
    ''' <param name="refShape"></param>
    ''' <param name="refShapeStyles"></param>
    ''' <remarks></remarks>
    Private Sub AddReferenceShapeLegend(ByVal refShape As PowerPoint.Shape, ByVal refShapeStyles As ShapeStyles)
        ' Legend entries are keyed by the reference shape's primary type on the active slide.
        Dim shp As PowerPoint.Shape = Legend.ReturnLegendShape(PPTUtilities.GetActivePpt(), PPTUtilities.GetActiveSlideID(), Task.GetTaskShapePrimaryType(refShape))
        'Declare shp to hold the legend shape

        If shp Is Nothing Then
            'If the legend shape does not currently exist on the PowerPoint slide
            Legend.AddLegend(Task.GetTaskShapePrimaryType(refShape), refShapeStyles.ShapeStyle, refShapeStyles)
            'Add a legend item with the same shape style and number of refs as the refShape
        Else
            'If the legend item is already in the legend
            shp.Delete()
            ' An existing entry is deleted and added again, not edited in place, so it always
            ' shows the latest refShapeStyles.
            Legend.AddLegend(Task.GetTaskShapePrimaryType(refShape), refShapeStyles.ShapeStyle, refShapeStyles)
            'Update the legend to contain the refShape
        End If

    End Sub

#End Region

End Class

' Cleans up task shapes on a PowerPoint slide and converts selected task shapes between tasks and
' milestones. Task shapes carry a task ID, and shapes that share an ID are made to point at their
' own grouped main shape's real shape Id. Reference connectors and dependency links are re-pointed
' after that. Cleanup runs in a fixed order: stray shapes are deleted first, then task shapes are
' re-IDed, then swimlanes. Converting to a start or finish milestone rebuilds the shape from a
' legend style and replaces its reference tasks with reference milestones. It then realigns the
' shapes to the slide's timeline and reconnects connectors and dependency lines.
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.PowerPoint

Partial Public Class Task

    ''' <summary>
    ''' Re-IDs shapes on the slide by going through them and giving them the same task ID as the main task shape.
    ''' </summary>
    ''' <param name="Pres">The presentation to work on.</param>
    ''' <param name="SlideID">The slide ID to work on.</param>
    ''' <remarks></remarks>
    Public Shared Sub ReIDAllTaskShapesShapes(ByVal Pres As PowerPoint.Presentation, ByVal SlideID As Integer)
        ' A fresh array is read from the slide on each call, so shapes deleted earlier in
        ' CleanTaskShapes are not processed here.
        Dim TaskShapeArray As PowerPoint.Shape() = GetTaskShapeArray(Pres, SlideID)

        If Not TaskShapeArray Is Nothing Then
            'NOTES: Shapes in Grouped shapes always have the same ID as the main grouped shape and their group, and are unselectable
            'NOTES: Grouped shapes can be moved and resized
            'NOTES: UnGrouped shapes can be selected and moved
            'NOTES: UnGrouped shapes of autoshapes dont semm to AutoSize and Resize as well as inserted shstes

            'dissect unique IDs
            Dim UniqueTaskShapeIDs() As Integer = TaskShapeArray.Select(Function(shp) GetTaskShapeID(shp)).Distinct.ToArray()
            ' The incrementer is sized to the last index of the unique IDs, and it is advanced
            ' once per unique ID, not once per shape. The form only appears for slides with more
            ' than 100 task shapes, but it is still incremented and closed when hidden.
            Dim PBar As New ProgressBarIncrementer(UniqueTaskShapeIDs.Count - 1)
            If TaskShapeArray.Count > 100 Then PBar.ShowProgressBarForm("Analyzing shapes...")

            For iUniqueTaskShapeIDs = 0 To UBound(UniqueTaskShapeIDs)
                Dim ThisTaskShapeID As Integer = UniqueTaskShapeIDs(iUniqueTaskShapeIDs)
                ' All shapes that currently claim this task ID. Because of copy and paste, these
                ' may belong to several different main shapes.
                Dim SameIDShapes As IEnumerable(Of PowerPoint.Shape) = TaskShapeArray.Where(Function(shp) GetTaskShapeID(shp) = ThisTaskShapeID)
                If SameIDShapes.Count > 1 Then
                    ' Only real tasks are walked here. For each one, its non-task companions
                    ' (connectors, labels and so on) that share the same ID are re-pointed to that
                    ' task's main shape before the task's own ID is rewritten.
                    For Each shp As PowerPoint.Shape In SameIDShapes.Where(Function(TaskShp) TaskShapeIsNotATask(TaskShp) = False)
                        For iTaskShapesThatArentTasks As Integer = 0 To UBound(TaskShapesThatArentTasks)
                            UpdateSpecificShapeID(SameIDShapes, GetGroupedTaskMainShape(shp), TaskShapesThatArentTasks(iTaskShapesThatArentTasks))
                        Next
                        ' The task's stored ID is set to the actual Id of its group's main shape,
                        ' so later lookups by ID find the right shape.
                        UpdateTaskShapeID(shp, GetGroupedTaskMainShape(shp).Id)
                    Next
                Else
                    ' A single shape with this ID only needs fixing when its main shape's real Id
                    ' no longer matches the stored ID. This happens, for example, after a paste
                    ' gives the shape a new Id. Non-task shapes are left alone.
                    Dim shp As PowerPoint.Shape = SameIDShapes.First
                    If TaskShapeIsNotATask(shp) = False Then
                        If GetGroupedTaskMainShape(shp).Id <> GetTaskShapeID(GetGroupedTaskMainShape(shp)) Then
                            UpdateTaskShapeID(shp, GetGroupedTaskMainShape(shp).Id)
                        End If
                    End If
                End If
                PBar.IncrementProgressBar()
            Next

            ' Dependency links are left out of UpdateSpecificShapeID and are re-pointed here in
            ' one pass over the whole array.
            Dependencies.ReIDDependencyLinks(TaskShapeArray)

            PBar.CloseProgressBarForm()
        End If
    End Sub

    Private Shared Sub RemoveAllMilestoneCompleteTaskTypeErrors(ByVal taskShapes As PowerPoint.Shape())
        Try
            ' Shapes whose name still holds the combined "Milestone Complete/Milestone" type are
            ' reset to the plain "Milestone Complete" type. Any error stops the loop silently.
            Dim MSCompleteShapes As IEnumerable(Of PowerPoint.Shape) = taskShapes.Where(Function(shp) shp.Name.Contains("Milestone Complete/Milestone"))
            For Each shp As PowerPoint.Shape In MSCompleteShapes
                UpdateTaskShapeType(shp, "Milestone Complete")
            Next
        Catch ex As Exception

        End Try
    End Sub

    Private Shared Function TaskShapeIsNotATask(ByVal shp As PowerPoint.Shape) As Boolean
        ' The match is case-insensitive, unlike the exact comparison in UpdateSpecificShapeID.
        If TaskShapesThatArentTasks.Contains(GetTaskShapePrimaryType(shp), StringComparer.CurrentCultureIgnoreCase) Then
            Return True
        Else
            Return False
        End If
    End Function
    Private Shared Sub UpdateSpecificShapeID(ByVal query As IEnumerable(Of PowerPoint.Shape), ByVal mainShp As PowerPoint.Shape, ByVal lookupShapeType As String)
        Try
            ' Filters the same-ID shapes down to one companion type, compared case-sensitively.
            ' Only one of them is re-pointed, except for reference connectors, where every match
            ' is handled.
            Dim GroupedShapeIEnumerable As IEnumerable(Of PowerPoint.Shape) = query.Where(Function(shp) GetTaskShapePrimaryType(shp) = lookupShapeType)
            If GroupedShapeIEnumerable.Count > 0 Then
                Select Case lookupShapeType
                    Case "Reference Connector"
                        UpdateReferenceConnectorIDs(GroupedShapeIEnumerable, mainShp)
                    Case "Dependency Link"
                        'do nothing - will be handled by the function Dependencies.ReIDDependencyLinks
                    Case Else
                        ' When several companions of the same type share the ID, only the one
                        ' whose bottom edge is nearest the main shape's bottom takes its ID. The
                        ' others keep the old ID.
                        UpdateTaskShapeID(GetShapeClosestToMainTaskShape(GroupedShapeIEnumerable, mainShp), mainShp.Id)
                End Select
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Callers must pass a non-empty sequence, because First throws on an empty one. Ties keep the
    ''' earlier shape, since the comparison is strict.
    ''' </summary>
    Private Shared Function GetShapeClosestToMainTaskShape(ByVal shps As IEnumerable(Of PowerPoint.Shape), ByVal mainTaskShape As PowerPoint.Shape) As PowerPoint.Shape
        Dim ClosestShape As PowerPoint.Shape = shps.First
        For Each shp As PowerPoint.Shape In shps
            ' Example: main shape top 100 and height 20 give a bottom of 120. Candidates with
            ' bottoms 118 and 125 differ by 2 and 5, so the one at 118 is chosen.
            Dim MainTaskShapeBottom As Single = mainTaskShape.Top + mainTaskShape.Height
            If Math.Abs((shp.Top + shp.Height) - MainTaskShapeBottom) < Math.Abs((ClosestShape.Top + ClosestShape.Height) - MainTaskShapeBottom) Then
                ClosestShape = shp
            End If
        Next

        Return ClosestShape
    End Function
    Private Shared Sub UpdateReferenceConnectorIDs(ByVal shps As IEnumerable(Of PowerPoint.Shape), ByVal mainTaskShape As PowerPoint.Shape)
        If shps IsNot Nothing Then
            For Each shp As PowerPoint.Shape In shps
                Try
                    ' The connector is renamed from whichever end touches the main shape, and it
                    ' records the Id of the opposite end. If both ends touch the main shape, the
                    ' second rename wins.
                    If shp.ConnectorFormat.BeginConnectedShape Is mainTaskShape Then
                        ' Name layout: "BRASATEC Task Shape,<main Id>,Reference Connector,<Id of
                        ' the other end>".
                        shp.Name = "BRASATEC Task Shape," & mainTaskShape.Id & "," & "Reference Connector," & shp.ConnectorFormat.EndConnectedShape.Id
                    End If

                    If shp.ConnectorFormat.EndConnectedShape Is mainTaskShape Then
                        shp.Name = "BRASATEC Task Shape," & mainTaskShape.Id & "," & "Reference Connector," & shp.ConnectorFormat.BeginConnectedShape.Id
                    End If
                Catch ex As Exception
                    ' A connector whose end shapes cannot be read, for example one left
                    ' unattached, is deleted instead of renamed.
                    shp.Delete()
                    ReleaseComObject(shp)
                End Try
            Next
        End If
    End Sub

    ''' <summary>
    ''' Deletes all shapes that are "Microsoft Office Rectangles" in a slide
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Sub DeleteAllUngroupedShapes(ByVal Pres As PowerPoint.Presentation, ByVal SlideID As Integer)
        Dim TaskShapeArray As PowerPoint.Shape() = GetTaskShapeArray(Pres, SlideID)

        If Not TaskShapeArray Is Nothing Then
            For Each shp As PowerPoint.Shape In TaskShapeArray
                Dim shpStyle As String = GetTaskShapeStyle(shp)
                ' Only shapes whose style names one of these three markers are touched. All other
                ' task shapes are kept as they are.
                If shpStyle.Contains("msoShape") Or shpStyle.Contains("Chevron Clip") Or shpStyle.Contains("- Center") Then
                    ' "- Center" is checked first, so a style containing both "- Center" and
                    ' "msoShape" is retyped as Rectangle rather than deleted.
                    If shpStyle.Contains("- Center") Then
                        'usually issues from our own program are the ones with " - Center" in their name
                        '  and need to be set to Rectangle and increase in height?
                        UpdateTaskShapeType(shp, "Rectangle")
                    Else
                        shp.Delete()
                        ReleaseComObject(shp)
                    End If
                End If
            Next
        End If
    End Sub

    Public Shared Sub CleanTaskShapes(ByVal Pres As PowerPoint.Presentation, ByVal SlideID As Integer)
        ' Deletion runs before re-IDing, so removed shapes do not take part in the ID matching.
        ' Swimlanes are re-IDed last, after task IDs are settled.
        DeleteAllUngroupedShapes(Pres, SlideID)

        ReIDAllTaskShapesShapes(Pres, SlideID)

        Swimlane.ReIDAndGroupAllSwimLanes(Pres, SlideID)
    End Sub

    Public Shared Sub UnlinkSelectedTaskShapesFromMSProject()
        Dim shprange As PowerPoint.ShapeRange = GetOnlySelectedMainTaskShapeRange()
        If shprange IsNot Nothing Then
            ' Opens a single undo entry, so the whole unlink can be undone in one step.
            Globals.PresentationPro.PPTApp.StartNewUndoEntry()
            For Each shp In shprange
                UnlinkTaskShapeFromMSProject(shp)
            Next
            MsgBox("Task shapes have been unlinked from Microsoft Project.", MsgBoxStyle.Information, "Presentation Professional")
        Else
            MsgBox("No shapes have been selected.", MsgBoxStyle.Exclamation, "Presentation Professional")
        End If
    End Sub
    Public Shared Sub UnlinkTaskShapeFromMSProject(ByVal TaskShape As PowerPoint.Shape)
        ' The link is removed by blanking the alternative text on the shape and on every grouped
        ' item. Shapes that fail the task shape check are ignored.
        If ShapeIsSSITaskShape(TaskShape) Then
            TaskShape.AlternativeText = ""

            If TaskShape.HasGroupedItems = True Then
                For Each shp In TaskShape.GroupItems
                    shp.AlternativeText = ""
                Next
            End If

        End If
    End Sub

    Public Shared Sub ConvertSelectedTaskShapesToStartOrFinishMilestones(ByVal finish As Boolean)
        'create list of shapes
        Dim shapelist As List(Of PowerPoint.Shape) = GetSelectedMainTaskShapeList()
        'omit all Chevrons, Triangles, Reference Tasks, etc
        If shapelist.Any Then
            ' The work goes ahead if at least one selected shape is not a plain milestone. Shapes
            ' that are already start or finish milestones count as convertible.
            If shapelist.All(Function(s) IsTaskTypeAMilestoneType(s) And IsTaskTypeAStartOrFinishMilestone(s) = False) = False Then
                For Each shp In shapelist
                    ' Completed types (task, milestone, summary and the F/S milestone forms)
                    ' become completed start or finish milestones. Every other type becomes the
                    ' plain form.
                    If GetTaskShapeType(shp).ToLower = "task complete" Or
                        GetTaskShapeType(shp).ToLower = "milestone complete" Or
                        GetTaskShapeType(shp).ToLower = "summary complete" Or
                        GetTaskShapeType(shp).ToLower = "fmilestone complete" Or
                        GetTaskShapeType(shp).ToLower = "smilestone complete" Then
                        ConvertTaskShapeToStartOrFinishMilestone(shp, finish, True)
                    Else
                        ConvertTaskShapeToStartOrFinishMilestone(shp, finish, False)
                    End If

                Next

                ' Conversion can replace shapes, so reference connectors and dependency lines on
                ' the first shape's slide are reattached afterwards.
                ReconnectReferenceConnectors(shapelist.FirstOrDefault.Presentation, shapelist.FirstOrDefault.SlideID)
                Dependencies.ReconnectDependencyLines(shapelist.FirstOrDefault.Presentation, shapelist.FirstOrDefault.SlideID)
            Else
                MsgBox("All of the shapes you selected are already milestones.", MsgBoxStyle.Exclamation, "Presentation Professional")
            End If
        Else
            MsgBox("You did not select any shapes that can be converted into milestones.", MsgBoxStyle.Exclamation, "Presentation Professional")
        End If
    End Sub
    Public Shared Function ConvertTaskShapeToStartOrFinishMilestone(ByVal TaskShape As PowerPoint.Shape, ByVal finish As Boolean, ByVal Complete As Boolean) As PowerPoint.Shape
        If TaskShape IsNot Nothing Then

            ' Only task shapes that are real tasks and whose secondary type is not already
            ' "milestone" or "milestone complete" are converted. Any other shape is returned
            ' unchanged.
            If ShapeIsSSITaskShape(TaskShape) And TaskShapeIsNotATask(TaskShape) = False And Not (GetTaskShapeSecondaryType(TaskShape).ToLower() = "milestone" Or GetTaskShapeSecondaryType(TaskShape).ToLower() = "milestone complete") Then

                ' The timeline is looked up before the shape is replaced, and is used at the end
                ' to reposition the new milestone.
                Dim taskTimeline As Timeline = Timeline.ReturnTimelineObject(TaskShape.Presentation, TaskShape.SlideID)

                Dim TaskShapeMilestoneType As String
                If finish Then
                    Dim Finishdate As Date = GetTaskShapeFinish(TaskShape)
                    If Complete = False Then
                        TaskShapeMilestoneType = "FMilestone"
                    Else
                        TaskShapeMilestoneType = "FMilestone Complete"
                    End If
                Else
                    Dim Startdate As Date = GetTaskShapeStart(TaskShape)
                    If Complete = False Then
                        TaskShapeMilestoneType = "SMilestone"
                    Else
                        TaskShapeMilestoneType = "SMilestone Complete"
                    End If
                End If

                'save text box style props of old shape
                Dim txProps As New TextProperties(TaskShape, 0)

                'try to find style from legend
                Dim styleShape As PowerPoint.Shape
                ' The legend entry for the task's own primary type is preferred. If it is missing,
                ' or its style is not a milestone style, the generic milestone legend entry is
                ' used instead.
                styleShape = Legend.ReturnLegendShape(TaskShape.Presentation, TaskShape.SlideID, GetTaskShapePrimaryType(TaskShape))
                If styleShape IsNot Nothing Then
                    If Not ShapeStyles.ShapeStyleIsMilestoneShape(styleShape) Then
                        ' Substring(1) drops the leading F or S. For example, "FMilestone
                        ' Complete" becomes "Milestone Complete".
                        styleShape = Legend.ReturnLegendShape(TaskShape.Presentation, TaskShape.SlideID, TaskShapeMilestoneType.Substring(1))
                    End If
                Else
                    styleShape = Legend.ReturnLegendShape(TaskShape.Presentation, TaskShape.SlideID, TaskShapeMilestoneType.Substring(1))
                End If

                Dim newShpStyle As String
                If styleShape IsNot Nothing Then
                    newShpStyle = Legend.GetLegendShapeStyle(styleShape)
                    ' The conversion may return a different shape object, so TaskShape is
                    ' reassigned. Every later step works on the returned shape.
                    TaskShape = ShapeStyles.ConvertShapeToMilestoneShape(TaskShape, newShpStyle)
                Else
                    TaskShape = ShapeStyles.ConvertShapeToMilestoneShape(TaskShape, "")
                End If

                ' Setting the width equal to the height makes the milestone square.
                TaskShape.Width = TaskShape.Height
                UpdateTaskShapeStyle(TaskShape, ShapeStyles.GetShapeType(TaskShape))

                'return text box style to old shape
                txProps.SetTextProperties(TaskShape)

                ' The type is read after the shape conversion, so it reflects what
                ' ConvertShapeToMilestoneShape left on the shape.
                Dim oldTaskType As String = GetTaskShapeType(TaskShape)
                'add title header to new milestone
                If oldTaskType.Contains("/") Or IsTaskTypeATaskOrSummaryType(oldTaskType) = False And IsTaskTypeAStartOrFinishMilestone(oldTaskType) = False Then
                    ' Left keeps 10 characters (the length of "FMilestone"), so the Complete
                    ' suffix is dropped. For example, primary type "Phase" gives
                    ' "Phase/SMilestone".
                    UpdateTaskType(TaskShape, GetTaskShapePrimaryType(TaskShape) & "/" & Left(TaskShapeMilestoneType, "FMilestone".Length))
                Else
                    UpdateTaskType(TaskShape, TaskShapeMilestoneType)
                End If

                ' This must follow UpdateTaskType, because that function only converts references
                ' when the main shape is already typed as a start or finish milestone.
                Dim refShapeList As List(Of PowerPoint.Shape) = ConvertReferenceTasksToReferenceMilestones(TaskShape)

                'delete all progress bars from the milestone
                Try
                    ' A milestone has no progress bar. A missing bar, or a failed delete, is
                    ' ignored.
                    ProgressBar.GetTaskProgressBarShape(TaskShape)?.Delete()
                Catch ex As Exception

                End Try

                If taskTimeline IsNot Nothing Then
                    AdjustTaskToTimeline(taskTimeline, TaskShape)
                    ' The new reference milestones are aligned to the same timeline as the main
                    ' shape.
                    refShapeList.ForEach(Sub(refT) AdjustTaskToTimeline(taskTimeline, refT))
                End If


            End If

        End If
        Return TaskShape
    End Function
    Private Shared Function ConvertReferenceTasksToReferenceMilestones(ByVal MainShape As PowerPoint.Shape) As List(Of PowerPoint.Shape)
        Dim newRefShapes As New List(Of PowerPoint.Shape)
        If MainShape IsNot Nothing Then
            Dim refShapes As List(Of PowerPoint.Shape)
            Try
                ' If the reference shapes cannot be read, the conversion proceeds with an empty
                ' list and returns no new shapes.
                refShapes = GetTaskReferenceShapes(MainShape).ToList
            Catch ex As Exception
                refShapes = New List(Of PowerPoint.Shape)
                'do nothing
            End Try

            If refShapes.Any AndAlso IsTaskTypeAStartOrFinishMilestone(MainShape) Then
                For Each refShp In refShapes
                    ' Only reference shapes whose type contains "Task" are replaced. Other
                    ' reference shapes stay as they are.
                    If GetTaskShapeType(refShp).Contains("Task") Then
                        Dim relevantDate As Date
                        ' An S milestone takes the reference task's start date. Any other
                        ' milestone takes its finish date.
                        If GetTaskShapeType(MainShape).Contains("SMilestone") Then
                            relevantDate = GetTaskShapeStart(refShp)
                        Else
                            relevantDate = GetTaskShapeFinish(refShp)
                        End If
                        Dim newRefShape As PowerPoint.Shape
                        If GetTaskShapeType(refShp).Contains("Baseline") Then
                            Dim refMSDefaults As RefMilestoneDefaultSettings = Globals.PresentationPro.Defaults.ReferenceMilestoneDefaults(TaskReferenceType.Baseline)
                            ' The new reference milestone reuses the old reference text and takes
                            ' its alignment, size, styles and connecting-line setting from the
                            ' baseline defaults.
                            newRefShape = CreateReferenceMilestone(MainShape, TaskReferenceType.Baseline, relevantDate, refShp.TextFrame.TextRange.Text, refMSDefaults.TextAlignment,
                                                                refMSDefaults.RelativeSize, refMSDefaults.DefaultShapeStyles, -1, refMSDefaults.AddConnectingLine)
                            refMSDefaults = Nothing
                            If GetTaskShapeType(MainShape).Contains("SMilestone") Then
                                ' The alternative text records which MS Project date field the
                                ' milestone mirrors.
                                newRefShape.AlternativeText = "MSP DF:BaselineStart"
                            Else
                                newRefShape.AlternativeText = "MSP DF:BaselineFinish"
                            End If
                        Else
                            Dim refMSDefaults As RefMilestoneDefaultSettings = Globals.PresentationPro.Defaults.ReferenceMilestoneDefaults(TaskReferenceType.Other)
                            newRefShape = CreateReferenceMilestone(MainShape, TaskReferenceType.Other, relevantDate, refShp.TextFrame.TextRange.Text, refMSDefaults.TextAlignment,
                                                                refMSDefaults.RelativeSize, refMSDefaults.DefaultShapeStyles, -1, refMSDefaults.AddConnectingLine)
                            refMSDefaults = Nothing
                            If GetTaskShapeType(MainShape).Contains("SMilestone") Then
                                ' For non-baseline references, the MS Project field name is copied
                                ' from the old reference shape.
                                newRefShape.AlternativeText = "MSP DF:" & GetRefTaskShapeMSPStartField(refShp)
                            Else
                                newRefShape.AlternativeText = "MSP DF:" & GetRefTaskShapeMSPFinishField(refShp)
                            End If
                        End If
                        newRefShapes.Add(newRefShape)
                        ' The old reference task is deleted only after its replacement has been
                        ' created.
                        refShp.Delete()
                    End If
                Next
            End If
        End If

        Return newRefShapes
    End Function
    Public Shared Sub ConvertSelectedMilestoneShapesTasksOrSummaries(Optional ByVal ConvertToTask As Boolean = True)
        'create list of shapes
        Dim shapelist As List(Of PowerPoint.Shape) = GetSelectedMainTaskShapeList()
        'omit all Chevrons, Triangles, Reference Tasks, etc
        If shapelist.Any Then
            ' The conversion proceeds if at least one selected shape is a milestone. Every
            ' selected shape is then passed to ConvertMilestoneToTaskOrSummary.
            If shapelist.All(Function(s) IsTaskTypeAMilestoneType(s) = False) = False Then
                shapelist.ToList.ForEach(Sub(shp) ConvertMilestoneToTaskOrSummary(shp, ConvertToTask))

                ' Only dependency lines are reconnected here. Reference connectors are not
                ' reattached on this path.
                Dependencies.ReconnectDependencyLines(shapelist.FirstOrDefault.Presentation, shapelist.FirstOrDefault.SlideID)

                ' This is only a notice: when converting to tasks, any shape linked to more than
                ' one MS Project item is reported as having become a summary.
                If shapelist.Any(Function(s) GetTaskShapeMSPReferenceUIDs(s).Length > 1) And ConvertToTask = True Then
                    MsgBox("Shapes linked to more than 1 item from MS Project will be converted to summaries.", MsgBoxStyle.Information, "Presentation Professional")
                End If
            Else
                MsgBox("All of the shapes you selected are already tasks or summaries.", MsgBoxStyle.Exclamation, "Presentation Professional")
            End If
        Else
            MsgBox("You did not select any shapes that can be converted into tasks or summaries.", MsgBoxStyle.Exclamation, "Presentation Professional")
        End If
    End Sub


End Class

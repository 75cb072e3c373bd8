' Fits the task shapes on a PowerPoint slide to a timeline and gathers task shapes from a slide or
' from the selection. CheckTimelineAndAdjustShapes gets or builds a timeline and hands it to
' UpdateAllTaskShapesToTimeline. That method removes chevron clip pieces, places each task through
' AdjustTaskToTimeline, reattaches milestone reference connectors, then resets swimlanes and
' stacking order. Shapes are recognized by substrings of their names, and connector names carry
' comma-separated fields. The collector functions gather matching names with ReDim Preserve and
' resolve them through Shapes.Range.
Imports System.Linq
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop.PowerPoint

Partial Public Class Task

    ''' <summary>
    ''' Reattaches each connector between a milestone task shape and its reference shapes, so the
    ''' connectors follow shapes that have just been moved; UpdateAllTaskShapesToTimeline calls it
    ''' only after every task has been positioned.
    ''' </summary>
    Public Shared Sub ReconnectReferenceConnectors(pres As Presentation, slideID As Integer)
        Dim shplist As List(Of Shape) = pres.Slides.FindBySlideID(slideID).Shapes.ToList
        ' Keeps task shapes whose type is a milestone type but which are not themselves reference
        ' shapes; the non-short-circuit And evaluates all three predicates for every shape.
        Dim milestoneShapes As IEnumerable(Of Shape) = shplist.Where(Function(shp) ShapeIsSSITaskShape(shp) And (IsTaskTypeAMilestoneType(shp) And Not ShapeIsSSIReferenceShape(shp)))
        If milestoneShapes.Any Then
            For Each taskShp As Shape In milestoneShapes
                Dim taskRefShapes() As Shape = GetTaskReferenceShapes(taskShp)
                If taskRefShapes IsNot Nothing Then
                    ' Connector shapes are dropped here, so connection indices are handed out only
                    ' to the shapes being linked.
                    taskRefShapes = taskRefShapes.Where(Function(shp) GetTaskShapeType(shp) <> "Reference Connector").Select(Function(shp) shp).ToArray
                    ' Sorting bottom to top ties the connection index to vertical position, so the
                    ' chosen connection sites follow the shapes' layout rather than their slide
                    ' order.
                    taskRefShapes = ArrayUtilities.SortShapeArrayBottomToTop(taskRefShapes)
                    Dim i As Integer = 1
                    For Each refShape As Shape In taskRefShapes
                        ' The slide's shape list is read again for each reference shape, and only
                        ' the first connector whose task ID matches GetReferenceConnectorRefMSID
                        ' of that shape is used.
                        Dim connectorShapes As IEnumerable(Of Shape) = pres.Slides.FindBySlideID(slideID).Shapes.ToList.Where(Function(shp As Shape) GetTaskShapeID(shp) = GetReferenceConnectorRefMSID(refShape))
                        If connectorShapes.Any Then
                            Dim connectorShape As Shape = connectorShapes.First
                            Dim connectionIndex As Integer = i
                            If taskRefShapes.Length > 2 Then
                                ' With more than two reference shapes, the second and third
                                ' connection indices are swapped; with two or fewer,
                                ' connectionIndex is just the position. For example, three shapes
                                ' get 1, 3, 2 and four get 1, 3, 2, 4.
                                If i = 2 Then connectionIndex = 3
                                If i = 3 Then connectionIndex = 2
                            End If
                            ' The connector begins on the reference shape and ends on the
                            ' milestone; each end's site comes from
                            ' GetReferenceConnectorConnectionSite with the two shapes given in the
                            ' opposite order.
                            connectorShape.ConnectorFormat.BeginConnect(refShape, GetReferenceConnectorConnectionSite(refShape, taskShp, connectionIndex))
                            connectorShape.ConnectorFormat.EndConnect(taskShp, GetReferenceConnectorConnectionSite(taskShp, refShape, connectionIndex))
                            ' i only advances when a connector was found, so connectionIndex counts
                            ' connected shapes rather than array positions.
                            i += 1
                        End If
                    Next
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Reads the fourth comma-separated field of a reference connector's name as an integer, so a
    ''' name "a,b,c,42" gives 42. A name without "reference connector" returns nothing, so the
    ''' result is 0. CInt or the index throws when that field is missing or not numeric.
    ''' </summary>
    Public Shared Function GetReferenceConnectorRefMSID(shp As Shape) As Integer
        If shp.Name.ToLower.Contains("reference connector") Then
            Return CInt(Split(shp.Name, ",")(3))
        End If
    End Function

    ''' <summary>
    ''' Places one task against the timeline. Bars take their left from the start date and their
    ''' width from the start-to-finish span. Milestones are made square and set at a single date.
    ''' Gantt lines and gantt text are laid out from the timeline margins. Progress bars, reference
    ''' connectors and dependency links passed in directly are left untouched.
    ''' </summary>
    Public Shared Sub AdjustTaskToTimeline(ExistingTimeline As Timeline, TaskShape As Shape)
        Dim TaskGroupedMainShape As Shape = GetGroupedTaskMainShape(TaskShape)
        Dim TextProperties As TextProperties
        Dim taskProgressBarShape As Shape = Nothing
        If Not TaskShape.Name.ToLower.Contains("gantt line") And Not TaskShape.Name.ToLower.Contains("gantt text") And Not TaskShape.Name.ToLower.Contains("progress bar") And
            Not TaskShape.Name.ToLower.Contains("reference connector") And Not TaskShape.Name.ToLower.Contains("dependency link") Then
            ' Text formatting is captured before any geometry change and reapplied near the end,
            ' so resizing and clipping do not lose it.
            TextProperties = New TextProperties(TaskShape, 0)
            If Not IsTaskTypeAMilestoneType(TaskShape) Then
                Try
                    ' When GetTaskLeft throws, the bar starts at 0; when GetTaskWidth throws, the
                    ' bar spans the whole slide width.
                    TaskGroupedMainShape.Left = GetTaskLeft(ExistingTimeline, GetTaskShapeStart(TaskGroupedMainShape))
                Catch ex As Exception
                    'Task isn't on the timeline
                    TaskGroupedMainShape.Left = 0
                End Try
                Try
                    TaskGroupedMainShape.Width = GetTaskWidth(ExistingTimeline, GetTaskShapeStart(TaskGroupedMainShape), GetTaskShapeFinish(TaskGroupedMainShape))
                Catch ex As Exception
                    TaskGroupedMainShape.Width = ExistingTimeline.Presentation.PageSetup.SlideWidth
                End Try
                ' A milestone-style shape whose start equals its finish would get a tiny width, so
                ' it is made square instead.
                If ShapeStyles.ShapeStyleIsMilestoneShape(GetTaskShapeStyle(TaskGroupedMainShape)) Then
                    If GetTaskShapeStart(TaskGroupedMainShape) = GetTaskShapeFinish(TaskGroupedMainShape) Then
                        TaskGroupedMainShape.Width = TaskGroupedMainShape.Height
                    End If
                End If
            Else
                Try
                    Dim milestoneDate As Date
                    ' Milestones whose secondary type contains "fmilestone" sit on their finish
                    ' date; all others sit on their start date.
                    If GetTaskShapeSecondaryType(TaskGroupedMainShape).ToLower.Contains("fmilestone") Then
                        milestoneDate = GetTaskShapeFinish(TaskGroupedMainShape)
                    Else
                        milestoneDate = GetTaskShapeStart(TaskGroupedMainShape)
                    End If
                    TaskGroupedMainShape.Width = TaskGroupedMainShape.Height
                    TaskGroupedMainShape.Left = GetTaskLeft(ExistingTimeline, milestoneDate)
                    ' In monthly or coarser formats the shape moves right by the width of its
                    ' one-date span, then left by half its own width. For example, left 100, span
                    ' width 4 and shape width 10 give 100 + 4 − 5 = 99.
                    If Timeline.IsTimelineFormatMonthlyOrGreater(ExistingTimeline) Then
                        TaskGroupedMainShape.Left = TaskGroupedMainShape.Left + GetTaskWidth(ExistingTimeline, milestoneDate, milestoneDate)
                        TaskGroupedMainShape.Left = TaskGroupedMainShape.Left - TaskGroupedMainShape.Width / 2
                    End If
                Catch ex As Exception
                    TaskGroupedMainShape.Left = 0
                End Try
            End If
            ' And binds tighter than Or, so this reads as (straddles the timeline start) Or
            ' (straddles the finish), then And not a milestone. For example, with a timeline
            ' starting at day 10, a task running from day 5 to day 15 is clipped; a task that ends
            ' before day 10 is not.
            If (GetTaskShapeStart(TaskGroupedMainShape) < ExistingTimeline.Start And GetTaskShapeFinish(TaskGroupedMainShape) > ExistingTimeline.Start Or
                    GetTaskShapeFinish(TaskGroupedMainShape) > ExistingTimeline.Finish And GetTaskShapeStart(TaskGroupedMainShape) < ExistingTimeline.Finish) And
                    Not GetTaskShapePrimaryType(TaskGroupedMainShape).ToLower.Contains("milestone") Then
                If TaskShape.Name.ToLower.Contains("w/bar") Then ResetOuterShapesLeftPostions(TaskShape)
                ' ClipTask returns a shape, and the steps below work on that returned shape.
                TaskShape = ClipTask(ExistingTimeline, TaskShape)
            End If
            ' Reference task types skip the progress bar lookup, so taskProgressBarShape stays
            ' Nothing and the whole bar block is bypassed.
            If Not ReferenceTaskTypes.Contains(GetTaskShapePrimaryType(TaskShape), StringComparer.CurrentCultureIgnoreCase) Then
                taskProgressBarShape = ProgressBar.GetTaskProgressBarShape(TaskShape)
            End If
            If TaskShape.Name.ToLower.Contains("w/bar") Then ResetOuterShapesLeftPostions(TaskShape)
            If Not taskProgressBarShape Is Nothing Then
                ' The bar's text alignment is saved before its width, position and possible cut
                ' change, then restored afterwards.
                Dim alignment As String = TextTools.GetShapeTextAlignment(taskProgressBarShape)
                ' Bar width comes from the task shape and the bar's percent complete. The bar is
                ' aligned to the main shape's left and brought to the front so the task does not
                ' cover it.
                taskProgressBarShape.Width = ProgressBar.GetProgressBarWidth(TaskShape, ProgressBar.GetProgressBarPctComplete(taskProgressBarShape))
                taskProgressBarShape.Left = TaskGroupedMainShape.Left
                If TaskShape.Name.ToLower.Contains("w/bar") Then taskProgressBarShape = ProgressBar.CutProgressBarShape(TaskShape, taskProgressBarShape)
                TextTools.SetTextAlignment(alignment, taskProgressBarShape)
                taskProgressBarShape.ZOrder(MsoZOrderCmd.msoBringToFront)
            End If
            TextProperties.SetTextProperties(TaskShape)
        Else
            If TaskShape.Name.ToLower.Contains("gantt line") Then
                TaskShape.Left = GanttFormatter.GetGanttLineLeft(ExistingTimeline)
                ' The gantt line runs from GetGanttLineLeft to the slide width minus the right
                ' margin. With a slide width of 960, a right margin of 20 and a left of 30, the
                ' width is 910.
                TaskShape.Width = ExistingTimeline.Presentation.PageSetup.SlideWidth - ExistingTimeline.RightMargin - TaskShape.Left
            ElseIf TaskShape.Name.ToLower.Contains("gantt text") Then
                TaskShape.Left = GanttFormatter.GetGanttLineLeft(ExistingTimeline)
                ' Gantt text fills the space from the gantt line's left up to the timeline's left
                ' margin, with left-aligned text.
                TaskShape.Width = ExistingTimeline.LeftMargin - TaskShape.Left
                TaskShape.TextFrame.TextRange.ParagraphFormat.Alignment = PpParagraphAlignment.ppAlignLeft
            End If
        End If
    End Sub

    ''' <summary>
    ''' Removes every group item named "chevron clip" from each task shape on the slide. The full
    ''' pass over the slide runs twice.
    ''' </summary>
    Public Shared Sub RemoveAllChevrons(Pres As Presentation, SlideID As Integer)
        For i As Integer = 0 To 1
            Dim taskMainShape As Shape
            For Each taskMainShape In Pres.Slides.FindBySlideID(SlideID).Shapes
                If taskMainShape.Name.ToLower.Contains("brasatec task shape") Then
                    ' For chevron shapes, the display dates are written into the shape name from
                    ' the grouped main shape before the clip pieces are deleted.
                    If taskMainShape.Name.ToLower.Contains("chevron") Then SetDisplayDatesInShapeName(taskMainShape, GetGroupedTaskMainShape(taskMainShape))
                    ' Task shapes that are not groups throw on GroupItems and are left as they
                    ' are.
                    Try
                        For intshp As Integer = 1 To taskMainShape.GroupItems.Count
                            If taskMainShape.GroupItems(intshp).Name.ToLower.Contains("chevron clip") Then
                                taskMainShape.GroupItems(intshp).Delete()
                                ReleaseComObject(taskMainShape.GroupItems(intshp))
                            End If
                        Next
                    Catch ex As Exception
                        'Not Grouped
                    End Try
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Removes "chevron clip" items from a single grouped task, but only when its name contains
    ''' "chevron"; any exception, including one from an ungrouped shape, is swallowed.
    ''' </summary>
    Public Shared Sub RemoveSingleTaskChevrons(GroupedTask As Shape)
        Try
            If GroupedTask.Name.ToLower.Contains("chevron") Then
                For intshp As Integer = 1 To GroupedTask.GroupItems.Count
                    If GroupedTask.GroupItems(intshp).Name.ToLower.Contains("chevron clip") Then
                        GroupedTask.GroupItems(intshp).Delete()
                        ReleaseComObject(GroupedTask.GroupItems(intshp))
                    End If
                Next
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' If the slide already has a timeline, the timeline returned after the timescale check against
    ''' MinStart and MaxFinish is used. Otherwise a suggested timeline is built, drawn on the slide
    ''' and swimlanes are sent behind it. Either way, all tasks are then aligned to it.
    ''' </summary>
    Public Shared Sub CheckTimelineAndAdjustShapes(Pres As Presentation, SlideID As Integer, MinStart As Date, MaxFinish As Date)
        Dim ExistingTimeline As Timeline = Timeline.ReturnTimelineObject(Pres, SlideID)
        If Not ExistingTimeline Is Nothing Then
            ExistingTimeline = Timeline.AskToUpdateExistingTimelineTimescaleAndReturnNewTimeline(ExistingTimeline, MinStart, MaxFinish)
        Else
            ' A new timeline is built on the given presentation and slide, and swimlanes are then
            ' pushed behind it.
            ExistingTimeline = Timeline.ReturnSuggestedTimeline(Pres, SlideID, MinStart, MaxFinish)
            ExistingTimeline.CreateTimeline(Pres, SlideID)
            Swimlane.SendSwimlanesToBack(ExistingTimeline.Presentation, ExistingTimeline.SlideID)
        End If
        UpdateAllTaskShapesToTimeline(ExistingTimeline)
    End Sub

    Public Shared Sub UpdateAllTaskShapesToTimeline(ExistingTimeline As Timeline)
        ' Clip answers and _applyClipToAll are reset so choices from an earlier run do not carry
        ' into this one.
        ResetClipAnswers()
        _applyClipToAll = False
        ' Chevron clip pieces are removed before any task is measured or moved.
        RemoveAllChevrons(ExistingTimeline.Presentation, ExistingTimeline.SlideID)
        Dim TaskShapes As ShapeRange
        TaskShapes = GetTaskShapeRange(ExistingTimeline.Presentation, ExistingTimeline.SlideID)
        If Not TaskShapes Is Nothing Then
            Dim ProgressBarIncrementer As New ProgressBarIncrementer(TaskShapes.Count)
            ProgressBarIncrementer.ShowProgressBarForm("Aligning shapes to timeline...")
            Dim shape As Shape
            ' A failure on one shape only releases that shape's COM reference; the loop continues
            ' and the progress bar still advances once per shape.
            For Each shape In TaskShapes
                Try
                    If shape.Name.ToLower.Contains("brasatec task shape") Then
                        AdjustTaskToTimeline(ExistingTimeline, shape)
                    End If
                Catch ex1 As Exception
                    ReleaseComObject(shape)
                End Try
                ProgressBarIncrementer.IncrementProgressBar()
            Next
            ' These steps run after every task has moved: connectors are reattached to the new
            ' positions, swimlanes are reset, and then SendEverythingToBack runs.
            ReconnectReferenceConnectors(ExistingTimeline.Presentation, ExistingTimeline.SlideID)
            Swimlane.ResetSwimlanes(ExistingTimeline.Presentation, ExistingTimeline.SlideID)
            SendEverythingToBack(ExistingTimeline.Presentation, ExistingTimeline.SlideID)
            ProgressBarIncrementer.CloseProgressBarForm()
        End If
    End Sub

    ''' <summary>
    ''' Collects the names of all task shapes on the slide and resolves them in one Shapes.Range
    ''' call; any exception from that call yields Nothing.
    ''' </summary>
    Public Shared Function GetTaskShapeRange(pres As Presentation, slideID As Integer) As ShapeRange
        Dim TasksShapesArray() As String = Nothing
        Dim i As Integer = 0
        Dim shape As Shape

        'Select all shapes...
        For Each shape In pres.Slides.FindBySlideID(slideID).Shapes
            'If the shape is a Task Shape, add it to the Task Shape Array to be selected.
            If shape.Name.ToLower.Contains("brasatec task shape") Then
                ReDim Preserve TasksShapesArray(i)
                TasksShapesArray(i) = shape.Name
                i = i + 1
            End If
        Next shape

        Try
            'Return all selected shapes
            GetTaskShapeRange = pres.Slides.FindBySlideID(slideID).Shapes.Range(TasksShapesArray)
        Catch ex As Exception
            GetTaskShapeRange = Nothing
        End Try

    End Function

    Public Shared Function GetSpecificTaskShapeRange(pres As Presentation, slideID As Integer, TaskShapeType As String) As ShapeRange
        Dim TasksShapesArray() As String = Nothing
        Dim i As Integer = 0
        Dim shape As Shape

        'Select all shapes...
        For Each shape In pres.Slides.FindBySlideID(slideID).Shapes
            'If the shape is a Task Shape of the given type, add it to the Task Shape Array to be selected.
            If shape.Name.ToLower.Contains("brasatec task shape") Then
                ' The secondary type must equal TaskShapeType case-insensitively; a substring
                ' match is not enough.
                If GetTaskShapeSecondaryType(shape).ToLower = TaskShapeType.ToLower Then
                    ReDim Preserve TasksShapesArray(i)
                    TasksShapesArray(i) = shape.Name
                    i = i + 1
                End If
            End If
        Next shape

        Try
            'Return all selected shapes
            GetSpecificTaskShapeRange = pres.Slides.FindBySlideID(slideID).Shapes.Range(TasksShapesArray)
        Catch ex As Exception
            GetSpecificTaskShapeRange = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Returns the task Shape objects themselves rather than their names, or Nothing when the slide
    ''' has no task shapes.
    ''' </summary>
    Public Shared Function GetTaskShapeArray(pres As Presentation, slideID As Integer) As Shape()
        Dim shapearr() As Shape = Nothing
        Dim i As Integer = 0
        For Each shape As Shape In pres.Slides.FindBySlideID(slideID).Shapes
            If shape.Name.ToLower.Contains("brasatec task shape") Then
                ReDim Preserve shapearr(i)
                shapearr(i) = shape
                i = i + 1
            End If
        Next
        GetTaskShapeArray = shapearr
    End Function

    ''' <summary>
    ''' Leaves out task shapes whose primary type is in TaskShapesThatCantHaveLegends. With no Try
    ''' block here, an exception from Shapes.Range reaches the caller.
    ''' </summary>
    Public Shared Function GetShapeRangeThatCanHaveLegends(pres As Presentation, slideID As Integer) As ShapeRange
        Dim shapearr() As String = Nothing
        Dim i As Integer = 0
        For Each shape As Shape In pres.Slides.FindBySlideID(slideID).Shapes
            If shape.Name.ToLower.Contains("brasatec task shape") Then
                If Not TaskShapesThatCantHaveLegends.Contains(GetTaskShapePrimaryType(shape), StringComparer.CurrentCultureIgnoreCase) Then
                    ReDim Preserve shapearr(i)
                    shapearr(i) = shape.Name
                    i = i + 1
                End If
            End If
        Next
        GetShapeRangeThatCanHaveLegends = pres.Slides.FindBySlideID(slideID).Shapes.Range(shapearr)
    End Function

    ''' <summary>
    ''' Filters the current selection down to task shapes for which TaskShapeIsNotATask is false,
    ''' then looks them up by name on the active slide. It returns Nothing only when there is no
    ''' selection.
    ''' </summary>
    Public Shared Function GetOnlySelectedMainTaskShapeRange() As ShapeRange
        Dim TasksShapesArray() As String = Nothing
        Dim i As Integer = 0
        Dim shape As Shape
        Dim pres As Presentation = PPTUtilities.GetActivePpt
        Dim slideID As Integer = PPTUtilities.GetActiveSlideID

        Dim shapeRange As ShapeRange
        shapeRange = ShapeUtilities.GetSelectedShapes

        If Not shapeRange Is Nothing Then
            For Each shape In shapeRange
                'If the shape is a Task Shape add it to the shape range array.
                If shape.Name.ToLower.Contains("brasatec task shape") Then
                    If Not TaskShapeIsNotATask(shape) Then
                        ReDim Preserve TasksShapesArray(i)
                        TasksShapesArray(i) = shape.Name
                        i = i + 1
                    End If
                End If
            Next
            'Return all selected shapes
            GetOnlySelectedMainTaskShapeRange = pres.Slides.FindBySlideID(slideID).Shapes.Range(TasksShapesArray)
        Else
            GetOnlySelectedMainTaskShapeRange = Nothing
        End If


    End Function

    ''' <summary>
    ''' Applies the same task filter to the whole slide and returns the shapes, or Nothing when none
    ''' match.
    ''' </summary>
    Public Shared Function GetOnlyMainTaskShapeArray(pres As Presentation, slideID As Integer) As Shape()
        Dim shape As Shape
        Dim shapearr() As Shape = Nothing
        Dim i As Integer = 0
        For Each shape In pres.Slides.FindBySlideID(slideID).Shapes
            If shape.Name.ToLower.Contains("brasatec task shape") Then
                If Not TaskShapeIsNotATask(shape) Then
                    ReDim Preserve shapearr(i)
                    shapearr(i) = shape
                    i = i + 1
                End If
            End If
        Next
        GetOnlyMainTaskShapeArray = shapearr
    End Function

    ''' <summary>
    ''' List version of GetOnlyMainTaskShapeArray: it returns an empty list rather than Nothing when
    ''' the slide has no shapes.
    ''' </summary>
    Public Shared Function GetOnlyMainTaskShapeList(pres As Presentation, slideID As Integer) As List(Of Shape)
        Dim slist As New List(Of Shape)
        slist = pres.Slides.FindBySlideID(slideID).Shapes.ToList
        If slist.Count > 0 Then
            Return slist.Where(Function(shp) ShapeIsSSITaskShape(shp) And Not TaskShapeIsNotATask(shp)).Select(Function(shp) shp).ToList
        Else
            Return slist
        End If
    End Function


    ''' <summary>
    ''' Filters the selected shapes with the same task test; when the selection list is Nothing, an
    ''' empty list is returned.
    ''' </summary>
    Public Shared Function GetSelectedMainTaskShapeList() As List(Of Shape)
        Dim slist As List(Of Shape) = ShapeUtilities.GetSelectedShapes.ToList
        If Not slist Is Nothing Then
            If slist.Count > 0 Then
                slist = slist.Where(Function(shp) ShapeIsSSITaskShape(shp) And Not TaskShapeIsNotATask(shp)).Select(Function(shp) shp).ToList
            End If
        Else
            slist = New List(Of Shape)
        End If
        Return slist
    End Function

    ''' <summary>
    ''' Returns True only when GetGanttTaskTextBox finds a text box for the task; an exception
    ''' counts as False.
    ''' </summary>
    Public Shared Function TaskIsFormattedGantt(TaskShape As Shape) As Boolean
        Dim pres As Presentation = ShapeUtilities.GetShapePresentation(TaskShape)
        Dim slideID As Integer = ShapeUtilities.GetShapeSlideID(TaskShape)
        Dim MSProjectTaskID As String = GetTaskShapeID(TaskShape)

        TaskIsFormattedGantt = False

        Try
            If GetGanttTaskTextBox(TaskShape) IsNot Nothing Then
                TaskIsFormattedGantt = True
            Else
                TaskIsFormattedGantt = False
            End If
        Catch ex As Exception
            TaskIsFormattedGantt = False
        End Try
    End Function

    ''' <summary>
    ''' Returns the gap to the nearest real task shape whose top lies strictly below this shape's
    ''' bottom edge, or 18 when there is none. distanceBetweenShapes holds the smallest such top
    ''' found so far, starting at 10000. For example, with top 100 and height 20 (bottom 120) and
    ''' tops of 150 and 135 below, 135 wins and the result is 15.
    ''' </summary>
    Public Shared Function GetBottomSpacing(TaskShape As Shape) As Double
        Dim BottomSpacing As Double = 0
        Dim distanceBetweenShapes As Double = 10000

        For Each shape As Shape In ShapeUtilities.GetShapePresentation(TaskShape).Slides.FindBySlideID(ShapeUtilities.GetShapeSlideID(TaskShape)).Shapes
            If shape.Name.ToLower.Contains("brasatec task shape") Then
                If Not TaskShapeIsNotATask(shape) Then
                    If shape.Top > TaskShape.Top + TaskShape.Height AndAlso shape.Top < distanceBetweenShapes Then
                        distanceBetweenShapes = shape.Top
                        BottomSpacing = shape.Top - (TaskShape.Top + TaskShape.Height)
                    End If
                End If
            End If
        Next

        ' Because only tops strictly below the bottom edge count, a result of 0 means no shape was
        ' found.
        If BottomSpacing = 0 Then
            BottomSpacing = 18
        End If

        Return BottomSpacing
    End Function

End Class

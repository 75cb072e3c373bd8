' Lays out task shapes on a PowerPoint timeline slide in horizontal planes and keeps each task's
' companion shapes with it: reference shapes, progress bar, Gantt text box and line, and reference
' connectors. GetTaskPlanes groups eligible task shapes into planes, with one plane per distinct
' plane number and a separate plane for each shape whose number is -1. Both the even-spacing pass
' and the reordering pass start from that grouping, move shapes through SpaceShapeOnTimelines or
' MoveTaskShape, and finish with ReconnectReferenceConnectors once every shape has moved. Task
' shapes are mostly recognised by "brasatec task shape" in their name. Other routines pick styles
' for new shapes, rename reference shapes to newer types, update reference dates and delete a
' task's companion shapes.
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Tools.Ribbon
Imports Microsoft.VisualStudio.Tools.Applications.Runtime
Imports MileVo.Globals
Imports CyraVik
Imports System.Linq


Partial Public Class Task


    ''' <summary>
    ''' The slide is found from the milestone's own presentation and slide ID, so the search works
    ''' on any slide. The query is deferred and only runs at Any and First, which both sit inside
    ''' the Try, so an error while filtering also returns Nothing.
    ''' </summary>
    Public Shared Function GetReferenceConnectorShape(ByVal ReferenceMilestoneShape As PowerPoint.Shape) As PowerPoint.Shape
        Try
            ' Only a connector whose name starts with "straight connector" and which is glued to
            ' this milestone at either end matches. Every failure returns Nothing.
            Dim ReferenceConnectorShapes = From shp In ShapeUtilities.GetShapePresentation(ReferenceMilestoneShape).Slides.FindBySlideID(ShapeUtilities.GetShapeSlideID(ReferenceMilestoneShape)).Shapes.ToList
                                           Where shp.Name.ToLower Like "straight connector*" AndAlso shp.Connector = MsoTriState.msoTrue AndAlso
                                                 ((shp.ConnectorFormat.BeginConnected = MsoTriState.msoTrue AndAlso shp.ConnectorFormat.BeginConnectedShape.Id = ReferenceMilestoneShape.Id) OrElse
                                                  (shp.ConnectorFormat.EndConnected = MsoTriState.msoTrue AndAlso shp.ConnectorFormat.EndConnectedShape.Id = ReferenceMilestoneShape.Id))

            If ReferenceConnectorShapes.Any Then

                Return ReferenceConnectorShapes.First

            Else

                Return Nothing

            End If

        Catch ex As Exception
            Return Nothing
        End Try

    End Function


    ''' <summary>
    ''' Deletes every group member except the main task shape. Names are collected first and deleted
    ''' as one ShapeRange, because deleting inside the loop would shift the GroupItems indexes it
    ''' walks. Any error is silently ignored.
    ''' </summary>
    Public Shared Sub RemoveTaskShapeGroupedItems(ByVal GroupedTaskShp As PowerPoint.Shape)

        Dim i As Integer
        Dim ShapeCounter As Integer = 0
        Dim ShapeArr As String() = Nothing

        Dim MainTaskShp = GetGroupedTaskMainShape(GroupedTaskShp)

        Try

            For i = 1 To GroupedTaskShp.GroupItems.Count

                If GroupedTaskShp.GroupItems(i) IsNot MainTaskShp Then

                    ' ShapeCounter is both the number of names collected and the next free index,
                    ' so the array grows by one slot for each name kept.
                    ReDim Preserve ShapeArr(ShapeCounter)
                    ShapeArr(ShapeCounter) = GroupedTaskShp.GroupItems(i).Name
                    ShapeCounter += 1

                End If

            Next

            ' ShapeArr stays Nothing when the group holds only the main shape, so Range is never
            ' called with an empty name list.
            If ShapeArr IsNot Nothing Then
                Dim ShapeRng As PowerPoint.ShapeRange = ShapeUtilities.GetShapePresentation(GroupedTaskShp).Slides.FindBySlideID(ShapeUtilities.GetShapeSlideID(GroupedTaskShp)).Shapes.Range(ShapeArr)
                ShapeRng.Delete()
                ReleaseComObject(ShapeRng)
            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Stacks the planes from the bottom of the timescale down to the bottom of the vertical grid,
    ''' or to the slide bottom when there is no grid. Each plane gets an equal slot. Connectors are
    ''' rebuilt only after every plane has moved.
    ''' </summary>
    Public Shared Sub EvenVertialSpacingToTheEndOfTimelineGrid(ByVal Pres As PowerPoint.Presentation, ByVal slideID As Integer)

        Dim ExistingTimeline As Timeline = Timeline.ReturnTimelineObject(Pres, slideID)

        Dim l As Integer = 0

        If ExistingTimeline IsNot Nothing Then

            CleanTaskShapes(Pres, slideID)


            ' Get Arrays of Task Plane References - Order By Earliest Shape First
            Dim PlanesArray() As TaskShapePlane = GetTaskPlanes(Pres, slideID)

            ' GetTaskPlanes returns Nothing when no eligible task shapes exist, so nothing moves
            ' and no message is shown.
            If PlanesArray IsNot Nothing Then

                Dim PlaneHeight As Double

                For l = 0 To UBound(PlanesArray)
                    PlanesArray(l).AlignPlaneShapes()
                Next


                PlanesArray = ArrayUtilities.SortShapePlaneArrayTopToBottom(PlanesArray)

                ' Get Height For Each Plane Based On Number Of Planes On Slide

                Dim Height As Double
                ' The available height always starts at the timescale's bottom edge. It ends at
                ' the grid's bottom, or at the slide's bottom when there is no grid.
                If ExistingTimeline.HasVerticalGrid Then
                    Height = ExistingTimeline.VerticalGridHeight - ExistingTimeline.TimescaleShapesBottomLocation
                Else
                    Height = Pres.PageSetup.SlideHeight - ExistingTimeline.TimescaleShapesBottomLocation
                End If

                ' This first value is only an even split. The next line uses it to trim the total
                ' before dividing again.
                PlaneHeight = Height / PlanesArray.Length
                ' Half the slack left under the last plane is removed before dividing again. For
                ' example, Height 400, 4 planes and a last-plane MaxHeight of 20 give a first
                ' split of 100, then (400 - 40) / 4 = 90 per plane.
                PlaneHeight = (Height - (PlaneHeight - PlanesArray(UBound(PlanesArray)).MaxHeight) / 2) / PlanesArray.Length

                ' cTop is the top of the current slot. After each plane, it moves to that plane's
                ' Top + MaxHeight, so the next slot starts below it.
                Dim cTop As Double = ExistingTimeline.TimescaleShapesBottomLocation

                ' The form is shown only when the slide holds more than 100 shapes, but it is
                ' incremented once per plane and closed at the end either way.
                Dim ProgressBar As New ProgressBarIncrementer(PlanesArray.Count - 1)

                If Pres.Slides.FindBySlideID(slideID).Shapes.Count > 100 Then
                    ProgressBar.ShowProgressBarForm("Vertically distributing shapes...")
                End If

                For l = 0 To UBound(PlanesArray)

                    SpaceShapeOnTimelines(PlanesArray(l), cTop, PlaneHeight)
                    PlanesArray(l).AlignPlaneShapes()

                    cTop = PlanesArray(l).Top + PlanesArray(l).MaxHeight

                    ProgressBar.IncrementProgressBar()

                Next

                ReconnectReferenceConnectors(Pres, slideID)

                ProgressBar.CloseProgressBarForm()

            End If

        Else

            ' With no timeline, nothing is cleaned or moved.
            MsgBox("A timeline must exist on this slide in order to space out task shapes.", MsgBoxStyle.Exclamation, "Presentation Professional")

        End If


    End Sub

    ''' <summary>
    ''' Planes come out in the order their first shape appears in the slide's Shapes collection.
    ''' Shapes must pass the task check and be neither "not a task" nor frozen. For example, shapes
    ''' on planes 2, 2, -1, 5 give three planes: all of plane 2, the single unnumbered shape, and
    ''' all of plane 5.
    ''' </summary>
    Private Shared Function GetTaskPlanes(ByVal pres As PowerPoint.Presentation, ByVal slideID As Integer) As TaskShapePlane()

        Dim TaskPlanes() As TaskShapePlane = Nothing
        Dim usedPlanes(0) As Integer
        Dim l As Integer = 0
        Dim k As Integer = 0
        ' The -1 start value never blocks a real plane, because shapes numbered -1 take the other
        ' branch. The first ReDim Preserve overwrites this slot.
        usedPlanes(0) = -1

        For Each shp As PowerPoint.Shape In pres.Slides.FindBySlideID(slideID).Shapes

            If ShapeIsSSITaskShape(shp) AndAlso (Not TaskShapeIsNotATask(shp) And Not GetFrozenState(shp)) Then

                Dim CurrentPlaneNumber As Integer = GetShapePlaneNumber(shp)

                If CurrentPlaneNumber <> -1 Then

                    Dim counter As Integer
                    Dim useThisPlane As Boolean = True

                    For counter = 0 To UBound(usedPlanes)
                        If usedPlanes(counter) = CurrentPlaneNumber Then useThisPlane = False : Exit For
                    Next

                    If useThisPlane Then

                        ReDim Preserve usedPlanes(l)
                        usedPlanes(l) = CurrentPlaneNumber
                        l += 1

                        ReDim Preserve TaskPlanes(k)
                        ' GetTaskShapePlane gathers every matching shape on the slide for this
                        ' number, so later shapes with the same number are skipped by the
                        ' usedPlanes check.
                        TaskPlanes(k) = GetTaskShapePlane(pres, slideID, CurrentPlaneNumber)
                        k += 1

                    End If

                Else

                    ReDim Preserve TaskPlanes(k)
                    ' An unnumbered shape becomes a plane of its own, built from a one-name
                    ' ShapeRange.
                    TaskPlanes(k) = New TaskShapePlane(pres.Slides.FindBySlideID(slideID).Shapes.Range(shp.Name))
                    k += 1

                End If

            End If

        Next

        Return TaskPlanes

    End Function

    ''' <summary>
    ''' Reorders planes by start edge (Left) or finish edge (Left + Width) while reusing the
    ''' existing set of plane tops. The nth plane in the new order takes the nth smallest current
    ''' top.
    ''' </summary>
    Public Shared Sub OrderShapePlanesby(ByVal Pres As PowerPoint.Presentation, ByVal SlideID As Integer, ByVal FinishDate As Boolean)

        Dim TaskPlanesList As List(Of TaskShapePlane)

        Try
            ' GetTaskPlanes returns Nothing when there are no planes. Calling ToList on Nothing
            ' throws, and the Catch turns that into an empty result so nothing moves.
            TaskPlanesList = GetTaskPlanes(Pres, SlideID).ToList
        Catch ex As Exception
            TaskPlanesList = Nothing
        End Try

        If TaskPlanesList IsNot Nothing Then

            ' Each Plane Will Be Moved To Top of Plane
            Dim orderedList As List(Of Double) = (From p In TaskPlanesList Order By p.Top Select p.Top).ToList
            Dim counter As Integer = 0

            If FinishDate Then

                TaskPlanesList = (From p In TaskPlanesList Order By p.Left + p.Width).ToList

            Else

                TaskPlanesList = (From p In TaskPlanesList Order By p.Left).ToList

            End If

            For Each plane In TaskPlanesList

                plane.PlaneShapes.ToList.ForEach(Sub(shp)

                                                     ' Every shape in a plane gets the same absolute top,
                                                     ' so the plane ends up top-aligned at its new slot.
                                                     MoveTaskShape(shp, orderedList(counter))

                                                 End Sub)

                counter += 1
            Next


            ReconnectReferenceConnectors(Pres, SlideID)

        End If
    End Sub

    ''' <summary>
    ''' Sets the shape's top absolutely, then shifts its companions by the same amount. For example,
    ''' oldTop 120 and newTop 200 move the reference shapes, Gantt line and progress bar down by 80,
    ''' and the Gantt text box takes the new top directly.
    ''' </summary>
    Private Shared Sub MoveTaskShape(ByVal shp As PowerPoint.Shape, ByVal newTop As Double)

        If shp IsNot Nothing Then
            Dim oldTop As Double = shp.Top
            shp.Top = newTop

            Dim RefShapes As List(Of PowerPoint.Shape)

            Try
                ' When no reference shapes exist, ToList on Nothing throws and is caught, so the
                ' shift step is skipped.
                RefShapes = GetTaskReferenceShapes(shp).ToList
            Catch ex As Exception
                RefShapes = Nothing
            End Try

            If RefShapes IsNot Nothing Then

                RefShapes.ForEach(Sub(refshp)

                                      refshp.Top += newTop - oldTop

                                  End Sub)

            End If

            If TaskIsFormattedGantt(shp) Then

                GetGanttTaskTextBox(shp).Top = shp.Top
                GetTaskGanttLineShp(shp).Top += shp.Top - oldTop

            End If

            Dim ProgressBarShape As PowerPoint.Shape = ProgressBar.GetTaskProgressBarShape(shp)

            If ProgressBarShape IsNot Nothing Then

                ProgressBarShape.Top += shp.Top - oldTop

            End If
        End If
    End Sub

    ''' <summary>
    ''' Names are collected because Shapes.Range takes a name array and builds one ShapeRange for
    ''' the whole plane. The function returns Nothing when no shape matches.
    ''' </summary>
    Private Shared Function GetTaskShapePlane(ByVal pres As PowerPoint.Presentation, ByVal slideID As Integer, ByVal planeNum As Integer) As TaskShapePlane

        Dim taskShp As PowerPoint.Shape
        Dim PlaneShps() As String = Nothing
        Dim TaskShapePlane As TaskShapePlane = Nothing
        Dim shpCount As Integer = 0

        ' Get Array of Shapes On A Plane And Store Shape Names In An Array
        For Each taskShp In pres.Slides.FindBySlideID(slideID).Shapes
            ' Frozen shapes are skipped, so a frozen shape with the same plane number stays out
            ' of the plane.
            If taskShp.Name.ToLower.Contains("brasatec task shape") AndAlso Not TaskShapeIsNotATask(taskShp) AndAlso Not GetFrozenState(taskShp) AndAlso GetShapePlaneNumber(taskShp) = planeNum Then
                ReDim Preserve PlaneShps(shpCount)
                PlaneShps(shpCount) = taskShp.Name
                shpCount += 1
            End If
        Next

        If PlaneShps IsNot Nothing Then TaskShapePlane = New TaskShapePlane(pres.Slides.FindBySlideID(slideID).Shapes.Range(PlaneShps))

        Return TaskShapePlane

    End Function

    ''' <summary>
    ''' Counts planes by the same rule as GetTaskPlanes: each distinct number once, plus one per
    ''' shape numbered -1. For example, numbers 3, -1, 3, 7, -1 give 4.
    ''' </summary>
    Private Shared Function GetNumberOfTaskPlanes(ByVal mainTasks() As PowerPoint.Shape) As Integer

        Dim Planes(0) As Integer
        Dim PlaneNum As Integer
        Dim ArrayCnt As Integer = 0
        Dim NumberOfPlanes As Integer = 0
        Planes(0) = -1

        For taskIndex As Integer = 0 To UBound(mainTasks)

            PlaneNum = GetShapePlaneNumber(mainTasks(taskIndex))

            If PlaneNum = -1 Then

                NumberOfPlanes += 1
                Continue For

            End If

            If Not Planes.Contains(PlaneNum) Then

                NumberOfPlanes += 1
                ReDim Preserve Planes(ArrayCnt)
                Planes(ArrayCnt) = PlaneNum
                ArrayCnt += 1

            End If

        Next

        Return NumberOfPlanes

    End Function


    ''' <summary>
    ''' Places each shape so its bottom edge sits at startingTop + allocatedSpacing, then shifts its
    ''' companions by the distance it moved.
    ''' </summary>
    Private Shared Sub SpaceShapeOnTimelines(ByVal plane As TaskShapePlane, ByVal startingTop As Double, ByVal allocatedSpacing As Double)

        Dim SpaceAboveShape As Double
        For Each taskShp As PowerPoint.Shape In plane.PlaneShapes

            ' The first shape without the task name ends the whole pass, so any shapes after it in
            ' the plane are left where they are.
            If taskShp.Name.ToLower.Contains("brasatec task shape") = False Then Return

            ' lastTop is taken before any shrinking or moving, so the companions later move by the
            ' shape's full change in top.
            Dim lastTop As Double = taskShp.Top

            If Globals.PresentationPro.Defaults.AdvancedDefaults.AutoShrink Then
                ' With AutoShrink on, a shape that does not leave at least 1 point of room shrinks
                ' 1 point at a time. For example, allocated 30 and height 31 shrink to 29, where
                ' 30 - 29 = 1 ends the loop.
                If allocatedSpacing - taskShp.Height < 1 Then

                    Do

                        taskShp.Height -= 1

                        ' Only the first matching case runs, so a name containing both "w/bar" and
                        ' "chevron" gets the bar handling.
                        Select Case True

                            ' The end pieces, items 2 and 3, take the new height as their width.
                            ' Each is placed half of item 1's height before item 1's left and
                            ' right edges. Errors are ignored.
                            Case taskShp.Name.ToLower.Contains("w/bar")

                                Try
                                    taskShp.GroupItems(2).Width = taskShp.Height
                                    taskShp.GroupItems(2).Left = taskShp.GroupItems(1).Left - taskShp.GroupItems(1).Height / 2
                                    taskShp.GroupItems(3).Width = taskShp.Height
                                    taskShp.GroupItems(3).Left = taskShp.GroupItems(1).Left + taskShp.GroupItems(1).Width - taskShp.GroupItems(1).Height / 2
                                Catch ex As Exception

                                End Try

                            ' Chevron end pieces become as wide as the shape is tall. A piece
                            ' whose name contains "left" sits flush with item 1's left edge, and
                            ' any other piece is flush with its right edge.
                            Case taskShp.Name.ToLower.Contains("chevron")

                                Try
                                    taskShp.GroupItems(2).Width = taskShp.Height
                                    If taskShp.GroupItems(2).Name.ToLower.Contains("left") Then
                                        taskShp.GroupItems(2).Left = taskShp.GroupItems(1).Left
                                    Else
                                        taskShp.GroupItems(2).Left = taskShp.GroupItems(1).Left + taskShp.GroupItems(1).Width - taskShp.Height

                                    End If

                                    taskShp.GroupItems(3).Width = taskShp.Height
                                    If taskShp.GroupItems(3).Name.ToLower.Contains("left") Then
                                        taskShp.GroupItems(3).Left = taskShp.GroupItems(1).Left
                                    Else
                                        taskShp.GroupItems(3).Left = taskShp.GroupItems(1).Left + taskShp.GroupItems(1).Width - taskShp.Height

                                    End If
                                Catch ex As Exception

                                End Try

                            ' A milestone is kept square by setting its width to its height. Its
                            ' text alignment is read before the resize and put back after it.
                            Case IsTaskTypeAMilestoneType(taskShp)

                                Dim TextAlign As String = TextTools.GetShapeTextAlignment(taskShp)
                                taskShp.Width = taskShp.Height
                                TextTools.SetTextAlignment(TextAlign, taskShp)

                        End Select

                    Loop Until allocatedSpacing - taskShp.Height >= 1

                End If
            End If

            ' For example, startingTop 100, allocated 40 and height 25 give top 115 and bottom
            ' 140. The Gantt line is then set at 115 + 25 + 7.5 = 147.5.
            SpaceAboveShape = allocatedSpacing - taskShp.Height
            taskShp.Top = CSng(startingTop + SpaceAboveShape)

            If TaskIsFormattedGantt(taskShp) Then

                Try

                    GetGanttTaskTextBox(taskShp).Top = taskShp.Top
                    GetTaskGanttLineShp(taskShp).Top = CSng(taskShp.Top + taskShp.Height + SpaceAboveShape / 2)

                Catch ex As Exception

                End Try

            End If

            Dim ProgressBarShape As PowerPoint.Shape = ProgressBar.GetTaskProgressBarShape(taskShp)

            If ProgressBarShape IsNot Nothing Then

                ProgressBarShape.Top += taskShp.Top - lastTop

            End If

            Dim RefShapes() As PowerPoint.Shape = GetTaskReferenceShapes(taskShp)
            Dim i As Integer

            If RefShapes IsNot Nothing Then
                For i = 0 To UBound(RefShapes)
                    RefShapes(i).Top += taskShp.Top - lastTop
                Next
            End If
        Next
    End Sub


    ''' <summary>
    ''' Start and finish milestone types, in any case, map to the shared legend names. For example,
    ''' "FMilestone Complete" becomes "Milestone Complete". A legend shape for the type wins over
    ''' the stored defaults.
    ''' </summary>
    Public Shared Function GetDeafultTaskShapeStyles(ByVal Pres As PowerPoint.Presentation, ByVal SlideID As Integer, ByVal TaskType As String) As ShapeStyles

        If TaskType.ToLower = "smilestone" Or TaskType.ToLower = "fmilestone" Then TaskType = "Milestone"
        If TaskType.ToLower = "smilestone complete" Or TaskType.ToLower = "fmilestone complete" Then TaskType = "Milestone Complete"

        ' LEGEND SHAPE EXISTS FOR TASK REFERENCE
        ' USE STYLES FROM LEGEND SHAPE
        Dim LegendShape As PowerPoint.Shape = Legend.ReturnLegendShape(Pres, SlideID, TaskType)

        If LegendShape IsNot Nothing Then

            GetDeafultTaskShapeStyles = New ShapeStyles(LegendShape)

        Else

            ' LEGEND SHAPE DOES NOT EXIST FOR REFERENCE
            ' USE TASK DEFAULT STYLES
            GetDeafultTaskShapeStyles = Globals.PresentationPro.Defaults(TaskType).CreateLegendShapeStyleObj(Globals.PresentationPro.Defaults(TaskType).LegendShapeStyle)

        End If

    End Function

    ''' <summary>
    ''' Fill and colours come from the reference-type defaults. Only bevel, shadow, gradient and
    ''' outline are copied from the task shape, so a reference shape matches its task's effects.
    ''' </summary>
    Public Shared Function GetReferenceShapeStyles(ByVal OGShape As PowerPoint.Shape, ByVal refType As TaskReferenceType) As ShapeStyles

        Dim returnShapeStyle As ShapeStyles
        Dim taskShapeStyle As ShapeStyles

        ' OGShape IS A TASK
        taskShapeStyle = New ShapeStyles(OGShape)

        If IsTaskTypeAMilestoneType(OGShape) Then

            returnShapeStyle = Globals.PresentationPro.Defaults.ReferenceMilestoneDefaults(refType).DefaultShapeStyles
            returnShapeStyle.TopBevel = taskShapeStyle.TopBevel
            returnShapeStyle.Shadow = taskShapeStyle.Shadow
            returnShapeStyle.HasGradient = taskShapeStyle.HasGradient
            returnShapeStyle.HasOutline = taskShapeStyle.HasOutline

        Else

            returnShapeStyle = Globals.PresentationPro.Defaults.ReferenceTaskDefaults(refType).DefaultShapeStyles
            returnShapeStyle.TopBevel = taskShapeStyle.TopBevel
            returnShapeStyle.Shadow = taskShapeStyle.Shadow
            returnShapeStyle.HasGradient = taskShapeStyle.HasGradient
            returnShapeStyle.HasOutline = taskShapeStyle.HasOutline

        End If

        Return returnShapeStyle

    End Function

    ''' <summary>
    ''' The "reference task" test comes first. A milestone is set to Other and then overwritten in
    ''' order, so a date field containing both "baselinefinish" and "deadline" ends as Deadline.
    ''' </summary>
    Public Shared Sub UpdateReferenceShapesToNewTypes(ByVal pres As PowerPoint.Presentation, ByVal slideID As Integer)

        Dim shp As PowerPoint.Shape
        For Each shp In pres.Slides.FindBySlideID(slideID).Shapes

            If shp.Name.ToLower.Contains("brasatec task shape") Then

                Select Case True

                    Case GetTaskShapePrimaryType(shp).ToLower.Contains("reference task")

                        If GetRefTaskShapeMSPFinishField(shp).ToLower.Contains("baselinefinish") Then

                            UpdateTaskShapeType(shp, "Baseline Reference Task")

                        Else

                            UpdateTaskShapeType(shp, "Other Reference Task")

                        End If


                    Case GetTaskShapePrimaryType(shp).ToLower.Contains("reference milestone")

                        UpdateTaskShapeType(shp, "Other Reference Milestone")

                        If GetRefMSShapeMSPDateField(shp).ToLower.Contains("baselinefinish") Then
                            UpdateTaskShapeType(shp, "Baseline Reference Milestone")
                        End If

                        If GetRefMSShapeMSPDateField(shp).ToLower.Contains("deadline") Then
                            UpdateTaskShapeType(shp, "Deadline Reference Milestone")
                        End If

                End Select

            End If

        Next

    End Sub


    ''' <summary>
    ''' There is no declared return type, so the Boolean result is returned as Object. The loop
    ''' stops at the first matching name.
    ''' </summary>
    Public Shared Function TaskShapesExistOnSlide(ByVal Pres As PowerPoint.Presentation, ByVal SlideID As Integer)

        Dim shape As Object

        For Each shape In Pres.Slides.FindBySlideID(SlideID).Shapes
            If shape.Name.ToLower.Contains("brasatec task shape") Then Return True
        Next

        Return False

    End Function

    ''' <summary>
    ''' Deletes a task's progress bar, reference shapes, reference connectors and Gantt text box and
    ''' line, but leaves the task shape itself in place.
    ''' </summary>
    Public Shared Sub DeleteAdditionalShapes(ByVal TaskShape As PowerPoint.Shape)

        Dim Shp As PowerPoint.Shape

        Shp = ProgressBar.GetTaskProgressBarShape(TaskShape)
        If Shp IsNot Nothing Then Shp.Delete()

        Dim RefShapes() As PowerPoint.Shape = GetTaskReferenceShapes(TaskShape)
        If RefShapes IsNot Nothing Then

            Dim i As Integer
            Dim RefConnectorShapes() As PowerPoint.Shape
            ' The connectors are looked up before the reference shapes are deleted, while those
            ' shapes are still on the slide. Connectors are removed only when reference shapes
            ' exist.
            RefConnectorShapes = GetReferenceConnectorShapes(TaskShape)

            For i = 0 To UBound(RefShapes)

                RefShapes(i).Delete()

            Next

            If RefConnectorShapes IsNot Nothing Then

                For i = 0 To UBound(RefConnectorShapes)

                    RefConnectorShapes(i).Delete()

                Next

            End If

        End If

        ' An error in the Gantt lookups is swallowed, so a task without Gantt parts deletes
        ' cleanly.
        Try

            Shp = GetGanttTaskTextBox(TaskShape)
            If Shp IsNot Nothing Then Shp.Delete()

            Shp = GetTaskGanttLineShp(TaskShape)
            If Shp IsNot Nothing Then Shp.Delete()

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Returns True as soon as one selected shape has the task name, and False when nothing is
    ''' selected.
    ''' </summary>
    Public Shared Function TaskShapesAreSelected() As Boolean

        ' THIS FUNCTION RETURNS TRUE IF A TASK SHAPE(s) IS SELECTED

        Dim SelectedShapes As PowerPoint.ShapeRange
        Dim SelectedShape As PowerPoint.Shape

        SelectedShapes = ShapeUtilities.GetSelectedShapes()

        If SelectedShapes IsNot Nothing Then

            For Each SelectedShape In SelectedShapes

                If SelectedShape.Name.ToLower.Contains("brasatec task shape") Then

                    Return True

                End If

            Next

        End If

        Return False

    End Function

    ''' <summary>
    ''' Moves an existing reference shape to new dates: the dates in its name, then its place on the timeline.
    ''' </summary>
    Public Shared Sub UpdateDateRangeTaskShape(ByVal RefShape As PowerPoint.Shape, ByVal NewStart As Date, ByVal NewFinish As Date)
        ' The dates are written before AdjustTaskToTimeline runs, so the position is worked out
        ' from the new dates. Without a timeline, the dates change but the shape does not move.
        UpdateTaskShapeStartDate(RefShape, NewStart)
        UpdateTaskShapeFinishDate(RefShape, NewFinish)
        Dim tl As Timeline = Timeline.ReturnTimelineObject(ShapeUtilities.GetShapePresentation(RefShape), ShapeUtilities.GetShapeSlideID(RefShape))
        If tl IsNot Nothing Then AdjustTaskToTimeline(tl, RefShape)
    End Sub

    Public Shared Sub UpdateReferenceMilestoneShape(ByVal TaskShape As PowerPoint.Shape, ByVal RefShape As PowerPoint.Shape, ByVal NewDate As Date)
        ' A milestone has a single date, so the same date is passed as both start and finish.
        UpdateDateRangeTaskShape(RefShape, NewDate, NewDate)
    End Sub

End Class

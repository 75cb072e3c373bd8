' Restyles the task shapes on one slide to match the legend shapes placed on it, and looks up a
' task's gantt line, reference shapes and reference connectors. Matching runs in stages: bar and
' chevron tasks are ungrouped first and their extra parts are queued for deletion. Then, for each
' legend, every task whose normalised type equals the legend type gets its name rebuilt and the
' legend's style, font colour, frozen state and display dates applied. Finally, chevrons are
' regrouped, shapes are restacked and connectors are reconnected. Tasks are identified throughout
' by comma-separated fields in the shape name, so every rename must keep the ID, type, style,
' start and finish fields in that order.
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop.PowerPoint
Imports Microsoft.Office.Interop
Imports System.Windows.Forms
Imports CyraVik.Common

Partial Public Class Task

#Region "Legend Matching Procedures"
    ''' <summary>
    ''' Works in three phases that must run in order. First it prepares bar and chevron tasks by
    ''' ungrouping them. Next it restyles matching tasks once per legend. Last it regroups chevrons,
    ''' restacks the slide and reconnects dependency and reference lines. It does nothing at all
    ''' when the slide has no non-timeline legend shape.
    ''' </summary>
    Public Shared Sub MatchTasksToLegendStyles(ByVal Pres As Presentation, ByVal SlideID As Integer)

        'Creates a matching legend shapes list
        Dim LegendList As List(Of Shape) = New List(Of Shape)

        Dim ShpStyle As ShapeStyles
        Dim tempShp As Shape
        Dim idx As Integer = 0
        Dim mainShp As Shape = Nothing
        ' Names of ungrouped bar parts that are deleted in one batch once the first loop ends; it
        ' stays Nothing when no bar task was ungrouped.
        Dim sameStyleTasks() As String = Nothing
        Dim sameStyleIdx As Integer = 0
        Dim taskID As Integer
        ' Holds the legend's own style while ShpStyle.ShapeStyle is swapped for a milestone's
        ' style, so the legend style can be put back afterwards.
        Dim tmpDefaultTaskType As String = "Rectangle"
        ' Shared across loop passes; each pass reloads these from the current shape before they
        ' are written back.
        Dim tmpLegendDisplayDates As String = ""
        Dim tmpLegendDisplayDateFormat As String = ""

        'Puts all of the legend shapes in the LegendList
        Dim ShapeList As List(Of Shape) = Extentions.ToList(Pres.Slides.FindBySlideID(SlideID).Shapes)
        ' Legend shapes are recognised by name, case-insensitively, and timeline legends are
        ' skipped because they describe no task type.
        LegendList = (From s As Shape In ShapeList
                      Where s.Name.ToLower.Contains("brasatec legend shape") _
                        And Legend.GetLegendType(s).ToLower <> "timeline" _
                      Select s).ToList

        If LegendList.Any Then

            ' The task list is taken before any ungrouping, so the loop below works on the shapes
            ' as they were on entry.
            Dim CurrentShapeList As List(Of Shape) = GetSSITaskShapeList(Pres, SlideID)
            ' Legend types keep their original case here, so the Contains test further down
            ' compares exactly and case-sensitively.
            Dim CurrentTaskTypes As List(Of String) = (From s As Shape In LegendList Select Legend.GetLegendType(s)).ToList

            'Goes through all the shapes in the shape list and begins 
            'to match them to a legend style.
            For Each tempShp In CurrentShapeList

                ' Double negative: only shapes that are real tasks go on to the bar/chevron
                ' handling.
                If Not TaskShapeIsNotATask(tempShp) Then

                    'Checks to see if the task is a chevron. If it is, it handles
                    'it differently as the ShapeRangeStyle goes through this function twice.
                    'Due to the complicatedness of the 2 chevrons with dates, I set the task
                    'to same as the dependent shape.
                    Dim MainStartFinSameTask As Shape = Nothing
                    ' Only tasks whose name contains "w/bar" or "chevron" are prepared; all other
                    ' tasks wait for the per-legend pass.
                    If tempShp.Name.ToLower.Contains("w/bar") Or tempShp.Name.ToLower.Contains("chevron") Then
                        MainStartFinSameTask = tempShp
                        ' Display dates and their format are read from the original shape before
                        ' any ungrouping, then written back onto the shape that remains at the
                        ' end. The dates are joined as "left;right".
                        tmpLegendDisplayDates = GetTaskLeftDisplayDate(tempShp) & ";" & GetTaskRightDisplayDate(tempShp)
                        tmpLegendDisplayDateFormat = GetTaskDisplayDateFormat(tempShp)
                        If tempShp.Name.ToLower.Contains("chevron") Then
                            ' The task ID is kept so the bare main shape can be found again by ID
                            ' once the group no longer exists.
                            taskID = GetTaskShapeID(tempShp)
                            Try
                                'Ungroups the chevron so the date shape is not resized
                                tempShp.Ungroup()
                                MainStartFinSameTask = GetTaskShapeByID(Pres, SlideID, taskID)
                            Catch ex As Exception
                            End Try
                        End If

                        ' Bar tasks are flattened only when a legend exists for their primary
                        ' type; other bar tasks keep their group.
                        If CurrentTaskTypes.Contains(GetTaskShapePrimaryType(MainStartFinSameTask)) AndAlso MainStartFinSameTask.Name.ToLower.Contains("w/bar") Then
                            Try
                                ' Group item 1 takes item 2's height and top before the group is
                                ' broken up, so the remaining shape covers the full bar.
                                MainStartFinSameTask.GroupItems(1).Height = MainStartFinSameTask.GroupItems(2).Height
                                MainStartFinSameTask.GroupItems(1).Top = MainStartFinSameTask.GroupItems(2).Top
                                ' The array grows by one slot per name: the first call makes slot
                                ' 0, the second makes slot 1, and so on across all bar tasks.
                                ReDim Preserve sameStyleTasks(sameStyleIdx)
                                sameStyleTasks(sameStyleIdx) = MainStartFinSameTask.GroupItems(2).Name
                                sameStyleIdx += 1
                                ReDim Preserve sameStyleTasks(sameStyleIdx)
                                sameStyleTasks(sameStyleIdx) = MainStartFinSameTask.GroupItems(3).Name
                                sameStyleIdx += 1
                                taskID = GetTaskShapeID(MainStartFinSameTask)
                                ' After ungrouping, the main shape is fetched again by task ID
                                ' because the group shape no longer exists.
                                MainStartFinSameTask.Ungroup()
                                MainStartFinSameTask = GetTaskShapeByID(Pres, SlideID, taskID)
                            Catch ex As Exception
                            End Try
                        End If

                        'Sets the default style for the Display Dates data
                        SetDisplayDatesForLegendMatching(MainStartFinSameTask,
                                                         tmpLegendDisplayDates,
                                                         tmpLegendDisplayDateFormat)

                    End If
                End If
            Next

            ' Every task shape's COM reference is released before the batch delete and the
            ' restyling loop fetch fresh shapes.
            CurrentShapeList.ForEach(Sub(s) ReleaseComObject(s))
            CurrentShapeList = Nothing
            CurrentTaskTypes = Nothing

            If sameStyleTasks IsNot Nothing Then
                ' The queued parts are looked up by the names recorded before ungrouping and
                ' deleted together.
                Dim queuedShapes As List(Of Shape) = Extentions.ToList(Pres.Slides.FindBySlideID(SlideID).Shapes.Range(sameStyleTasks))
                For Each tempShp In queuedShapes
                    tempShp.Delete()
                    ReleaseComObject(tempShp)
                Next
                queuedShapes = Nothing
            End If

            ' Initializes the timer bar.
            Dim pbi As New ProgressBarIncrementer(Pres.Slides.FindBySlideID(SlideID).Shapes.Count)

            ' The progress form appears only above 50 shapes; a slide with exactly 50 shapes runs
            ' without it.
            If Pres.Slides.FindBySlideID(SlideID).Shapes.Count > 50 Then
                pbi.ShowProgressBarForm("Matching legend styles...")
            End If

            ' Updates the task styles to track with the legend styles.
            For idx = 0 To LegendList.Count - 1

                ' A fresh style object is built from each legend. Its ShapeStyle can be changed
                ' temporarily for milestones further down, and is restored within the same pass.
                ShpStyle = New ShapeStyles(LegendList(idx))

                ' The shape range is fetched again for each legend, because the previous legend's
                ' pass may have renamed or replaced shapes.
                Dim Shapes As List(Of Shape) = Extentions.ToList(GetShapeRangeThatCanHaveLegends(Pres, SlideID))
                For Each tempShp In Shapes

                    If tempShp.Name.ToLower.Contains("brasatec task shape") Then

                        Dim tmpFontProp As TextProperties

                        ' For centred styles the text properties are built with the shape's
                        ' height; for all other styles they are built with 0.
                        If GetTaskShapeStyle(tempShp).ToLower.Contains("center") Then
                            tmpFontProp = New TextProperties(tempShp, tempShp.Height)
                        Else
                            tmpFontProp = New TextProperties(tempShp, 0)
                        End If
                        ' The text colour always comes from the legend shape's own font, whatever
                        ' the task's previous colour was.
                        tmpFontProp.FontColorRGB = LegendList(idx).TextFrame.TextRange.Font.Color.RGB
                        tmpLegendDisplayDates = GetTaskLeftDisplayDate(tempShp) & ";" & GetTaskRightDisplayDate(tempShp)
                        tmpLegendDisplayDateFormat = GetTaskDisplayDateFormat(tempShp)

                        ' For a grouped task, the type, style and name are read from and written
                        ' to the group's main shape, not the group itself.
                        mainShp = GetGroupedTaskMainShape(tempShp)

                        ' Checks to see if the legend and task type match.
                        ' Matches on start/finish milestones by using on their alt-type
                        Dim ttype As String = GetTaskShapePrimaryType(mainShp).ToLower

                        ' Start and finish milestone types collapse to the generic names used by
                        ' legends. A type that passes this check and contains "complete" becomes
                        ' "milestone complete"; any other becomes "milestone".
                        If IsTaskTypeAStartOrFinishMilestone(ttype) Then
                            If ttype.Contains("complete") Then
                                ttype = "milestone complete"
                            Else
                                ttype = "milestone"
                            End If
                        End If

                        ' The secondary type gets the same collapsing; it decides below whether a
                        ' task may take the legend's style.
                        Dim alttype As String = GetTaskShapeSecondaryType(mainShp).ToLower

                        If IsTaskTypeAStartOrFinishMilestone(alttype) Then
                            If alttype.Contains("complete") Then
                                alttype = "milestone complete"
                            Else
                                alttype = "milestone"
                            End If
                        End If

                        ' A task is restyled only when its collapsed primary type equals this
                        ' legend's type, compared in lower case.
                        If ttype = Legend.GetLegendType(LegendList(idx)).ToLower Then

                            ' The frozen state is saved before restyling and restored only when it
                            ' was True.
                            Dim tmpFrozenState As Boolean = GetFrozenState(mainShp)

                            ' Note that I'm using a "/" instead of a "-" because the autocorrect wants to change
                            ' it and can disable this function from finding it.
                            If ShpStyle.ShapeStyle.ToLower.Contains("w/bar") Then
                                ' A milestone under a bar legend keeps its own style if the legend
                                ' style is not a milestone shape, so it is never turned into a
                                ' bar.
                                If alttype = "milestone" Then
                                    tmpDefaultTaskType = ShpStyle.ShapeStyle
                                    If ShapeStyles.ShapeStyleIsMilestoneShape(tmpDefaultTaskType) = False Then
                                        ShpStyle.ShapeStyle = GetTaskShapeStyle(mainShp)
                                    Else
                                        tmpDefaultTaskType = ShpStyle.ShapeStyle
                                    End If
                                Else
                                    ' The name is rebuilt as "BRASATEC Task
                                    ' Shape,<id>,<type>,<style>,<start>,<finish>" with
                                    ' ",Plane:<n>" added unless the plane is -1. Rebuilding drops
                                    ' any ",Display Dates:" part; that part is added back further
                                    ' down.
                                    If GetShapePlaneNumber(mainShp) = -1 Then
                                        ' Non-milestone tasks under a bar legend get a centred
                                        ' rectangle in the style field of their name, while
                                        ' tmpDefaultTaskType records the legend's bar style.
                                        mainShp.Name = "BRASATEC Task Shape," & GetTaskShapeID(mainShp) & "," & GetTaskShapeType(mainShp) &
                                        ",Rectangle - Center," & GetTaskShapeStart(mainShp) & "," & GetTaskShapeFinish(mainShp)
                                    Else
                                        mainShp.Name = "BRASATEC Task Shape," & GetTaskShapeID(mainShp) & "," & GetTaskShapeType(mainShp) &
                                        ",Rectangle - Center," & GetTaskShapeStart(mainShp) & "," & GetTaskShapeFinish(mainShp) &
                                        ",Plane:" & GetShapePlaneNumber(mainShp)
                                    End If
                                    tmpDefaultTaskType = ShpStyle.ShapeStyle
                                End If
                            Else

                                ' The same milestone rule as the bar case: when the legend style
                                ' is not a milestone shape, the style object carries the task's
                                ' own style for this shape only.
                                If alttype = "milestone" Then
                                    tmpDefaultTaskType = ShpStyle.ShapeStyle
                                    If ShapeStyles.ShapeStyleIsMilestoneShape(tmpDefaultTaskType) = False Then
                                        ShpStyle.ShapeStyle = GetTaskShapeStyle(mainShp)
                                    End If
                                Else
                                    tmpDefaultTaskType = ShpStyle.ShapeStyle
                                End If

                                'Unfortunately, if the style type is the same as the other shape type
                                'and you try setting the style type that is the same, it causes 
                                'problems with the shape name for milestones.  This is why this bit
                                'of a hack is setup here.

                                If GetShapePlaneNumber(mainShp) = -1 Then
                                    ' The style field takes ShpStyle.ShapeStyle, which for a
                                    ' milestone may now be the task's own style rather than the
                                    ' legend's.
                                    mainShp.Name = "BRASATEC Task Shape," & GetTaskShapeID(mainShp) & "," & GetTaskShapeType(mainShp) &
                                    "," & ShpStyle.ShapeStyle & "," & GetTaskShapeStart(mainShp) & "," & GetTaskShapeFinish(mainShp)
                                Else
                                    mainShp.Name = "BRASATEC Task Shape," & GetTaskShapeID(mainShp) & "," & GetTaskShapeType(mainShp) &
                                    "," & ShpStyle.ShapeStyle & "," & GetTaskShapeStart(mainShp) & "," & GetTaskShapeFinish(mainShp) &
                                    ",Plane:" & GetShapePlaneNumber(mainShp)
                                End If
                            End If

                            'Sets the task style to that of the legend style
                            ShpStyle.SetShapeStyles(mainShp)

                            ' Non-reference shapes are looked up again after restyling; the lookup
                            ' may yield Nothing, which the next check guards against.
                            If ShapeIsSSIReferenceShape(mainShp) = False Then
                                mainShp = GetTaskShapeByID(Pres, SlideID, mainShp.Id)
                            End If

                            If mainShp IsNot Nothing Then

                                ' Restoring only a True state leaves unfrozen tasks as the
                                ' restyling left them.
                                If tmpFrozenState = True Then
                                    SetFrozenState(mainShp, tmpFrozenState)
                                End If

                                ' Adds back the display dates that the name rebuild above removed.
                                SetDisplayDatesForLegendMatching(mainShp,
                                    tmpLegendDisplayDates,
                                    tmpLegendDisplayDateFormat)

                                ' The legend's style is restored for the next shape, so a
                                ' milestone's own style never carries over to a later task in this
                                ' pass.
                                If ShapeIsSSIReferenceShape(mainShp) = False _
                                AndAlso alttype = "milestone" Then
                                    ShpStyle.ShapeStyle = tmpDefaultTaskType
                                End If

                                ' Font settings are applied last, after the style change that
                                ' could otherwise overwrite them.
                                tmpFontProp.SetTextProperties(mainShp)

                                Dim progressBarShp As Shape = ProgressBar.GetTaskProgressBarShape(mainShp)
                                If progressBarShp IsNot Nothing Then
                                    ' The progress bar follows the task's new shape: it is cut to
                                    ' match a bar-style task, and otherwise reset to a plain
                                    ' rectangle.
                                    If mainShp.Name.ToLower.Contains("w/bar") Then
                                        ProgressBar.CutProgressBarShape(mainShp, progressBarShp)
                                    Else
                                        progressBarShp.AutoShapeType = MsoAutoShapeType.msoShapeRectangle
                                    End If
                                End If

                            End If

                        End If

                    End If

                    ' Increments the timer bar.
                    pbi.IncrementProgressBar()

                Next

                ' Increments the timer bar.
                pbi.IncrementProgressBar()

            Next

            ' Closes the progress bar form.
            pbi.CloseProgressBarForm()

            ' Chevrons ungrouped during preparation are regrouped only after all legends have been
            ' applied.
            RegroupChevrons(Pres, SlideID)

            SendEverythingToBack(Pres, SlideID)

            ' Connectors are reconnected after restacking, since the restyled and regrouped shapes
            ' are new endpoints.
            Call Dependencies.ReconnectDependencyLines(Pres, SlideID)
            Call ReconnectReferenceConnectors(Pres, SlideID)

            ' Adding in to ensure that any timeline generator shapes are at the bottom.
            Try
                ' Timeline increment shapes go to the very back last, beneath everything that the
                ' restacking placed.
                Timeline.GetTimelineIncrementShapeRange(Pres, SlideID).ZOrder(MsoZOrderCmd.msoSendToBack)
            Catch ex As Exception
                'This is something that happens if the shape is all by itself
                'Nothing is up here that can be done about this 
                'to remove that error notification.
            End Try

        End If
    End Sub

    ''' <summary>
    ''' Returns every shape on the slide whose name contains the task prefix, compared
    ''' case-insensitively, in slide order.
    ''' </summary>
    Private Shared Function GetSSITaskShapeList(ByVal Pres As Presentation, ByVal SlideID As Integer) As List(Of Shape)
        Dim ShapeList As List(Of Shape) = Extentions.ToList(Pres.Slides.FindBySlideID(SlideID).Shapes)
        GetSSITaskShapeList = (From s As Shape In ShapeList
                               Where s.Name.ToLower.Contains("brasatec task shape")).ToList
    End Function

    ''' <summary>
    ''' Writes display dates onto a task. Nothing happens when the shape is Nothing, or when the
    ''' joined pair lower-cases to "no date left;no date right". A name that already has a
    ''' display-dates field is updated in place; otherwise both fields are appended to the end of
    ''' the name.
    ''' </summary>
    Private Shared Sub SetDisplayDatesForLegendMatching(ByVal tempShp As Shape,
                                                        ByVal displayDates As String,
                                                        ByVal displayDateFormat As String)

        If tempShp IsNot Nothing Then
            If displayDates.ToLower <> "no date left;no date right" Then
                If tempShp.Name.ToLower.Contains("display dates:") Then
                    UpdateTaskDisplayDates(tempShp, displayDates)
                    'Added to display the data format when legend matching from default or otherwise
                    UpdateTaskDisplayDateFormat(tempShp, displayDateFormat)
                Else
                    tempShp.Name += ",Display Dates:" & displayDates & ",Date Format:" & displayDateFormat
                End If
            End If
        End If

    End Sub

    'Sends the tasks, bars, connectors and milestones to the back
    Public Shared Sub SendEverythingToBack(ByVal pres As Presentation, ByVal slideID As Integer)

        ' All steps share one Try, so an exception in any step skips every step after it.
        Try
            ' Each send-to-back goes below the ones before it, so after these four lines
            ' summary-complete tasks are lowest, followed by summaries, complete tasks and then
            ' tasks.
            GetSpecificTaskShapeRange(pres, slideID, "task").ZOrder(MsoZOrderCmd.msoSendToBack)
            GetSpecificTaskShapeRange(pres, slideID, "task complete").ZOrder(MsoZOrderCmd.msoSendToBack)
            GetSpecificTaskShapeRange(pres, slideID, "summary").ZOrder(MsoZOrderCmd.msoSendToBack)
            GetSpecificTaskShapeRange(pres, slideID, "summary complete").ZOrder(MsoZOrderCmd.msoSendToBack)
            Timeline.SendTimelineIncrementShapesBack(pres, slideID)
            Timeline.SendTimelineGridlineShapesBack(pres, slideID)
            ' Swimlanes are sent back after the timeline shapes, so they end up beneath them.
            Swimlane.SendSwimlanesToBack(pres, slideID)
            ' Each bring-to-front stacks above the previous one, so the later lines here end
            ' higher, with the status line on top of all.
            GetSpecificTaskShapeRange(pres, slideID, "progress bar").ZOrder(MsoZOrderCmd.msoBringToFront)
            GetSpecificTaskShapeRange(pres, slideID, "milestone complete").ZOrder(MsoZOrderCmd.msoBringToFront)
            GetSpecificTaskShapeRange(pres, slideID, "smilestone complete").ZOrder(MsoZOrderCmd.msoBringToFront)
            GetSpecificTaskShapeRange(pres, slideID, "fmilestone complete").ZOrder(MsoZOrderCmd.msoBringToFront)
            GetSpecificTaskShapeRange(pres, slideID, "milestone").ZOrder(MsoZOrderCmd.msoBringToFront)
            GetSpecificTaskShapeRange(pres, slideID, "smilestone").ZOrder(MsoZOrderCmd.msoBringToFront)
            GetSpecificTaskShapeRange(pres, slideID, "fmilestone").ZOrder(MsoZOrderCmd.msoBringToFront)
            GetSpecificTaskShapeRange(pres, slideID, "baseline reference task").ZOrder(MsoZOrderCmd.msoBringToFront)
            GetSpecificTaskShapeRange(pres, slideID, "other reference task").ZOrder(MsoZOrderCmd.msoBringToFront)
            GetSpecificTaskShapeRange(pres, slideID, "reference connector").ZOrder(MsoZOrderCmd.msoBringToFront)
            GetSpecificTaskShapeRange(pres, slideID, "deadline reference milestone").ZOrder(MsoZOrderCmd.msoBringToFront)
            GetSpecificTaskShapeRange(pres, slideID, "baseline reference milestone").ZOrder(MsoZOrderCmd.msoBringToFront)
            GetSpecificTaskShapeRange(pres, slideID, "other reference milestone").ZOrder(MsoZOrderCmd.msoBringToFront)
            StatusLine.BringStatusLineFoward(pres, slideID)
        Catch ex As Exception
            'various errors can cause this to error out
        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds chevron groups. Each chevron clip is paired with a partner clip of the same task
    ''' ID, if one exists, and the clips are grouped with the task's main shape. The group is then
    ''' renamed with the task fields plus a "Chevron both", "Chevron left" or "Chevron right"
    ''' suffix.
    ''' </summary>
    Private Shared Sub RegroupChevrons(ByVal pres As Presentation, ByVal slideID As Integer)

        Dim shp As Shape
        Dim shps() As Shape = Nothing
        Dim RefShp As Shape
        Dim i As Integer = 0
        Dim ii As Integer

        Dim TempGroup As Shape = Nothing
        For Each shp In pres.Slides.FindBySlideID(slideID).Shapes
            ' Reference chevrons are left out, so only task chevron clips are regrouped.
            If shp.Name.ToLower.Contains("chevron") And Not shp.Name.ToLower.Contains("reference") Then
                ReDim Preserve shps(i)
                shps(i) = shp
                i += 1
            End If
        Next

        If shps IsNot Nothing Then
            For i = 0 To UBound(shps)
                ' Clips already grouped are set to Nothing, which stops them being used a second
                ' time as either the outer clip or the partner.
                If shps(i) IsNot Nothing Then
                    ' Both clips are brought to the front before grouping, so they sit above the
                    ' task bar inside the group.
                    shps(i).ZOrder(MsoZOrderCmd.msoBringToFront)
                    For ii = 0 To UBound(shps)
                        If shps(ii) IsNot Nothing Then
                            ' A partner is another clip with the same task ID; the IsNot check
                            ' stops a clip from pairing with itself.
                            If GetTaskShapeID(shps(ii)) = GetTaskShapeID(shps(i)) And shps(ii) IsNot shps(i) Then
                                shps(ii).ZOrder(MsoZOrderCmd.msoBringToFront)
                                RefShp = GetTaskShapeByID(pres, slideID, GetTaskShapeID(shps(ii)))
                                If shps(ii).Name.ToLower.Contains("left") Then
                                    ' The left clip sits at the bar's left edge, and the other
                                    ' clip sits one bar-height in from the right end. For Left
                                    ' 100, Width 200 and Height 30, that is at 270.
                                    shps(ii).Left = RefShp.Left
                                    shps(i).Left = RefShp.Left + RefShp.Width - RefShp.Height
                                Else
                                    shps(i).Left = RefShp.Left
                                    shps(ii).Left = RefShp.Left + RefShp.Width - RefShp.Height
                                End If
                                TempGroup = pres.Slides.FindBySlideID(slideID).Shapes.Range(New String() {RefShp.Name, shps(i).Name, shps(ii).Name}).Group()
                                TempGroup.Name = "BRASATEC Task Shape," & GetTaskShapeID(RefShp) & "," & GetTaskShapePrimaryType(RefShp) & "," & GetTaskShapeStyle(RefShp) &
                                                 "," & GetTaskShapeStart(RefShp) & "," & GetTaskShapeFinish(RefShp) & ",Chevron both"
                                ' Carries the main shape's display dates and alternative text onto
                                ' the new group, so lookups by name still find the dates.
                                SetDisplayDatesInShapeName(RefShp, TempGroup)
                                TempGroup.AlternativeText = RefShp.AlternativeText
                                shps(ii) = Nothing
                                shps(i) = Nothing
                                ' Pushes the counter past the upper bound, so the inner search
                                ' ends after the first partner is found.
                                ii = 1000
                            End If
                        End If
                    Next
                    ' TempGroup is still Nothing only when no partner was found, so the clip is
                    ' grouped alone as a left or right chevron.
                    If TempGroup Is Nothing Then
                        RefShp = GetTaskShapeByID(pres, slideID, GetTaskShapeID(shps(i)))
                        TempGroup = pres.Slides.FindBySlideID(slideID).Shapes.Range(New String() {RefShp.Name, shps(i).Name}).Group()
                        If shps(i).Name.ToLower.Contains("chevron clip - left") Then
                            shps(i).Left = RefShp.Left
                            TempGroup.Name = "BRASATEC Task Shape," & GetTaskShapeID(RefShp) & "," & GetTaskShapePrimaryType(RefShp) & "," & GetTaskShapeStyle(RefShp) &
                                             "," & GetTaskShapeStart(RefShp) & "," & GetTaskShapeFinish(RefShp) & ",Chevron left"
                            SetDisplayDatesInShapeName(RefShp, TempGroup)
                            TempGroup.AlternativeText = RefShp.AlternativeText
                        Else
                            shps(i).Left = RefShp.Left + RefShp.Width - RefShp.Height
                            TempGroup.Name = "BRASATEC Task Shape," & GetTaskShapeID(RefShp) & "," & GetTaskShapePrimaryType(RefShp) & "," & GetTaskShapeStyle(RefShp) &
                                             "," & GetTaskShapeStart(RefShp) & "," & GetTaskShapeFinish(RefShp) & ",Chevron right"
                            SetDisplayDatesInShapeName(RefShp, TempGroup)
                            TempGroup.AlternativeText = RefShp.AlternativeText
                        End If
                        shps(i) = Nothing
                    End If
                    ' Cleared so the next clip's partner search starts with the "no partner"
                    ' state.
                    TempGroup = Nothing
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Collects the distinct primary types of the slide's tasks, ignoring gantt lines, connectors
    ''' and dependency links.
    ''' </summary>
    Public Shared Function GetAllCurrentTaskTypes(ByVal pres As Presentation, ByVal slideID As Integer) As String()

        ' Starts with a single empty slot, which the first type found overwrites. When no task
        ' matches, the result is that one-element array holding Nothing.
        Dim TaskTypes() As String = New String(0) {}
        Dim TaskTypeFound As String = CStr(False)

        Dim shp As Shape
        Dim PrimaryTaskShp As Shape
        Dim idNum As Integer = 0
        For Each shp In GetTaskShapeRange(pres, slideID)
            If Not shp.Name.ToLower.Contains("gantt") And Not shp.Name.ToLower.Contains("connector") _
            And Not shp.Name.ToLower.Contains("dependency link") Then
                PrimaryTaskShp = GetGroupedTaskMainShape(shp)
                ' Case-insensitive, so "Task" and "task" count once, keeping whichever spelling
                ' appeared first.
                If Not TaskTypes.Contains(GetTaskShapePrimaryType(PrimaryTaskShp), StringComparer.CurrentCultureIgnoreCase) Then
                    ReDim Preserve TaskTypes(idNum)
                    TaskTypes(idNum) = GetTaskShapePrimaryType(PrimaryTaskShp)
                    idNum += 1
                End If
            End If
        Next

        GetAllCurrentTaskTypes = TaskTypes

    End Function
#End Region

#Region "Get Reference Shapes"
    ''' <summary>
    ''' Looks the gantt line up by the exact name "BRASATEC Task Shape,&lt;id&gt;,Gantt Line". The
    ''' indexer throws when no shape has that name, which is turned into Nothing.
    ''' </summary>
    Public Shared Function GetTaskGanttLineShp(ByVal TaskShp As Shape) As Shape

        ' The slide is worked out from the shape itself, so callers need to pass only the task.
        Dim pres As Presentation = ShapeUtilities.GetShapePresentation(TaskShp)
        Dim slideID As Integer = ShapeUtilities.GetShapeSlideID(TaskShp)

        GetTaskGanttLineShp = Nothing

        Try
            GetTaskGanttLineShp = pres.Slides.FindBySlideID(slideID).Shapes(("BRASATEC Task Shape," & GetTaskShapeID(TaskShp) & ",Gantt Line"))
        Catch ex As Exception
            GetTaskGanttLineShp = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Returns every reference shape that shares the task's ID on the same slide. The result is
    ''' Nothing, not an empty array, when there are none.
    ''' </summary>
    Public Shared Function GetTaskReferenceShapes(ByVal TaskShp As Shape) As Shape()
        Dim pres As Presentation = ShapeUtilities.GetShapePresentation(TaskShp)
        Dim slideID As Integer = ShapeUtilities.GetShapeSlideID(TaskShp)
        Dim ReferenceShapes() As Shape = Nothing

        Dim shp As Shape
        Dim i As Integer = 0
        For Each shp In pres.Slides.FindBySlideID(slideID).Shapes
            ' A shape counts only when its name carries the task prefix and its primary type is a
            ' reference type.
            If ShapeIsSSITaskShape(shp) AndAlso
            ShapeIsSSIReferenceShape(shp) AndAlso
            GetTaskShapeID(shp) = GetTaskShapeID(TaskShp) Then
                ReDim Preserve ReferenceShapes(i)
                ReferenceShapes(i) = shp
                i += 1
            End If
        Next

        Return ReferenceShapes
    End Function

    ''' <summary>
    ''' True when the primary type is one of ReferenceTaskTypes, ignoring case; a Nothing shape
    ''' gives False.
    ''' </summary>
    Public Shared Function ShapeIsSSIReferenceShape(ByVal shp As Shape) As Boolean
        Dim Response As Boolean = False

        If shp IsNot Nothing Then
            If ReferenceTaskTypes.Contains(GetTaskShapePrimaryType(shp), StringComparer.CurrentCultureIgnoreCase) Then
                Response = True
            End If
        End If

        Return Response
    End Function

    ''' <summary>
    ''' Only the name decides this, case-insensitively; a Nothing shape gives False.
    ''' </summary>
    Public Shared Function ShapeIsSSITaskShape(ByVal shp As Shape) As Boolean
        Dim Response As Boolean = False
        If shp IsNot Nothing Then
            If shp.Name.ToLower.Contains("brasatec task shape") Then
                Response = True
            End If
        End If

        Return Response
    End Function

    ''' <summary>
    ''' Finds the connector between the task and each of its reference shapes by exact name. For
    ''' task ID 12 and reference shape Id 345, the name is the prefix followed by ",12,Reference
    ''' Connector,345".
    ''' </summary>
    Public Shared Function GetReferenceConnectorShapes(ByVal TaskShp As Shape) As Shape()
        Dim pres As Presentation = ShapeUtilities.GetShapePresentation(TaskShp)
        Dim slideID As Integer = ShapeUtilities.GetShapeSlideID(TaskShp)
        Dim refs() As Shape = GetTaskReferenceShapes(TaskShp)
        Dim ConnectorShape() As Shape = Nothing

        Dim i As Integer = 0
        If refs IsNot Nothing Then
            Dim ii As Integer
            For ii = 0 To UBound(refs)
                Try
                    ' Looking up a missing name throws, and the Catch skips that reference. The
                    ' result is Nothing when no connector is found.
                    If pres.Slides.FindBySlideID(slideID).Shapes(("BRASATEC Task Shape," & GetTaskShapeID(TaskShp) & ",Reference Connector," & refs(ii).Id)) IsNot Nothing Then
                        ReDim Preserve ConnectorShape(i)
                        ConnectorShape(i) = pres.Slides.FindBySlideID(slideID).Shapes(("BRASATEC Task Shape," & GetTaskShapeID(TaskShp) & ",Reference Connector," & refs(ii).Id))
                        i += 1
                    End If
                Catch ex As Exception
                End Try
            Next
        End If

        Return ConnectorShape

    End Function
#End Region


End Class

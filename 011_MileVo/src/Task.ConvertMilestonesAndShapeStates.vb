' Converts a milestone shape into a task or summary shape and provides helpers for task shapes on
' a slide. The conversion runs in a fixed order: it picks the target type from the shape's
' reference UIDs and its primary and secondary types, deletes the reference shapes, records the
' text formatting, replaces the shape, reapplies the formatting and type, and then fits the new
' shape to the slide's timeline. The other members find the earliest start or latest finish over a
' list of shapes, freeze or unfreeze selected task shapes, rebuild the date text on a shape and
' its Gantt text box, test style and clip state, and reset the shared clip fields.
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.VisualBasic.CompilerServices

Imports MileVo.Globals

Partial Public Class Task


    ''' <summary>
    ''' Returns the input shape unchanged when it is Nothing or is not a milestone type; otherwise
    ''' it returns the new shape, so callers must use the return value rather than the shape they
    ''' passed in.
    ''' </summary>
    Public Shared Function ConvertMilestoneToTaskOrSummary(MilestoneShape As PowerPoint.Shape, ConvertToTask As Boolean) As PowerPoint.Shape

        Dim shpRet As PowerPoint.Shape = MilestoneShape

        If MilestoneShape Is Nothing Then Return shpRet
        If Not IsTaskTypeAMilestoneType(MilestoneShape) Then Return shpRet

        ' The timeline is looked up from the original shape's presentation and slide before the
        ' shape is replaced.
        Dim tln As Timeline = Timeline.ReturnTimelineObject(MilestoneShape.Presentation, MilestoneShape.SlideID)

        Dim toType As String
        Dim UIDs() As Integer = GetTaskShapeMSPReferenceUIDs(MilestoneShape)

        If ConvertToTask = True Then
            toType = "Task"
        Else
            toType = "Summary"
        End If

        ' When reference UIDs exist, they override the flag-based choice. Exactly one UID with
        ' ConvertToTask gives "Task Complete" if the secondary type contains "complete"
        ' (case-insensitive), else "Task". A non-milestone primary type then wins whatever the
        ' flag is. Any other UID count, including an empty array, gives "Summary".
        If UIDs IsNot Nothing Then
            If UIDs.Length = 1 Then
                If ConvertToTask = True Then
                    If GetTaskShapeSecondaryType(MilestoneShape).ToLower.Contains("complete") Then
                        toType = "Task Complete"
                    Else
                        toType = "Task"
                    End If
                End If
                If Not Task.IsTaskTypeAMilestoneType(Task.GetTaskShapePrimaryType(MilestoneShape)) Then
                    toType = GetTaskShapePrimaryType(MilestoneShape)
                End If
            Else
                toType = "Summary"
            End If
        End If

        ' Reference shapes are deleted before the replacement is built.
        Dim refShapes() As PowerPoint.Shape = GetTaskReferenceShapes(MilestoneShape)
        If Not refShapes Is Nothing Then
            refShapes.ToList.ForEach(Sub(s) s.Delete())
        End If


        ' Formatting is captured from the milestone before the shape is replaced. It is reapplied
        ' to the new shape, with margins shifted by the change in size.
        Dim txtProps As New TextProperties(MilestoneShape, 0)

        Dim shpNew As PowerPoint.Shape = ShapeStyles.ConvertMilestoneShapeToTaskOrSummaryShape(MilestoneShape, toType)

        txtProps.SetTextProperties(shpNew)

        UpdateTaskType(shpNew, toType)

        If tln IsNot Nothing Then AdjustTaskToTimeline(tln, shpNew)
        Return shpNew

    End Function

    ''' <summary>
    ''' For a Nothing list, returns Date.MaxValue when asked for the start and Date.MinValue for the
    ''' finish, which are the neutral values for a later Min or Max.
    ''' </summary>
    Public Shared Function GetShapeListDateExtrema(shps As List(Of PowerPoint.Shape), start As Boolean) As Date
        If shps Is Nothing Then If start Then Return Date.MaxValue Else Return Date.MinValue
        If start Then
            Return (From Shape As PowerPoint.Shape In shps Select Task.GetTaskShapeStart(Shape)).Min
        Else
            Return (From Shape As PowerPoint.Shape In shps Select Task.GetTaskShapeFinish(Shape)).Max
        End If
    End Function

    Public Shared Sub SetSelectedShapesFrozenState(frozenState As Boolean)
        Dim shp As PowerPoint.ShapeRange = GetSelectedShapes()
        If shp Is Nothing Then Return
        Dim shpl As List(Of PowerPoint.Shape) = shp.ToList
        ' Keeps only shapes where TaskShapeIsNotATask is False, so non-task shapes in the
        ' selection are ignored.
        shpl = (From s As PowerPoint.Shape In shpl Where Not Task.TaskShapeIsNotATask(s)).ToList
        ' If no task shapes remain, the method returns without changing anything or showing a
        ' message.
        If Not shpl.Any Then Return
        shpl.ForEach(Sub(s) Task.SetFrozenState(s, frozenState))
        If frozenState Then
            MsgBox("Selected shapes have been frozen. These shapes will not move when you click the Distribute Vertical Spacing Button.", MsgBoxStyle.Information, "BRASATEC Presentation Professional")
        Else
            MsgBox("Selected shapes have been unfrozen.", MsgBoxStyle.Information, "BRASATEC Presentation Professional")
        End If
    End Sub

    ''' <summary>
    ''' Runs two passes: pass 0 on the given shape, and pass 1 on its Gantt text box when the shape
    ''' is formatted as Gantt, otherwise pass 1 is skipped. Because shp is reassigned in pass 1, the
    ''' Gantt check there still sees the original shape.
    ''' </summary>
    Public Shared Sub UpdateDisplayDates(shp As PowerPoint.Shape)
        Dim blnStartDateLeft As Boolean = False
        Dim blnStartDateRight As Boolean = False
        Dim blnFinishDateLeft As Boolean = False
        Dim blnFinishDateRight As Boolean = False

        If Task.TaskShapeIsEditable(shp) = False Then Return
        ' The four flags are reset at the start of each pass so that settings from the shape do
        ' not carry over to its text box.
        For i = 0 To 1
            blnStartDateLeft = False
            blnStartDateRight = False
            blnFinishDateLeft = False
            blnFinishDateRight = False
            If i = 1 Then
                If Task.TaskIsFormattedGantt(shp) = True Then
                    shp = Task.GetGanttTaskTextBox(shp)
                Else
                    shp = Nothing
                End If
            End If

            If shp IsNot Nothing Then
                ' Any exception in a pass is swallowed, leaving that shape's text as far as it
                ' got. The loop still continues to the next pass.
                Try
                    ' Only the exact values "start date left" or "finish date left" (any case)
                    ' turn on a date; any other value leaves both left flags False.
                    Select Case GetTaskLeftDisplayDate(shp).ToLower
                        Case "start date left"
                            blnStartDateLeft = True
                            blnFinishDateLeft = False
                        Case "finish date left"
                            blnStartDateLeft = False
                            blnFinishDateLeft = True
                        Case Else
                            'Just own date...
                    End Select

                    Select Case GetTaskRightDisplayDate(shp).ToLower
                        Case "start date right"
                            blnStartDateRight = True
                            blnFinishDateRight = False
                        Case "finish date right"
                            blnStartDateRight = False
                            blnFinishDateRight = True
                        Case Else
                            'Just own date...
                    End Select
                    ' Writes the main text back first, so AddTaskDates starts from the plain task
                    ' text.
                    Dim s As PowerPoint.Shape = Task.GetGroupedTaskMainShape(shp)
                    s.TextFrame.TextRange.Text = Task.GetTaskMainText(shp)
                    Task.AddTaskDates(shp, blnStartDateLeft, blnFinishDateLeft, blnStartDateRight, blnFinishDateRight, Task.GetTaskDisplayDateFormat(shp))
                Catch ex As Exception

                End Try


            End If
        Next
    End Sub


    Public Shared Function IsGroupedStyle(shp As PowerPoint.Shape) As Boolean
        If shp Is Nothing Then Return False
        ' True when the style name contains "w/bar" in any letter case.
        If GetTaskShapeStyle(shp).ToLower.Contains("w/bar") Then Return True Else Return False
    End Function

    Public Shared Function IsClipped(shp As PowerPoint.Shape) As Boolean
        If shp Is Nothing Then Return False
        If Not shp.HasGroupedItems Then Return False
        Dim shpl As List(Of PowerPoint.Shape) = shp.GroupItems.ToList
        ' The name match on "Chevron Clip" is case-sensitive; shapes without grouped items are
        ' never reported as clipped.
        If shpl.Any(Function(s) s.Name.Contains("Chevron Clip")) Then Return True Else Return False
    End Function

    ''' <summary>
    ''' These Shared fields keep their values across calls until reset here.
    ''' </summary>
    Public Shared Sub ResetClipAnswers()
        _applyClipToAll = False
        _clipAns = 0
    End Sub

End Class

' Places task and milestone rectangles on a PowerPoint timeline slide and sorts task shapes by
' their type string. CreateTaskShape finds the slide's Timeline, or builds one if the user agrees.
' It then turns dates into horizontal points through GetTaskLeft and GetTaskWidth, adds a
' rectangle, formats it and clips it when it crosses a timeline edge. Both position methods scale
' the timeline's SmallestIncrementWidth by how much of one increment a date span covers, counting
' day by day for month, quarter and year scales. The type tests lowercase the string first, so the
' case of stored type names makes no difference.
Imports Microsoft.Office
Imports Microsoft.Office.Interop

Partial Public Class Task

    Private Shared _applyClipToAll As Boolean
    Private Shared _clipAns As Integer

    ''' <summary>
    ''' The array literal builds a new array on each read, so a caller can change the result without
    ''' changing the list. It holds every name in ReferenceTaskTypes plus the helper shapes: chevron
    ''' clip, progress bar, Gantt line, Gantt text and dependency link.
    ''' </summary>
    Public Shared ReadOnly Property TaskShapesThatArentTasks As String()
        Get
            Return {"Reference Task", "Reference Milestone", "Baseline Reference Milestone", "Deadline Reference Milestone", "Other Reference Milestone", "Baseline Reference Task", "Other Reference Task", "Reference Connector", "Chevron Clip", "Progress Bar", "Gantt Line", "Gantt Text", "Dependency Link"}
        End Get
    End Property

    ''' <summary>
    ''' The same eight names that open TaskShapesThatArentTasks, in the same order.
    ''' </summary>
    Public Shared ReadOnly Property ReferenceTaskTypes As String()
        Get
            Return {"Reference Task", "Reference Milestone", "Baseline Reference Milestone", "Deadline Reference Milestone", "Other Reference Milestone", "Baseline Reference Task", "Other Reference Task", "Reference Connector"}
        End Get
    End Property

    ''' <summary>
    ''' Chevron Clip is the only name here that is not also in TaskShapesThatDontHaveDates, and
    ''' Reference Connector is the only reference type listed.
    ''' </summary>
    Public Shared ReadOnly Property TaskShapesThatCantHaveLegends As String()
        Get
            Return {"Reference Connector", "Progress Bar", "Gantt Line", "Gantt Text", "Chevron Clip", "Dependency Link"}
        End Get
    End Property

    ''' <summary>
    ''' Same as TaskShapesThatCantHaveLegends without Chevron Clip, so a chevron clip carries dates
    ''' even though it takes no legend.
    ''' </summary>
    Public Shared ReadOnly Property TaskShapesThatDontHaveDates As String()
        Get
            Return {"Reference Connector", "Progress Bar", "Gantt Line", "Gantt Text", "Dependency Link"}
        End Get
    End Property

    ''' <summary>
    ''' Returns False for any shape that ShapeIsSSITaskShape rejects, before the secondary type is
    ''' read; otherwise it applies the same name test as the string overload.
    ''' </summary>
    Public Shared Function IsTaskTypeAMilestoneType(TaskShape As PowerPoint.Shape) As Boolean

        IsTaskTypeAMilestoneType = False
        If ShapeIsSSITaskShape(TaskShape) = True Then
            Dim TaskType As String = GetTaskShapeSecondaryType(TaskShape)
            ' VB's Or evaluates every comparison, so the whole chain runs even after a match.
            ' Besides the ten exact names, any type whose lowercased text contains "/milestone"
            ' anywhere also counts.
            If TaskType.ToLower = "milestone" Or TaskType.ToLower = "milestone complete" Or _
               TaskType.ToLower = "smilestone" Or TaskType.ToLower = "smilestone complete" Or _
               TaskType.ToLower = "fmilestone" Or TaskType.ToLower = "fmilestone complete" Or _
               TaskType.ToLower = "reference milestone" Or TaskType.ToLower = "baseline reference milestone" Or _
               TaskType.ToLower = "deadline reference milestone" Or TaskType.ToLower = "other reference milestone" _
               Or TaskType.ToLower.Contains("/milestone") Then

                IsTaskTypeAMilestoneType = True
            End If
        End If
    End Function

    ''' <summary>
    ''' String form of the milestone test, used by CreateTaskShape where only the type name is
    ''' known. TaskType must not be Nothing, because ToLower is called on it. Example: "SMilestone
    ''' Complete" lowercases to "smilestone complete" and returns True.
    ''' </summary>
    Public Shared Function IsTaskTypeAMilestoneType(TaskType As String) As Boolean

        IsTaskTypeAMilestoneType = False

        If TaskType.ToLower = "milestone" Or TaskType.ToLower = "milestone complete" Or _
           TaskType.ToLower = "smilestone" Or TaskType.ToLower = "smilestone complete" Or _
           TaskType.ToLower = "fmilestone" Or TaskType.ToLower = "fmilestone complete" Or _
           TaskType.ToLower = "reference milestone" Or TaskType.ToLower = "baseline reference milestone" Or _
           TaskType.ToLower = "deadline reference milestone" Or TaskType.ToLower = "other reference milestone" _
           Or TaskType.ToLower.Contains("/milestone") Then

            IsTaskTypeAMilestoneType = True
        End If

    End Function

    ''' <summary>
    ''' True only for task, task complete, summary, baseline reference task and other reference
    ''' task, compared after lowercasing; "reference task" on its own and every milestone type
    ''' return False. TaskType must not be Nothing.
    ''' </summary>
    Public Shared Function IsTaskTypeATaskOrSummaryType(TaskType As String) As Boolean

        IsTaskTypeATaskOrSummaryType = False

        If TaskType.ToLower = "task" Or TaskType.ToLower = "task complete" Or _
           TaskType.ToLower = "summary" Or TaskType.ToLower = "baseline reference task" Or _
           TaskType.ToLower = "other reference task" Then

            IsTaskTypeATaskOrSummaryType = True
        End If

    End Function

    ''' <summary>
    ''' Shape form: a shape that fails ShapeIsSSITaskShape returns False without its type being
    ''' read.
    ''' </summary>
    Public Shared Function IsTaskTypeATaskOrSummaryType(TaskShape As PowerPoint.Shape) As Boolean

        IsTaskTypeATaskOrSummaryType = False
        If Task.ShapeIsSSITaskShape(TaskShape) = True Then
            Dim TaskType As String = Task.GetTaskShapeSecondaryType(TaskShape)
            If TaskType.ToLower = "task" Or TaskType.ToLower = "task complete" Or _
               TaskType.ToLower = "summary" Or TaskType.ToLower = "baseline reference task" Or _
               TaskType.ToLower = "other reference task" Then

                IsTaskTypeATaskOrSummaryType = True
            End If
        End If

    End Function

    ''' <summary>
    ''' Matches only the start and finish milestone variants and their complete forms; every type
    ''' that passes here also passes IsTaskTypeAMilestoneType.
    ''' </summary>
    Public Shared Function IsTaskTypeAStartOrFinishMilestone(TaskType As String) As Boolean

        IsTaskTypeAStartOrFinishMilestone = False

        If TaskType.ToLower = "smilestone" Or TaskType.ToLower = "fmilestone" Or _
           TaskType.ToLower = "smilestone complete" Or TaskType.ToLower = "fmilestone complete" Then

            IsTaskTypeAStartOrFinishMilestone = True
        End If

    End Function

    ''' <summary>
    ''' Shape form: a shape that fails ShapeIsSSITaskShape returns False without its type being
    ''' read.
    ''' </summary>
    Public Shared Function IsTaskTypeAStartOrFinishMilestone(TaskShape As PowerPoint.Shape) As Boolean

        IsTaskTypeAStartOrFinishMilestone = False
        If Task.ShapeIsSSITaskShape(TaskShape) = True Then
            Dim TaskType As String = Task.GetTaskShapeSecondaryType(TaskShape)
            If TaskType.ToLower = "smilestone" Or TaskType.ToLower = "fmilestone" Or _
               TaskType.ToLower = "smilestone complete" Or TaskType.ToLower = "fmilestone complete" Then

                IsTaskTypeAStartOrFinishMilestone = True
            End If
        End If

    End Function

    'TaskType should be one of the ShapeStyleName types, i.e., Task,
    'Milestone, Reference, Gantt Bar, Gantt Milestone, etc.
    Public Shared Function CreateTaskShape(Pres As PowerPoint.Presentation,
                                            SlideID As Integer,
                                            TaskType As String,
                                            TaskStart As Date,
                                            TaskFinish As Date,
                                            TaskText As String,
                                            TaskTopMargin As Double,
                                            TaskHeight As Double,
                                            TaskShapeStyles As ShapeStyles,
                        Optional DoNotClip As Boolean = False) As PowerPoint.Shape

        ' Every coordinate below comes from this timeline, so nothing can be placed until one
        ' exists on the slide.
        Dim existingTimeline As Timeline = Timeline.ReturnTimelineObject(Pres, SlideID)
        Dim CreatedTaskShape As PowerPoint.Shape = Nothing

        If existingTimeline Is Nothing Then
            Dim answer = MsgBox("A timeline does not exist on this slide for task shapes to be put on. Would you like to create one?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Presentation Professional")
            If answer = MsgBoxResult.Yes Then
                ' The suggested timeline is sized from this task's own start and finish, and
                ' CreateTimeline draws it on the slide before any positioning starts.
                existingTimeline = Timeline.ReturnSuggestedTimeline(Pres, SlideID, TaskStart, TaskFinish)
                existingTimeline.CreateTimeline(Pres, SlideID)
            Else
                ' Declining returns Nothing, so callers must check the result before using it.
                Return CreatedTaskShape
            End If
        End If

        ' Declared Long, so the Double results from GetTaskLeft and GetTaskWidth are rounded to
        ' whole points when assigned.
        Dim TaskLeft As Long
        Dim TaskWidth As Long

        ' Milestones are anchored on the finish date and drawn square, TaskHeight inches (72
        ' points each) on a side.
        If IsTaskTypeAMilestoneType(TaskType) Then
            TaskLeft = GetTaskLeft(existingTimeline, TaskFinish)
            TaskWidth = Math.Round(TaskHeight * 72)
            ' On monthly or coarser scales GetTaskLeft gives the start of the finish day. Adding
            ' one day's width (GetTaskWidth from finish to finish) and taking off half the
            ' milestone width centres the milestone on the end of that day. Example: a 62-point
            ' month slot in a 31-day month gives a day width of 2; a 0.25-inch milestone is 18
            ' wide, so left moves by 2 - 9 = -7.
            If Timeline.IsTimelineFormatMonthlyOrGreater(existingTimeline) Then
                TaskLeft += GetTaskWidth(existingTimeline, TaskFinish, TaskFinish)
                TaskLeft -= (TaskWidth / 2)
            End If
        Else
            ' Ordinary tasks start at the start date's position and span the start-to-finish
            ' width.
            TaskWidth = GetTaskWidth(existingTimeline, TaskStart, TaskFinish)
            TaskLeft = GetTaskLeft(existingTimeline, TaskStart)
        End If

        ' TaskHeight is in inches, hence the factor 72 to get points; the top edge comes from
        ' GetTaskTop with the given margin.
        CreatedTaskShape = Pres.Slides.FindBySlideID(SlideID).Shapes.AddShape(Core.MsoAutoShapeType.msoShapeRectangle,
                                        TaskLeft,
                                        GetTaskTop(existingTimeline, TaskTopMargin),
                                        TaskWidth,
                                        (TaskHeight * 72))

        CreatedTaskShape.TextFrame.TextRange.Text = TaskText


        Call FormatTaskShape(CreatedTaskShape, TaskShapeStyles, TaskType, TaskStart, TaskFinish)
        ' The shape is fetched again by its Id after formatting, so the returned reference is the
        ' one GetTaskShapeByID finds on the slide, not the one held before FormatTaskShape ran.
        CreatedTaskShape = GetTaskShapeByID(Pres, SlideID, CreatedTaskShape.Id)

        ' Only non-milestones that straddle a timeline edge are clipped. That means a start before
        ' the timeline start with a finish after it, or a finish after the timeline finish with a
        ' start before it. A task lying wholly outside the timeline, or wholly inside, is left as
        ' drawn.
        If DoNotClip = False Then
            'clip the shape if necessary
            If ((TaskStart < existingTimeline.Start And TaskFinish > existingTimeline.Start) Or (TaskFinish > existingTimeline.Finish And TaskStart < existingTimeline.Finish)) And
            IsTaskTypeAMilestoneType(TaskType) = False Then

                Call ClipTask(existingTimeline, CreatedTaskShape)
                ' Looked up again after ClipTask, this time through GetTaskShapeID, so the caller
                ' receives the shape as it stands on the slide after clipping.
                CreatedTaskShape = GetTaskShapeByID(Pres, SlideID, GetTaskShapeID(CreatedTaskShape))
            End If
        End If

        Return CreatedTaskShape

    End Function

    ''' <summary>
    ''' Converts a date span into points at the timeline's smallest interval. Hour and Day scales
    ''' work in minutes. Month, Quarter and Year scales add, for each calendar day, the slot width
    ''' divided by the length of the period holding that day, so each day is scaled by its own
    ''' month, quarter or year. Any other interval leaves the width at 0.
    ''' </summary>
    Public Shared Function GetTaskWidth(ExistingTimeline As Timeline, TaskStart As Date, TaskFinish As Date) As Double

        Dim SmallestIncrementWidth As Double = ExistingTimeline.SmallestIncrementWidth
        Dim TaskWidth As Double = 0

        Select Case ExistingTimeline.SmallestDateInterval

            Case DateInterval.Day
                ' A day slot divided by 1440 is one minute. One minute is added to the finish so
                ' the finish minute itself counts. Example: slot 20, from midnight to 23:59 the
                ' same day is 1440 minutes, so the width is 20.
                TaskWidth = (SmallestIncrementWidth / 1440) * DateAndTime.DateDiff(DateInterval.Minute, TaskStart, DateAndTime.DateAdd(DateInterval.Minute, 1, TaskFinish))

            Case DateInterval.Hour
                ' An hour slot divided by 60 per minute, with the same inclusive finish. Example:
                ' 9:00 to 10:59 is 120 minutes, which is two full slots.
                TaskWidth = (SmallestIncrementWidth / 60) * DateAndTime.DateDiff(DateInterval.Minute, TaskStart, DateAndTime.DateAdd(DateInterval.Minute, 1, TaskFinish))

            Case DateInterval.Month
                ' x runs from 0 up to the day difference, so both the start and the finish days
                ' are counted. Example: the first to the last day of a 31-day month loops 31 times
                ' adding slot/31, giving exactly one slot.
                For x As Long = 0 To DateAndTime.DateDiff(DateInterval.Day, TaskStart, TaskFinish)
                    Select Case DateAndTime.DateAdd(DateInterval.Day, x, TaskStart).Month
                        Case 1, 3, 5, 7, 8, 10, 12
                            TaskWidth += (SmallestIncrementWidth / 31)
                        Case 4, 6, 9, 11
                            TaskWidth += (SmallestIncrementWidth / 30)
                        Case 2
                            ' Any year divisible by 4 gives February 29 days here.
                            If DateAndTime.DateAdd(DateInterval.Day, x, TaskStart).Year Mod 4 = 0 Then
                                TaskWidth += (SmallestIncrementWidth / 29)
                            Else
                                TaskWidth += (SmallestIncrementWidth / 28)
                            End If
                    End Select
                Next

            Case DateInterval.Quarter
                For x As Long = 0 To DateAndTime.DateDiff(DateInterval.Day, TaskStart, TaskFinish)
                    ' Quarter lengths used: Q1 is 90 days, or 91 when the year is divisible by 4;
                    ' Q2 is 91; Q3 and Q4 are 92. Example: every day of Q2 adds slot/91, so the
                    ' full quarter measures one slot.
                    Select Case DateUtilities.GetQuarter(DateAndTime.DateAdd(DateInterval.Day, x, TaskStart))
                        Case 1
                            If DateAndTime.DateAdd(DateInterval.Day, x, TaskStart).Year Mod 4 = 0 Then
                                TaskWidth += (SmallestIncrementWidth / 91)
                            Else
                                TaskWidth += (SmallestIncrementWidth / 90)
                            End If
                        Case 2
                            TaskWidth += (SmallestIncrementWidth / 91)
                        Case 3, 4
                            TaskWidth += (SmallestIncrementWidth / 92)
                    End Select
                Next

            Case DateInterval.Year
                For x As Long = 0 To DateAndTime.DateDiff(DateInterval.Day, TaskStart, TaskFinish)
                    ' Each day adds slot/366 in a year divisible by 4 and slot/365 otherwise, so a
                    ' span crossing a year boundary mixes both rates.
                    If DateAndTime.DateAdd(DateInterval.Day, x, TaskStart).Year Mod 4 = 0 Then
                        TaskWidth += (SmallestIncrementWidth / 366)
                    Else
                        TaskWidth += (SmallestIncrementWidth / 365)
                    End If
                Next

        End Select

        Return TaskWidth

    End Function

    ''' <summary>
    ''' Returns the x position, in points, where a date falls. Inside the timeline range it finds
    ''' the slide's increment shape for that date and offsets from its Left. Outside the range it
    ''' extrapolates from the timeline's edges, using the same per-interval rates as GetTaskWidth.
    ''' </summary>
    Public Shared Function GetTaskLeft(existingTimeline As Timeline, TaskStart As Date) As Double

        Dim x As Integer
        Dim TaskLeft As Double = 0
        Dim Pres As PowerPoint.Presentation = existingTimeline.Presentation
        Dim SlideID As Integer = existingTimeline.SlideID

        ' The range test includes both ends, so dates equal to Start or Finish are placed using
        ' the slide's increment shapes.
        If TaskStart >= existingTimeline.Start And TaskStart <= existingTimeline.Finish Then
            For Each shape As PowerPoint.Shape In Pres.Slides.FindBySlideID(SlideID).Shapes
                ' Increment shapes are recognised by name alone: the name must contain "ssi
                ' timeline shape" and the lowercased DateInterval enum name, such as "day" or
                ' "month".
                If shape.Name.ToLower.Contains("ssi timeline shape") And shape.Name.ToLower.Contains(existingTimeline.SmallestDateInterval.ToString.ToLower) Then
                    ' The sixth comma-separated field of the name is read as the increment's date,
                    ' so matching names need at least six fields.
                    Dim CurrentTimelineDate As Date = Split(shape.Name, ",")(5)
                    Select Case existingTimeline.SmallestDateInterval
                        Case DateInterval.Hour
                            If TaskStart.Year = CurrentTimelineDate.Year And TaskStart.Month = CurrentTimelineDate.Month And TaskStart.Day = CurrentTimelineDate.Day And TaskStart.Hour = CurrentTimelineDate.Hour Then
                                ' The shape is matched on date and hour, and minutes are added at
                                ' slot/60 each. Example: a 30-point slot at 9:20 lands 10 points
                                ' right of the shape's Left.
                                TaskLeft = shape.Left + (existingTimeline.SmallestIncrementWidth / 60) * TaskStart.Minute
                                Exit For
                            End If
                        Case DateInterval.Day
                            If TaskStart.Year = CurrentTimelineDate.Year And TaskStart.Month = CurrentTimelineDate.Month And TaskStart.Day = CurrentTimelineDate.Day Then
                                ' The offset is hours at slot/24 plus minutes at slot/1440.
                                ' Example: a 24-point slot at 6:30 gives 6 + 0.5 = 6.5 points.
                                TaskLeft = shape.Left + (existingTimeline.SmallestIncrementWidth / 24) * TaskStart.Hour + (existingTimeline.SmallestIncrementWidth / 1440) * TaskStart.Minute
                                Exit For
                            End If
                        Case DateInterval.Month
                            If TaskStart.Year = CurrentTimelineDate.Year And TaskStart.Month = CurrentTimelineDate.Month Then
                                ' Multiplying by Day and then taking one day's share off gives an
                                ' offset of (Day - 1) days, so the first of the month sits at the
                                ' shape's Left. Example: a 62-point slot in a 31-day month on day
                                ' 10 gives 9 × 2 = 18 points.
                                Select Case TaskStart.Month
                                    Case 1, 3, 5, 7, 8, 10, 12
                                        TaskLeft = shape.Left + (existingTimeline.SmallestIncrementWidth / 31) * TaskStart.Day
                                        TaskLeft -= (existingTimeline.SmallestIncrementWidth / 31)
                                    Case 4, 6, 9, 11
                                        TaskLeft = shape.Left + (existingTimeline.SmallestIncrementWidth / 30) * TaskStart.Day
                                        TaskLeft -= (existingTimeline.SmallestIncrementWidth / 30)
                                    Case 2
                                        If DateAndTime.DateAdd(DateInterval.Day, x, TaskStart).Year Mod 4 = 0 Then
                                            TaskLeft = shape.Left + (existingTimeline.SmallestIncrementWidth / 29) * TaskStart.Day
                                            TaskLeft -= (existingTimeline.SmallestIncrementWidth / 29)
                                        Else
                                            TaskLeft = shape.Left + (existingTimeline.SmallestIncrementWidth / 28) * TaskStart.Day
                                            TaskLeft -= (existingTimeline.SmallestIncrementWidth / 28)
                                        End If
                                End Select
                                Exit For
                            End If
                        Case DateInterval.Quarter
                            ' Year and quarter are matched through Timeline.GetQuarter on both
                            ' months. The offset then multiplies by DateUtilities.GetDayOfQuarter
                            ' as returned, so that method's numbering decides where the first day
                            ' of a quarter lands.
                            If TaskStart.Year = CurrentTimelineDate.Year And Timeline.GetQuarter(TaskStart.Month) = Timeline.GetQuarter(CurrentTimelineDate.Month) Then
                                Select Case DateUtilities.GetQuarter(TaskStart)
                                    Case 1
                                        If DateAndTime.DateAdd(DateInterval.Day, x, TaskStart).Year Mod 4 = 0 Then
                                            TaskLeft = shape.Left + (existingTimeline.SmallestIncrementWidth / 91) * DateUtilities.GetDayOfQuarter(TaskStart)
                                        Else
                                            TaskLeft = shape.Left + (existingTimeline.SmallestIncrementWidth / 90) * DateUtilities.GetDayOfQuarter(TaskStart)
                                        End If
                                    Case 2
                                        TaskLeft = shape.Left + (existingTimeline.SmallestIncrementWidth / 91) * DateUtilities.GetDayOfQuarter(TaskStart)
                                    Case 3, 4
                                        TaskLeft = shape.Left + (existingTimeline.SmallestIncrementWidth / 92) * DateUtilities.GetDayOfQuarter(TaskStart)
                                End Select
                                Exit For
                            End If
                        Case DateInterval.Year
                            ' Each matching shape is one whole year, found by year alone; the
                            ' existing formula then spreads days across it.
                            If TaskStart.Year = CurrentTimelineDate.Year Then
                                If TaskStart.Year Mod 4 = 0 Then
                                    ' The offset here is DayOfYear less one multiplied by the slot width.
                                    TaskLeft = shape.Left + (existingTimeline.SmallestIncrementWidth / 366) * (TaskStart.DayOfYear - 1)
                                Else
                                    TaskLeft = shape.Left + (existingTimeline.SmallestIncrementWidth / 365) * (TaskStart.DayOfYear - 1)
                                End If
                                Exit For
                            End If
                    End Select
                End If
            Next
        Else
            ' Dates outside the range are measured from the timeline's edges rather than from any
            ' increment shape.
            Select Case TaskStart
                Case Is < existingTimeline.Start
                    Select Case existingTimeline.SmallestDateInterval
                        Case DateInterval.Hour
                            ' Before the start, LeftMargin is taken as the timeline's first
                            ' position, and the minutes back to Start are subtracted at slot/60
                            ' each.
                            TaskLeft = existingTimeline.LeftMargin _
                                    - (existingTimeline.SmallestIncrementWidth / 60) * DateAndTime.DateDiff(DateInterval.Minute, TaskStart, existingTimeline.Start)
                        Case DateInterval.Day
                            ' The same backward distance, at slot/1440 per minute for a day scale.
                            TaskLeft = existingTimeline.LeftMargin _
                                    - (existingTimeline.SmallestIncrementWidth / 1440) * DateAndTime.DateDiff(DateInterval.Minute, TaskStart, existingTimeline.Start)
                        Case DateInterval.Month
                            TaskLeft = existingTimeline.LeftMargin
                            ' Walks back one day at a time from Start, with x = 1 as the day
                            ' before, subtracting slot divided by the length of that day's month.
                            ' Example: a task two days before a timeline that starts just after a
                            ' 28-day February steps back twice by slot/28.
                            For x = 1 To DateAndTime.DateDiff(DateInterval.Day, TaskStart, existingTimeline.Start)
                                Select Case DateAndTime.DateAdd(DateInterval.Day, -x, existingTimeline.Start).Month
                                    Case 1, 3, 5, 7, 8, 10, 12
                                        TaskLeft -= (existingTimeline.SmallestIncrementWidth / 31)
                                    Case 4, 6, 9, 11
                                        TaskLeft -= (existingTimeline.SmallestIncrementWidth / 30)
                                    Case 2
                                        If DateAndTime.DateAdd(DateInterval.Day, -x, existingTimeline.Start).Year Mod 4 = 0 Then
                                            TaskLeft -= (existingTimeline.SmallestIncrementWidth / 29)
                                        Else
                                            TaskLeft -= (existingTimeline.SmallestIncrementWidth / 28)
                                        End If
                                End Select
                            Next
                        Case DateInterval.Quarter
                            TaskLeft = existingTimeline.LeftMargin
                            ' Backward walk by day, each step taking the slot share for the
                            ' quarter that day falls in.
                            For x = 1 To DateAndTime.DateDiff(DateInterval.Day, TaskStart, existingTimeline.Start)
                                Select Case DateUtilities.GetQuarter(DateAndTime.DateAdd(DateInterval.Day, -x, existingTimeline.Start))
                                    Case 1
                                        If DateAndTime.DateAdd(DateInterval.Day, -x, existingTimeline.Start).Year Mod 4 = 0 Then
                                            TaskLeft -= (existingTimeline.SmallestIncrementWidth / 91)
                                        Else
                                            TaskLeft -= (existingTimeline.SmallestIncrementWidth / 90)
                                        End If
                                    Case 2
                                        TaskLeft -= (existingTimeline.SmallestIncrementWidth / 91)
                                    Case 3, 4
                                        TaskLeft -= (existingTimeline.SmallestIncrementWidth / 92)
                                End Select
                            Next
                        Case DateInterval.Year
                            TaskLeft = existingTimeline.LeftMargin
                            ' Backward walk by day at slot/366 or slot/365, depending on that
                            ' day's year.
                            For x = 1 To DateAndTime.DateDiff(DateInterval.Day, TaskStart, existingTimeline.Start)
                                If DateAndTime.DateAdd(DateInterval.Day, -x, existingTimeline.Start).Year Mod 4 = 0 Then
                                    TaskLeft -= (existingTimeline.SmallestIncrementWidth / 366)
                                Else
                                    TaskLeft -= (existingTimeline.SmallestIncrementWidth / 365)
                                End If
                            Next
                    End Select

                Case Is > existingTimeline.Finish
                    Select Case existingTimeline.SmallestDateInterval
                        Case DateInterval.Hour
                            ' After the finish, the timeline's right edge is the slide width less
                            ' RightMargin, and the minutes past Finish are added at slot/60 each.
                            TaskLeft = Pres.PageSetup.SlideWidth - existingTimeline.RightMargin _
                                    + (existingTimeline.SmallestIncrementWidth / 60) * DateAndTime.DateDiff(DateInterval.Minute, existingTimeline.Finish, TaskStart)
                        Case DateInterval.Day
                            ' The same forward distance, at slot/1440 per minute for a day scale.
                            TaskLeft = Pres.PageSetup.SlideWidth - existingTimeline.RightMargin _
                                    + (existingTimeline.SmallestIncrementWidth / 1440) * DateAndTime.DateDiff(DateInterval.Minute, existingTimeline.Finish, TaskStart)
                        Case DateInterval.Month
                            TaskLeft = Pres.PageSetup.SlideWidth - existingTimeline.RightMargin
                            ' Walks forward one day at a time from Finish, with x = 1 as the day
                            ' after, adding the slot share for each day's month.
                            For x = 1 To DateAndTime.DateDiff(DateInterval.Day, existingTimeline.Finish, TaskStart)
                                Select Case DateAndTime.DateAdd(DateInterval.Day, x, existingTimeline.Finish).Month
                                    Case 1, 3, 5, 7, 8, 10, 12
                                        TaskLeft += (existingTimeline.SmallestIncrementWidth / 31)
                                    Case 4, 6, 9, 11
                                        TaskLeft += (existingTimeline.SmallestIncrementWidth / 30)
                                    Case 2
                                        If DateAndTime.DateAdd(DateInterval.Day, x, existingTimeline.Finish).Year Mod 4 = 0 Then
                                            TaskLeft += (existingTimeline.SmallestIncrementWidth / 29)
                                        Else
                                            TaskLeft += (existingTimeline.SmallestIncrementWidth / 28)
                                        End If
                                End Select
                            Next
                        Case DateInterval.Quarter
                            TaskLeft = Pres.PageSetup.SlideWidth - existingTimeline.RightMargin
                            ' Forward walk by day, each step adding the slot share for that day's
                            ' quarter.
                            For x = 1 To DateAndTime.DateDiff(DateInterval.Day, existingTimeline.Finish, TaskStart)
                                Select Case DateUtilities.GetQuarter(DateAndTime.DateAdd(DateInterval.Day, x, existingTimeline.Finish))
                                    Case 1
                                        If DateAndTime.DateAdd(DateInterval.Day, x, existingTimeline.Finish).Year Mod 4 = 0 Then
                                            TaskLeft += (existingTimeline.SmallestIncrementWidth / 91)
                                        Else
                                            TaskLeft += (existingTimeline.SmallestIncrementWidth / 90)
                                        End If
                                    Case 2
                                        TaskLeft += (existingTimeline.SmallestIncrementWidth / 91)
                                    Case 3, 4
                                        TaskLeft += (existingTimeline.SmallestIncrementWidth / 92)
                                End Select
                            Next
                        Case DateInterval.Year
                            TaskLeft = Pres.PageSetup.SlideWidth - existingTimeline.RightMargin
                            ' Forward walk by day at slot/366 or slot/365, depending on that day's
                            ' year.
                            For x = 1 To DateAndTime.DateDiff(DateInterval.Day, existingTimeline.Finish, TaskStart)
                                If DateAndTime.DateAdd(DateInterval.Day, x, existingTimeline.Finish).Year Mod 4 = 0 Then
                                    TaskLeft += (existingTimeline.SmallestIncrementWidth / 366)
                                Else
                                    TaskLeft += (existingTimeline.SmallestIncrementWidth / 365)
                                End If
                            Next

                    End Select
            End Select
        End If

        ' Stays 0 when the date is in range but no increment shape on the slide matched it.
        Return TaskLeft

    End Function

End Class

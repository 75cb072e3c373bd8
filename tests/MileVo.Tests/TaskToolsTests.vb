Imports Xunit

''' <summary>Job 19: the task tools pane is WPF, so its add and edit steps are run here as the pane runs them.</summary>
Public Class TaskToolsTests

    <Fact>
    Public Sub AddsATaskByHandOnTheTimelineAtItsDatesInTheLegendStyle()
        Dim slide = AddIn.Start() : AddIn.Import(slide)
        ' The styles are copied from the slide's Task legend entry, so the new shape should match
        ' that legend's fill.
        Dim styles As New MileVo.ShapeStyles(AddIn.LegendOf(slide, "Task"))
        ' These dates are expected to give the same left edge and width as Architecture, which
        ' makes that shape the reference for the new one's geometry.
        Dim added = MileVo.Task.CreateTaskShape(slide.Presentation, slide.SlideID, "Task", #1/13/2025 8:00AM#, #1/15/2025 5:00PM#, "Review", 0.1, 0.15, styles)

        Dim architecture = AddIn.Named(slide, "Architecture")
        Assert.Equal("Review", added.TextFrame.TextRange.Text)
        Assert.Equal(architecture.Left, added.Left, 0)
        Assert.Equal(architecture.Width, added.Width, 0)
        Assert.Equal(10.8, added.Height, 1)
        Assert.Equal(architecture.Fill.ForeColor.RGB, added.Fill.ForeColor.RGB)
        ' The finish is read back from the shape, so the shape stores its own finish date.
        Assert.Equal(#1/15/2025 5:00PM#, MileVo.Task.GetTaskShapeFinish(added))
    End Sub

    <Fact>
    Public Sub EditsATasksFinishAndTextAndRedrawsItOnTheTimeline()
        Dim slide = AddIn.Start() : AddIn.Import(slide)
        Dim shape = AddIn.Named(slide, "Architecture")
        shape.TextFrame.TextRange.Text = "Design work"
        ' Changing the stored finish does not move the shape by itself. AdjustTaskToTimeline
        ' redraws it against the slide's timeline object.
        MileVo.Task.UpdateTaskShapeFinishDate(shape, #1/17/2025 5:00PM#)
        MileVo.Task.AdjustTaskToTimeline(MileVo.Timeline.ReturnTimelineObject(slide.Presentation, slide.SlideID), shape)

        Assert.Equal(#1/17/2025 5:00PM#, MileVo.Task.GetTaskShapeFinish(shape))
        ' Only the finish changed, so the left edge is expected to stay at 230 points.
        Assert.Equal(230, shape.Left, 0)
        ' Through the end of 17 January: one day (408.25 / 31) past Backend's start on the 17th.
        Assert.Equal(AddIn.Named(slide, "Backend").Left + 408.25 / 31, shape.Left + shape.Width, 0)
    End Sub

    <Fact>
    Public Sub ConvertsASelectedTaskToAFinishMilestoneAtItsFinishDate()
        Dim slide = AddIn.Start() : AddIn.Import(slide)
        ' Backend's right edge is saved before the conversion, because the conversion reshapes
        ' this same named shape.
        Dim finish = AddIn.Named(slide, "Backend").Left + AddIn.Named(slide, "Backend").Width
        AddIn.SelectTasks(slide, "Backend")
        MileVo.Task.ConvertSelectedTaskShapesToStartOrFinishMilestones(True)

        Dim milestone = AddIn.Named(slide, "Backend")
        Assert.Equal("FMilestone", MileVo.Task.GetTaskShapeType(milestone))
        Assert.Equal(Microsoft.Office.Core.MsoAutoShapeType.msoShapeDiamond, milestone.AutoShapeType)
        Assert.Equal(milestone.Height, milestone.Width, 1)
        ' The diamond is square and centred on the old right edge, which is where the task
        ' finished.
        Assert.Equal(finish, milestone.Left + milestone.Width / 2, 0)
    End Sub

    <Fact>
    Public Sub ConvertsASelectedMilestoneToATask()
        Dim slide = AddIn.Start() : AddIn.Import(slide)
        AddIn.SelectTasks(slide, "Design Review")
        ' With True, the milestone becomes a plain task: a rectangle filled from the Task legend
        ' entry.
        MileVo.Task.ConvertSelectedMilestoneShapesTasksOrSummaries(True)

        Dim task = AddIn.Named(slide, "Design Review")
        Assert.Equal("Task", MileVo.Task.GetTaskShapeType(task))
        Assert.Equal(Microsoft.Office.Core.MsoAutoShapeType.msoShapeRectangle, task.AutoShapeType)
        Assert.Equal(AddIn.LegendOf(slide, "Task").Fill.ForeColor.RGB, task.Fill.ForeColor.RGB)
    End Sub

End Class

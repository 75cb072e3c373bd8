Imports Xunit
Imports PowerPoint = Microsoft.Office.Interop.PowerPoint

''' <summary>Job 24: the timeline tools pane (WPF) remakes the timeline with these steps; the change display gallery.</summary>
Public Class TimelineAndDisplayTests

    <Fact>
    Public Sub RemakesTheTimelineWithALaterFinishAndRedrawsTheTasksOnIt()
        Dim slide = AddIn.Start() : AddIn.Import(slide)
        Dim pres = slide.Presentation, id = slide.SlideID
        ' The old timeline object is read before it is destroyed, so its settings can build the
        ' new one.
        Dim old = MileVo.Timeline.ReturnTimelineObject(pres, id)
        Dim before = AddIn.Named(slide, "Backend")
        ' Backend's left edge and width are kept for comparison after the tasks are redrawn.
        Dim left = before.Left, width = before.Width
        MileVo.Timeline.DestroyTimeline(pres, id)
        ' Every setting is copied from the old timeline except the finish, which moves 31 days
        ' later. The grid height goes in as inches in a string, converted from points by dividing
        ' by 72.
        Dim made As New MileVo.Timeline(old.Start, old.Finish.AddDays(31), old.LeftMargin, old.RightMargin, old.TopMargin, old.IncrementHeight, old.HasYearLabels,
                                        old.TimelineFormat, old.HasContrastingShades, old.QuarterFormat, old.MonthFormat, old.DayFormat, old.HourFormat, old.HasVerticalGrid,
                                        CStr(old.VerticalGridHeight / 72), old.GLFrequency, old.GridLineColorRGB, New MileVo.ShapeStyles(AddIn.LegendOf(slide, "Timeline")))
        made.CreateTimeline(pres, id)
        made.SendTimelineIncrementShapesBack()
        ' The later finish must count as a timescale change, since that is the case in which the
        ' tasks get redrawn.
        Assert.True(MileVo.Timeline.TimelineMovedOrChangedTimescale(old, made))
        ' The user answers Yes to redrawing the tasks on it.
        MileVo.Task.UpdateAllTaskShapesToTimeline(made)

        Assert.Equal(old.Finish.AddDays(31), MileVo.Timeline.ReturnTimelineObject(pres, id).Finish)
        ' Three months now share the width two had.
        Dim backend = AddIn.Named(slide, "Backend")
        ' Worked example: two months' width now holds three months, so Backend's offset from the
        ' left margin shrinks to two thirds, and so does its width.
        Assert.Equal(old.LeftMargin + (left - old.LeftMargin) * 2 / 3, backend.Left, 0.5)
        Assert.Equal(width * 2 / 3, backend.Width, 0.5)
    End Sub

    <Fact>
    Public Sub DisplaysAllTasksAsGanttRowsAndBackAsWaterfall()
        Dim slide = AddIn.Start() : AddIn.Import(slide)
        Dim backend = AddIn.Named(slide, "Backend")
        ' The gallery's Gantt button, behind its licence and old-version checks.
        MileVo.Task.CleanTaskShapes(slide.Presentation, slide.SlideID)
        MileVo.GanttFormatter.FormattAllTasksAsGantt(slide.Presentation, slide.SlideID)

        ' The task's text moves into a label left of the timeline, over a line across the slide below the task.
        Dim label = slide.Shapes("BRASATEC Task Shape," & backend.Id & ",Gantt Text"), line = slide.Shapes("BRASATEC Task Shape," & backend.Id & ",Gantt Line")
        Assert.Equal("Backend", label.TextFrame.TextRange.Text)
        ' The label's right edge meets the timeline's left margin, which puts the task text to the
        ' left of the grid.
        Assert.Equal(MileVo.Timeline.ReturnTimelineObject(slide.Presentation, slide.SlideID).LeftMargin, label.Left + label.Width, 1)
        Assert.Equal("", backend.TextFrame.TextRange.Text)
        Assert.True(line.Top > backend.Top + backend.Height)

        MileVo.Task.CleanTaskShapes(slide.Presentation, slide.SlideID)
        ' The task shapes are cleaned again before switching, as before the Gantt format.
        MileVo.GanttFormatter.FormattAllTasksAsWaterfall(slide.Presentation, slide.SlideID)
        Assert.Equal("Backend", backend.TextFrame.TextRange.Text)
        ' After the waterfall format, the text is back in the task shape and no shape name carries
        ' a Gantt suffix.
        Assert.DoesNotContain(slide.Shapes.Cast(Of PowerPoint.Shape), Function(s) s.Name.Contains(",Gantt "))
    End Sub

    <Fact>
    Public Sub SuggestsTheSavedQuarterlyFormatForAThreeYearSpan()
        Dim slide = AddIn.Start()
        ' The saved default format is set first. A span of almost three years is then expected to
        ' return that same format as the suggestion.
        AddIn.Pro.Defaults.TimelineDefaults.TimelineFormat = "Quarterly"
        Dim suggested = MileVo.Timeline.ReturnSuggestedTimeline(slide.Presentation, slide.SlideID, #1/15/2025#, #12/15/2027#)
        Assert.Equal("Quarterly", suggested.TimelineFormat)
    End Sub

    <Fact>
    Public Sub PutsATaskOnAYearlyTimelineAtItsDayOfTheYearAndMakesAMissingTimelineOnItsSlide()
        Dim slide = AddIn.Start() : AddIn.Import(slide)
        Dim pres = slide.Presentation, id = slide.SlideID
        Dim old = MileVo.Timeline.ReturnTimelineObject(pres, id)
        MileVo.Timeline.DestroyTimeline(pres, id)
        ' The old settings and dates are kept and only the format becomes "Yearly", so each task
        ' is placed by its day of the year.
        Dim made As New MileVo.Timeline(old.Start, old.Finish, old.LeftMargin, old.RightMargin, old.TopMargin, old.IncrementHeight, old.HasYearLabels,
                                        "Yearly", old.HasContrastingShades, old.QuarterFormat, old.MonthFormat, old.DayFormat, old.HourFormat, old.HasVerticalGrid,
                                        CStr(old.VerticalGridHeight / 72), old.GLFrequency, old.GridLineColorRGB, New MileVo.ShapeStyles(AddIn.LegendOf(slide, "Timeline")))
        made.CreateTimeline(pres, id)
        MileVo.Task.UpdateAllTaskShapesToTimeline(made)

        ' Backend runs from 17 to 30 January 2025: 16 day slots in, 14 slots wide.
        Dim backend = AddIn.Named(slide, "Backend"), slot = made.SmallestIncrementWidth / 365
        Assert.Equal(made.LeftMargin + 16 * slot, backend.Left, 0.5)
        Assert.Equal(14 * slot, backend.Width, 0.5)

        ' With the timeline gone and another slide active, adjusting the tasks makes a timeline on their own slide.
        MileVo.Timeline.DestroyTimeline(pres, id)
        ' Making the new blank slide active means that a timeline built on the active slide would
        ' land on the wrong slide.
        Dim other = pres.Slides.Add(pres.Slides.Count + 1, PowerPoint.PpSlideLayout.ppLayoutBlank)
        other.Select()
        ' The slide ID passed in decides where the missing timeline is made. The checks expect a
        ' timeline on the task slide and none on the active one.
        MileVo.Task.CheckTimelineAndAdjustShapes(pres, id, old.Start, old.Finish)
        Assert.NotNull(MileVo.Timeline.ReturnTimelineObject(pres, id))
        Assert.Null(MileVo.Timeline.ReturnTimelineObject(pres, other.SlideID))
    End Sub

End Class

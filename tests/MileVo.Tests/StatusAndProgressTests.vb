Imports System.Windows.Forms
Imports Xunit
Imports PowerPoint = Microsoft.Office.Interop.PowerPoint

''' <summary>Job 22: status date, Gantt line colour, progress on track, freeze, override task types, unlink from MS Project.</summary>
Public Class StatusAndProgressTests

    <Fact>
    Public Sub DrawsOneStatusLineDownTheGridAtTheStatusDate()
        Dim slide = AddIn.Start() : AddIn.Import(slide)
        ' The status date form hosts a WPF colour picker, so its add button's step is run here.
        MileVo.StatusLine.AddStatusLine(#1/10/2025#, "Solid", 1, RGB(0, 0, 255))
        ' The Single lookup below expects one status line after two adds, so each add replaces the
        ' last. The style, weight and colour checked are the second call's.
        MileVo.StatusLine.AddStatusLine(#1/21/2025#, "Dotted", 2, RGB(255, 0, 0))

        Dim line = slide.Shapes.Cast(Of PowerPoint.Shape).Single(Function(s) s.Name.StartsWith("BRASATEC Status Line Shape"))
        ' The expected left edge is the grid's left at 72 points plus twenty day widths of 408.25
        ' / 31 points, which places 21 January twenty days after 1 January.
        Assert.Equal(72 + 20 * 408.25 / 31, line.Left, 2)
        ' Zero width and a span from 72 to 504 points make a vertical line down the whole grid.
        ' "Dotted" maps to the round-dot dash style checked below.
        Assert.Equal(0, line.Width)
        Assert.Equal(72, line.Top, 1)
        Assert.Equal(504, line.Top + line.Height, 1)
        Assert.Equal(Microsoft.Office.Core.MsoLineDashStyle.msoLineRoundDot, line.Line.DashStyle)
        Assert.Equal(2, line.Line.Weight)
        Assert.Equal(RGB(255, 0, 0), line.Line.ForeColor.RGB)
        ' The date is read back from the line shape itself, so the shape has to carry its own
        ' status date.
        Assert.Equal(#1/21/2025#, MileVo.StatusLine.GetStatusLineDate(line))
    End Sub

    <Fact>
    Public Sub RedrawsTheStatusLineOfTheSlideAskedForNotOfTheActiveOne()
        Dim first = AddIn.Start() : AddIn.Import(first)
        MileVo.StatusLine.AddStatusLine(#1/21/2025#, "Solid", 1, 0)
        ' A second slide, with its own status line, becomes the active one. The redraw must
        ' therefore use the presentation and slide ID passed to it, so each slide keeps its own
        ' date.
        Dim second = AddIn.Start() : AddIn.Import(second)
        MileVo.StatusLine.AddStatusLine(#1/10/2025#, "Solid", 1, 0)

        MileVo.StatusLine.ReDrawStatusLine(first.Presentation, first.SlideID)
        Assert.Equal(#1/21/2025#, MileVo.StatusLine.GetStatusLineDate(MileVo.StatusLine.GetStatusLineShape(first.Presentation, first.SlideID)))
        Assert.Equal(#1/10/2025#, MileVo.StatusLine.GetStatusLineDate(MileVo.StatusLine.GetStatusLineShape(second.Presentation, second.SlideID)))
    End Sub

    ''' <summary>Bars of 20% on Backend (17 to 30 January) and Frontend (21 to 30 January), a status line on 24 January.</summary>
    Private Shared Function WithProgressBars() As PowerPoint.Slide
        Dim slide = AddIn.Start() : AddIn.Import(slide)
        ' Each bar is green at 20 percent complete. The two text arguments are passed as they
        ' stand.
        Dim bar = New MileVo.ProgressBar(Drawing.Color.Green.ToArgb(), 20, "middle of the task", "none")
        bar.CreateProgressBarShape(AddIn.Named(slide, "Backend"))
        bar.CreateProgressBarShape(AddIn.Named(slide, "Frontend"))
        MileVo.StatusLine.AddStatusLine(#1/24/2025 5:00PM#, "Solid", 1, 0)
        Return slide
    End Function

    Private Shared Function BarOf(slide As PowerPoint.Slide, task As String) As PowerPoint.Shape
        Return MileVo.ProgressBar.GetTaskProgressBarShape(AddIn.Named(slide, task))
    End Function

    <Fact>
    Public Sub MarksAllProgressBarsOnTrackToTheStatusDate()
        Dim slide = WithProgressBars()
        ' True applies the change to every progress bar on the slide. The next test passes False,
        ' which limits it to the selected bars.
        Assert.True(MileVo.ProgressBar.ForceProgressBarsToStatusLine(slide.Presentation, slide.SlideID, True))

        ' Whole days from the start to the status date over whole days of the task: 7 / 13 and 3 / 9.
        Assert.Equal(54, MileVo.ProgressBar.GetProgressBarPctComplete(BarOf(slide, "Backend")))
        ' The 7 / 13 for Backend is about 0.538, which rounds to 54 percent, so its bar is 0.54 of
        ' the 184-point task. Frontend's 3 / 9 rounds to 33 percent and gives 0.33 of 132 points.
        Assert.Equal(184 * 0.54, BarOf(slide, "Backend").Width, 2)
        Assert.Equal(132 * 0.33, BarOf(slide, "Frontend").Width, 2)
        ' Only the bar's width changes. It keeps its task's left edge.
        Assert.Equal(AddIn.Named(slide, "Frontend").Left, BarOf(slide, "Frontend").Left)
    End Sub

    <Fact>
    Public Sub MarksOnlyTheSelectedProgressBarsOnTrack()
        Dim slide = WithProgressBars()
        ' Selecting Frontend's bar, not its task shape, marks it for the selected-only mode.
        BarOf(slide, "Frontend").Select()
        Assert.True(MileVo.ProgressBar.ForceProgressBarsToStatusLine(slide.Presentation, slide.SlideID, False))

        Assert.Equal(132 * 0.33, BarOf(slide, "Frontend").Width, 2)
        ' Backend's bar keeps its first 20 percent, which shows that unselected bars are left
        ' alone.
        Assert.Equal(184 * 0.2, BarOf(slide, "Backend").Width, 2)
    End Sub

    <Fact>
    Public Sub MarksABarOnTrackAtZeroWhenTheStatusDateIsBeforeItsTask()
        Dim slide = WithProgressBars()
        ' The new status line replaces the 24 January one, so the status date is now 20 January.
        MileVo.StatusLine.AddStatusLine(#1/20/2025 5:00PM#, "Solid", 1, 0)
        Assert.True(MileVo.ProgressBar.ForceProgressBarsToStatusLine(slide.Presentation, slide.SlideID, True))

        ' Frontend starts on 21 January, after the status date.
        Assert.Equal(0, MileVo.ProgressBar.GetProgressBarPctComplete(BarOf(slide, "Frontend")))
        ' (20 − 21) / 9 would be negative, but the expected result is zero percent and a
        ' zero-width bar.
        Assert.Equal(0, BarOf(slide, "Frontend").Width, 2)
    End Sub

    <Fact>
    Public Sub ColoursEveryGanttLineInThePickedColour()
        Dim slide = AddIn.Start() : AddIn.Import(slide)
        ' Formatting as Gantt first makes the Gantt lines that the colour command then recolours.
        MileVo.GanttFormatter.FormattAllTasksAsGantt(slide.Presentation, slide.SlideID)
        ' The second delegate receives the colour picker dialog that the command opens and plays
        ' the user's part in it.
        Modals.Answering(Sub() MileVo.GanttFormatter.ColorAllGanttLines(slide.Presentation, slide.SlideID),
                         Sub(picker)
                             Const inner = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
                             ' OnClick is protected, so it is invoked by reflection to click the
                             ' second standard colour label the way a user would. The check below
                             ' expects red.
                             GetType(Control).GetMethod("OnClick", inner).Invoke(picker.Controls.Find("lblStandardColor2", True)(0), {EventArgs.Empty})
                             ' Under Mono a button's DialogResult closes the dialog before its click handler runs, so OK's handler is run alone.
                             picker.GetType().GetMethod("btnOK_Click", inner).Invoke(picker, {Nothing, EventArgs.Empty})
                         End Sub)

        ' The lines are found by their task shape type, not by their name. The sample schedule
        ' gives twelve of them.
        Dim lines = slide.Shapes.Cast(Of PowerPoint.Shape).Where(Function(s) MileVo.Task.GetTaskShapeType(s).Contains("Gantt Line")).ToList()
        Assert.Equal(12, lines.Count)
        Assert.All(lines, Sub(l) Assert.Equal(RGB(255, 0, 0), l.Line.ForeColor.RGB))
    End Sub

    <Fact>
    Public Sub FrozenTasksStayPutWhenSpacingUntilUnfrozen()
        Dim slide = AddIn.Start() : AddIn.Import(slide)
        ' A top of 320 points is a place that even spacing would move, so the task staying there
        ' shows the freeze held.
        AddIn.Named(slide, "Backend").Top = 320
        AddIn.SelectTasks(slide, "Backend")
        Modals.Answering(Sub() MileVo.Task.SetSelectedShapesFrozenState(True))
        MileVo.Task.EvenVertialSpacingToTheEndOfTimelineGrid(slide.Presentation, slide.SlideID)
        Assert.Equal(320, AddIn.Named(slide, "Backend").Top, 1)

        AddIn.SelectTasks(slide, "Backend")
        Modals.Answering(Sub() MileVo.Task.SetSelectedShapesFrozenState(False))
        MileVo.Task.EvenVertialSpacingToTheEndOfTimelineGrid(slide.Presentation, slide.SlideID)
        ' Once the task is unfrozen, spacing moves Backend to its evenly spaced place at about
        ' 305.85 points.
        Assert.Equal(305.85, AddIn.Named(slide, "Backend").Top, 0.01)
    End Sub

    <Fact>
    Public Sub OverridesTheSelectedTasksTypeInItsLegendStyle()
        Dim slide = AddIn.Start() : AddIn.Import(slide)
        AddIn.SelectTasks(slide, "Backend")
        Using form As New MileVo.frmUpdateTaskTypes
            ' The form is shown before the click because a hidden button ignores PerformClick.
            form.Show()
            form.Controls.Find("cboTaskTypes", True)(0).Text = "Summary"
            CType(form.Controls.Find("btnUpdateTaskTypes", True)(0), Button).PerformClick()
        End Using

        Dim backend = AddIn.Named(slide, "Backend")
        Assert.Equal("Summary", MileVo.Task.GetTaskShapeType(backend))
        ' The overridden task takes the fill of the Summary legend entry, while the unselected
        ' Frontend keeps its Task type.
        Assert.Equal(AddIn.LegendOf(slide, "Summary").Fill.ForeColor.RGB, backend.Fill.ForeColor.RGB)
        Assert.Equal("Task", MileVo.Task.GetTaskShapeType(AddIn.Named(slide, "Frontend")))
    End Sub

    <Fact>
    Public Sub UnlinksTheSelectedTaskFromMSProject()
        Dim slide = AddIn.Start() : AddIn.Import(slide)
        AddIn.SelectTasks(slide, "Backend")
        ' The text returned is the message the command shows when it finishes.
        Assert.Equal("Task shapes have been unlinked from Microsoft Project.", Modals.Answering(AddressOf MileVo.Task.UnlinkSelectedTaskShapesFromMSProject))

        Assert.Equal("", AddIn.Named(slide, "Backend").AlternativeText)
        ' Unlinking clears the selected shape's alternative text, which holds the link IDs.
        ' Frontend's link, starting with its ID 8, is left in place.
        Assert.StartsWith("MSP UIDs:8,", AddIn.Named(slide, "Frontend").AlternativeText)
    End Sub

End Class

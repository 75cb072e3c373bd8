Imports Xunit

''' <summary>Job 21: align the selected shapes into one row; sort the rows by finish date.</summary>
Public Class LayoutTests

    <Fact>
    Public Sub AlignsTheSelectedTasksIntoOneNumberedPlane()
        Dim slide = AddIn.Start() : AddIn.Import(slide)
        ' The plane puts its rows at the midpoint of the two tops, which the loop below checks to
        ' one decimal.
        Dim middle = (AddIn.Named(slide, "Backend").Top + AddIn.Named(slide, "Test").Top) / 2
        Dim frontend = AddIn.Named(slide, "Frontend").Top
        AddIn.SelectTasks(slide, "Backend", "Test")
        ' Frontend, which is not selected, must keep its top.
        Call New MileVo.TaskShapePlane(MileVo.Task.GetOnlySelectedMainTaskShapeRange()).CreatePlane()

        For Each task In {"Backend", "Test"}
            Assert.Equal(middle, AddIn.Named(slide, task).Top, 1)
            ' The first plane made on the slide is numbered 1.
            Assert.Equal(1, MileVo.Task.GetShapePlaneNumber(AddIn.Named(slide, task)))
        Next
        Assert.Equal(frontend, AddIn.Named(slide, "Frontend").Top)
    End Sub

    <Fact>
    Public Sub SortsTheTaskRowsByFinishDateIntoTheSameRowPositions()
        Dim slide = AddIn.Start() : AddIn.Import(slide)
        ' Tops are rounded to two decimals so that small float differences do not fail the check.
        ' Sorting must reuse the same row positions.
        Dim tops = AddIn.TaskShapes(slide).Select(Function(s) Math.Round(s.Top, 2)).OrderBy(Function(t) t).ToList()
        MileVo.Task.OrderShapePlanesby(slide.Presentation, slide.SlideID, True)

        Dim rows = AddIn.TaskShapes(slide).OrderBy(Function(s) s.Top).ToList()
        Assert.Equal(tops, rows.Select(Function(s) Math.Round(s.Top, 2)).ToList())
        ' Going down the rows, the right edges (finish dates) must never decrease.
        Assert.Equal(rows.Select(Function(s) s.Left + s.Width).OrderBy(Function(r) r).ToList(), rows.Select(Function(s) s.Left + s.Width).ToList())
        Assert.Equal({"Project Start", "Requirements", "Architecture", "Design"}, rows.Take(4).Select(Function(s) s.TextFrame.TextRange.Text).ToArray())
    End Sub

    <Fact>
    Public Sub SortsARowOfTwoTasksByItsLatestFinish()
        Dim slide = AddIn.Start() : AddIn.Import(slide)
        ' Design (Jan 6-16) and Requirements (Jan 6-10) share a row, which ends after Architecture (Jan 13-15).
        AddIn.SelectTasks(slide, "Design", "Requirements")
        Call New MileVo.TaskShapePlane(MileVo.Task.GetOnlySelectedMainTaskShapeRange()).CreatePlane()
        ' A plane sorts as one row, keyed by its latest finish, Jan 16.
        MileVo.Task.OrderShapePlanesby(slide.Presentation, slide.SlideID, True)

        ' Both planed tasks stay in one row after the sort.
        Assert.Equal(AddIn.Named(slide, "Design").Top, AddIn.Named(slide, "Requirements").Top, 1)
        Assert.True(AddIn.Named(slide, "Architecture").Top < AddIn.Named(slide, "Design").Top)
    End Sub

End Class

Imports Xunit

''' <summary>Job 23: add a legend; match the tasks to the legend styles.</summary>
Public Class LegendTests

    <Fact>
    Public Sub AddsALegendForANewTypeRightOfTheLastLegend()
        Dim slide = AddIn.Start() : AddIn.Import(slide)
        Dim last = AddIn.LegendOf(slide, "Task")
        ' The new type's legend is placed relative to the legend already on the slide.
        MileVo.Legend.AddLegend("Task Complete", "Rounded Rectangle", Nothing)

        Dim legend = AddIn.LegendOf(slide, "Task Complete")
        Assert.Equal("Task Complete", legend.TextFrame.TextRange.Text)
        Assert.Equal(Microsoft.Office.Core.MsoAutoShapeType.msoShapeRoundedRectangle, legend.AutoShapeType)
        ' The new legend sits 36 to the right of the last legend's right edge, at the same top.
        Assert.Equal(last.Left + last.Width + 36, legend.Left, 1)
        Assert.Equal(last.Top, legend.Top, 1)
    End Sub

    <Fact>
    Public Sub MatchesTheTasksToTheirLegendsColour()
        Dim slide = AddIn.Start() : AddIn.Import(slide)
        AddIn.LegendOf(slide, "Task").Fill.ForeColor.RGB = RGB(200, 0, 0)
        ' The Task legend's fill is red now, and matching copies it to every shape of type Task.
        MileVo.Task.MatchTasksToLegendStyles(slide.Presentation, slide.SlideID)

        Dim tasks = AddIn.TaskShapes(slide).Where(Function(s) MileVo.Task.GetTaskShapeType(s) = "Task").ToList()
        ' The sample gives six Task shapes. Build is of another type and keeps its own fill.
        Assert.Equal(6, tasks.Count)
        Assert.All(tasks, Sub(s) Assert.Equal(RGB(200, 0, 0), s.Fill.ForeColor.RGB))
        Assert.NotEqual(RGB(200, 0, 0), AddIn.Named(slide, "Build").Fill.ForeColor.RGB)
    End Sub

    <Fact>
    Public Sub AddsALegendForATypeThatHasNoDefaultsYet()
        Dim slide = AddIn.Start() : AddIn.Import(slide)
        Try
            ' Try/Finally removes the new type from the registry even if the assertion fails.
            MileVo.Legend.AddLegend("Gate", "Rectangle", Nothing)
            Assert.Equal("Gate", AddIn.LegendOf(slide, "Gate").TextFrame.TextRange.Text)
        Finally
            ' The new type stays in the registry's list of legend types: take it out again.
            AddIn.Pro.Defaults("Gate")?.RemoveLegendTypeFromRegistry()
        End Try
    End Sub

End Class

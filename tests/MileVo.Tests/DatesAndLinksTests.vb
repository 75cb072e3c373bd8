Imports System.Windows.Forms
Imports Xunit

''' <summary>Job 22: dates on the selected shapes through the ribbon's (WinForms) dates form; a dependency link.</summary>
Public Class DatesAndLinksTests

    ''' <summary>
    ''' Selecting only Backend first matters because the dates form acts on the shapes selected in
    ''' the PowerPoint window, so no other task should gain dates.
    ''' </summary>
    <Fact>
    Public Sub AddsTheStartDateLeftAndFinishDateRightOfTheSelectedTask()
        Dim slide = AddIn.Start() : AddIn.Import(slide)
        AddIn.SelectTasks(slide, "Backend")
        ' The form is shown modeless so the test can reach its controls by name, with Find
        ' searching nested containers, and click Add; Using disposes the form when the click has
        ' run.
        Using form As New MileVo.frmAddOrRemoveDates
            form.Show()
            CType(form.Controls.Find("chkStartDateLeft", True)(0), CheckBox).Checked = True
            CType(form.Controls.Find("chkFinishDateRight", True)(0), CheckBox).Checked = True
            CType(form.Controls.Find("btnAddDates", True)(0), Button).PerformClick()
        End Using

        ' The dates from the sample schedule are written into the shape's own text as day/month
        ' around the name. Named uses Single, so this fails if that text is missing or appears on
        ' more than one task shape.
        Dim shape = AddIn.Named(slide, "(17/1) Backend (30/1)")
        ' The display choice is kept in the shape's name, and later refreshes read it from there.
        Assert.Contains("Display Dates:Start Date Left;Finish Date Right", shape.Name)
        ' Adding dates must change the existing shape, not add a second Backend shape beside it.
        Assert.Equal(1, AddIn.TaskShapes(slide).Where(Function(s) s.TextFrame.TextRange.Text.Contains("Backend")).Count)

        ' The dates already in the text stay recorded as shown through a Gantt display and back, so later refreshes keep them.
        MileVo.Task.CleanTaskShapes(slide.Presentation, slide.SlideID)
        ' Each format change is preceded by a clean of the task shapes, and the round trip ends in
        ' the waterfall layout the import made, so the same name can be looked up again.
        MileVo.GanttFormatter.FormattAllTasksAsGantt(slide.Presentation, slide.SlideID)
        MileVo.Task.CleanTaskShapes(slide.Presentation, slide.SlideID)
        MileVo.GanttFormatter.FormattAllTasksAsWaterfall(slide.Presentation, slide.SlideID)
        Assert.Contains("Display Dates:Start Date Left;Finish Date Right", AddIn.Named(slide, "(17/1) Backend (30/1)").Name)
    End Sub

    <Fact>
    Public Sub LinksTheFinishOfOneTaskToTheStartOfItsSuccessor()
        Dim slide = AddIn.Start() : AddIn.Import(slide)
        Dim from = AddIn.Named(slide, "Requirements"), [to] = AddIn.Named(slide, "Architecture")
        ' For Finish-to-Start the link runs from the predecessor's right edge to the successor's
        ' left edge.
        MileVo.Dependencies.CreateDependencyLink(from, [to], "Finish-to-Start", RGB(255, 0, 0), 2)

        ' Single fails if the link call made no connector or more than one; the link is found by
        ' the tag in its name.
        Dim link = slide.Shapes.Cast(Of Microsoft.Office.Interop.PowerPoint.Shape).Single(Function(s) s.Name.Contains(",Dependency Link,"))
        ' Assert.Same checks that both ends are glued to these very task shapes, not merely placed
        ' at their positions.
        Assert.Same(from, link.ConnectorFormat.BeginConnectedShape)
        Assert.Same([to], link.ConnectorFormat.EndConnectedShape)
        ' The precision argument compares to one decimal place. The start of the connector is the
        ' predecessor's right edge, Left + Width.
        Assert.Equal(from.Left + from.Width, link.Left, 1)
        Assert.Equal([to].Left, link.Left + link.Width, 1)
        Assert.Equal(RGB(255, 0, 0), link.Line.ForeColor.RGB)
        Assert.Equal("Finish-to-Start", MileVo.Dependencies.GetDependencyLinkType(link))
    End Sub

    <Fact>
    Public Sub ReconnectingAStartToFinishLinkKeepsItsEndsOnTheBarCapsItWasDrawnTo()
        ' Circles W/Bar tasks are groups of a bar and two caps, so a link can be glued to a cap
        ' rather than to the group.
        Dim slide = AddIn.Start() : AddIn.Import(slide)
        Dim styles As New MileVo.ShapeStyles("Circles W/Bar", False, RGB(0, 0, 255), RGB(0, 0, 255), RGB(0, 0, 255), False, 0, 1, False, False, 0, 10, "Center", False, False, False)
        ' The predecessor runs later, Jan 20 to 24, than the successor, Jan 13 to 17.
        ' Start-to-Finish therefore links the predecessor's left end back to the successor's right
        ' end.
        Dim from = MileVo.Task.CreateTaskShape(slide.Presentation, slide.SlideID, "Task", #1/20/2025 8:00AM#, #1/24/2025 5:00PM#, "Later", 0.1, 0.15, styles)
        Dim [to] = MileVo.Task.CreateTaskShape(slide.Presentation, slide.SlideID, "Task", #1/13/2025 8:00AM#, #1/17/2025 5:00PM#, "Earlier", 0.1, 0.15, styles)
        MileVo.Dependencies.CreateDependencyLink(from, [to], "Start-to-Finish", RGB(255, 0, 0), 2)
        Dim link = slide.Shapes.Cast(Of Microsoft.Office.Interop.PowerPoint.Shape).Single(Function(s) s.Name.Contains(",Dependency Link,"))
        ' Reconnecting recomputes the glue points of every link on the slide, which is the step
        ' that could move the ends off the caps.
        MileVo.Dependencies.ReconnectDependencyLines(slide.Presentation, slide.SlideID)

        ' The start cap (member 2) of the predecessor, the finish cap (member 3) of the successor.
        Assert.Equal(from.GroupItems(2).Id, link.ConnectorFormat.BeginConnectedShape.Id)
        Assert.Equal([to].GroupItems(3).Id, link.ConnectorFormat.EndConnectedShape.Id)
    End Sub

End Class

Imports Xunit
Imports PowerPoint = Microsoft.Office.Interop.PowerPoint

''' <summary>Job 24: the swimlane pane (WPF) makes a lane with these steps, sized to the selected tasks.</summary>
Public Class SwimlaneTests

    <Fact>
    Public Sub AddsALaneMidwayIntoTheGapsAroundTheSelectedTasks()
        Dim slide = AddIn.Start() : AddIn.Import(slide)
        AddIn.SelectTasks(slide, "Backend", "Integration")
        ' Of these style arguments, only the fill colour is checked below.
        Dim styles As New MileVo.ShapeStyles("Rectangle", False, 0, RGB(220, 230, 240), 0, True, 0, 1, False, False, 0, 12, "Center", False, False, False)
        ' Constructing the Swimlane draws the lane at once. The object is not used again.
        Dim made As New MileVo.Swimlane(slide.Presentation, slide.SlideID, "Build", False, 0.5, styles)

        Dim lane = slide.Shapes.Cast(Of PowerPoint.Shape).Single(Function(s) s.Name.StartsWith("BRASATEC Swimlane Shape"))
        ' The lane is a group: its first item is the rectangle and its second the caption text
        ' box.
        Dim rect = lane.GroupItems(1), caption = lane.GroupItems(2)
        Dim build = AddIn.Named(slide, "Build"), backend = AddIn.Named(slide, "Backend")
        Dim integration = AddIn.Named(slide, "Integration"), test = AddIn.Named(slide, "Test")
        ' 36 points is half an inch from the slide's left edge.
        Assert.Equal(36, rect.Left, 1)
        ' Top and bottom sit halfway into the gaps around the selection: between the task above it
        ' (Build) and the first selected task, and between the last selected task and the one
        ' below it (Test).
        Assert.Equal((build.Top + build.Height + backend.Top) / 2, rect.Top, 1)
        Assert.Equal((integration.Top + integration.Height + test.Top) / 2, rect.Top + rect.Height, 1)
        Assert.Equal(RGB(220, 230, 240), rect.Fill.ForeColor.RGB)
        Assert.Equal("Build", caption.TextFrame.TextRange.Text)
        ' Lanes lie behind the tasks.
        Assert.True(lane.ZOrderPosition < backend.ZOrderPosition)
    End Sub

    <Fact>
    Public Sub AddsALaneWithItsTextOnASlideWithoutATimeline()
        Dim slide = AddIn.Start()
        Dim styles As New MileVo.ShapeStyles("Rectangle", False, 0, RGB(220, 230, 240), 0, True, 0, 1, False, False, 0, 12, "Center", False, False, False)
        ' On a slide with no timeline, the constructor still completes, and the test expects an
        ' empty result from it.
        Assert.Equal("", Modals.Answering(Sub()
                                              Dim made As New MileVo.Swimlane(slide.Presentation, slide.SlideID, "Build", False, 0.5, styles)
                                          End Sub))

        ' Without a timeline the text box stops one inch from the slide's left edge.
        Dim lane = slide.Shapes.Cast(Of PowerPoint.Shape).Single(Function(s) s.Name.StartsWith("BRASATEC Swimlane Shape"))
        ' The caption is again the group's second item, as in the previous test.
        Dim caption = lane.GroupItems(2)
        Assert.Equal("Build", caption.TextFrame.TextRange.Text)
        Assert.Equal(72, caption.Left + caption.Width, 1)
    End Sub

End Class

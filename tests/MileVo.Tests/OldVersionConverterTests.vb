Imports Xunit

''' <summary>Job 25: the old version converter's wizard (a modal form that ends in a message box): its convert steps.</summary>
Public Class OldVersionConverterTests

    <Fact>
    Public Sub ConvertsAnOldTaskShapeIntoATaskLinkedToItsProjectTask()
        Dim slide = AddIn.Start()
        ' An old slide: a timeline of a year row over two month increments, and a task shape holding its Unique ID.
        Dim Add = Function(name As String, left As Single, top As Single, width As Single, text As String)
                      Dim s = slide.Shapes.AddShape(Microsoft.Office.Core.MsoAutoShapeType.msoShapeRectangle, left, top, width, 18)
                      s.Name = name : s.TextFrame.TextRange.Text = text
                      Return s
                  End Function
        ' The year row spans 72 to 648, and each month increment takes half of it, 288 wide.
        Add("Year:", 72, 36, 576, "2025")
        Add("Start:1/1/2025", 72, 54, 288, "1")
        Add("Date:2/1/2025", 360, 54, 288, "2")
        ' The alternative text holds the task's Unique ID, 7.
        Add("Task", 400, 100, 72, "Backend").AlternativeText = "7"
        Assert.True(MileVo.OldVersionConverter.OldVersionShapesExistOnSlide(slide.Presentation, slide.SlideID))

        Dim convert As New MileVo.OldVersionConverter(slide.Presentation, slide.SlideID, "Unique ID", "Auto", {AddIn.Project.ActiveProject.FullName})
        ' The converter steps and the date update run in this order inside one WithMSProject call,
        ' so the add-in sees MS Project as open throughout.
        AddIn.WithMSProject(Sub()
                                convert.ConvertTimeline() : convert.ConvertLegendShapes() : convert.ConvertTaskShapes()
                                Dim update As New MileVo.MSPUpdater(MileVo.MSPUtilities.SetProjectObject(AddIn.Project.ActiveProject.FullName), "", Nothing)
                                update.UpdateAllShapesDatesToMSP(slide.Presentation, slide.SlideID)
                            End Sub)

        Assert.False(convert.ConverterError)
        Assert.False(MileVo.OldVersionConverter.OldVersionShapesExistOnSlide(slide.Presentation, slide.SlideID))
        ' The timeline start comes from the first increment, Start:1/1/2025.
        Assert.Equal(#1/1/2025#, MileVo.Timeline.ReturnTimelineObject(slide.Presentation, slide.SlideID).Start)
        Dim shape = AddIn.Named(slide, "Backend")
        Assert.Equal("Task", MileVo.Task.GetTaskShapeType(shape))
        Assert.Equal({7}, MileVo.Task.GetTaskShapeMSPReferenceUIDs(shape))
        ' After the update, the shape's finish is the finish of project task 7.
        Assert.Equal(AddIn.Project.ActiveProject.Tasks.UniqueID(7).Finish, MileVo.Task.GetTaskShapeFinish(shape))
    End Sub

    <Fact>
    Public Sub ConvertsAnOldMilestoneWithItsBaselineBesideItsGanttLine()
        Dim slide = AddIn.Start()
        ' An old milestone (Unique ID 5) with its Gantt line below it, and its baseline milestone tied to it by a connector line.
        Dim milestone = slide.Shapes.AddShape(Microsoft.Office.Core.MsoAutoShapeType.msoShapeDiamond, 400, 100, 18, 18)
        ' The milestone's alternative text holds Unique ID 5.
        milestone.Name = "Milestone" : milestone.AlternativeText = "5" : milestone.TextFrame.TextRange.Text = "Design Review"
        slide.Shapes.AddLine(72, 120, 648, 120).Name = "Line:"
        Dim baseline = slide.Shapes.AddShape(Microsoft.Office.Core.MsoAutoShapeType.msoShapeDiamond, 380, 130, 18, 18)
        ' The baseline milestone carries the same Unique ID as the milestone it belongs to.
        baseline.Name = "Milestone-BL" : baseline.AlternativeText = "5"
        Dim connector = slide.Shapes.AddConnector(Microsoft.Office.Core.MsoConnectorType.msoConnectorStraight, 0, 0, 0, 0)
        ' The connector is glued from site 3 of the milestone to site 1 of the baseline.
        connector.ConnectorFormat.BeginConnect(milestone, 3) : connector.ConnectorFormat.EndConnect(baseline, 1)
        connector.Name = "Line:"

        Dim convert As New MileVo.OldVersionConverter(slide.Presentation, slide.SlideID, "Unique ID", "Auto", {AddIn.Project.ActiveProject.FullName})
        AddIn.WithMSProject(Sub() convert.ConvertTaskShapes())

        Assert.False(convert.ConverterError)
        ' The baseline's name fields 2 and 3 become the milestone's shape Id and Baseline
        ' Reference Milestone.
        Assert.Equal(milestone.Id & ",Baseline Reference Milestone", String.Join(",", baseline.Name.Split(","c), 1, 2))
        ' The connector that tied the two becomes a typed Reference Connector.
        Assert.Equal("Reference Connector", MileVo.Task.GetTaskShapeType(connector))
        Assert.False(MileVo.OldVersionConverter.OldVersionShapesExistOnSlide(slide.Presentation, slide.SlideID))
    End Sub

End Class

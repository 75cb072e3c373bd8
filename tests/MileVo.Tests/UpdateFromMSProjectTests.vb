Imports Xunit

''' <summary>Job 20: the ribbon's update button, after the sample schedule changed in MS Project.</summary>
Public Class UpdateFromMSProjectTests

    <Fact>
    Public Sub RedrawsAShapeWhoseTaskFinishMovedInTheSchedule()
        Dim slide = AddIn.Start() : AddIn.Import(slide)
        Dim before = AddIn.Named(slide, "Backend")
        Dim left = before.Left
        AddIn.Project.ActiveProject.Tasks.UniqueID(7).Finish = #2/5/2025 5:00PM#

        AddIn.WithMSProject(Sub()
                                Dim updater As New MileVo.MSPUpdater
                                MileVo.Task.CleanTaskShapes(slide.Presentation, slide.SlideID)
                                updater.UpdateAllShapesDatesToMSP(slide.Presentation, slide.SlideID)
                                MileVo.Task.CheckTimelineAndAdjustShapes(updater.Pres, updater.SlideID, updater.MinStart, updater.MaxFinish)
                            End Sub)

        Dim after = AddIn.Named(slide, "Backend")
        Assert.Equal(#2/5/2025 5:00PM#, MileVo.Task.GetTaskShapeFinish(after))
        Assert.Equal(left, after.Left, 0)
        Dim integration = AddIn.Named(slide, "Integration")
        Assert.Equal(integration.Left + integration.Width, after.Left + after.Width, 1)
        Assert.Equal(integration.Left, AddIn.Named(slide, "Frontend").Left + AddIn.Named(slide, "Frontend").Width, 1)
    End Sub

End Class

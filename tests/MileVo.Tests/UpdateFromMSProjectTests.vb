Imports System.IO
Imports System.Reflection
Imports Xunit

''' <summary>Job 20: the ribbon's update button, after the sample schedule changed in MS Project.</summary>
Public Class UpdateFromMSProjectTests

    ''' <summary>From just behind the button's checks (licence, old-version shapes, timeline, no categories): the ribbon's own update.</summary>
    <Fact>
    Public Sub RedrawsAShapeWhoseTaskFinishMovedInTheSchedule()
        Dim slide = AddIn.Start() : AddIn.Import(slide)
        Dim left = AddIn.Named(slide, "Backend").Left
        AddIn.Project.ActiveProject.Tasks.UniqueID(7).Finish = #2/5/2025 5:00PM#

        Dim update = GetType(MileVo.PresentationProRibbon).GetMethod("CreateUpdaterAndUpdate", BindingFlags.NonPublic Or BindingFlags.Instance)
        AddIn.WithMSProject(Sub() update.Invoke(New MileVo.PresentationProRibbon(), Nothing))

        Dim after = AddIn.Named(slide, "Backend")
        Assert.Equal(#2/5/2025 5:00PM#, MileVo.Task.GetTaskShapeFinish(after))
        Assert.Equal(left, after.Left, 0)
        Dim integration = AddIn.Named(slide, "Integration")
        Assert.Equal(integration.Left + integration.Width, after.Left + after.Width, 1)
        Assert.Equal(integration.Left, AddIn.Named(slide, "Frontend").Left + AddIn.Named(slide, "Frontend").Width, 1)
    End Sub

    ''' <summary>An update from an open project that is not the active one (as the multi-project updaters run): hammocks, one converted to a milestone.</summary>
    <Fact>
    Public Sub ReadsAHammocksProgressFromTheProjectItUpdatesFrom()
        Dim slide = AddIn.Start() : AddIn.Import(slide)
        ' A copy of the schedule, open behind the active one, in which Backend and Frontend are done.
        Dim otherFile = Path.Combine(Path.GetTempPath(), "Sample done.xml")
        File.Copy(Path.Combine(AppContext.BaseDirectory, "Sample.xml"), otherFile, True)
        Dim other = Microsoft.Office.Interop.MSProject.ApplicationClass.Open(otherFile, False)
        File.Delete(otherFile)
        other.Tasks.UniqueID(7).PercentComplete = 100
        other.Tasks.UniqueID(8).PercentComplete = 100
        ' Backend as a hammock over Backend and Frontend, shown as a finish milestone, with the complete milestones' legend.
        AddIn.SelectTasks(slide, "Backend")
        MileVo.Task.ConvertSelectedTaskShapesToStartOrFinishMilestones(True)
        Dim hammock = AddIn.Named(slide, "Backend")
        hammock.AlternativeText = hammock.AlternativeText.Replace("MSP UIDs:7,", "MSP UIDs:7;8,")
        MileVo.Legend.AddLegend("Milestone Complete", "Diamond", Nothing)
        ' And Frontend as a hammock bar over the same two tasks, with the complete summaries' legend.
        Dim bar = AddIn.Named(slide, "Frontend")
        bar.AlternativeText = bar.AlternativeText.Replace("MSP UIDs:8,", "MSP UIDs:7;8,")
        MileVo.Legend.AddLegend("Summary Complete", "Rectangle", Nothing)

        Dim project = New NetOffice.MSProjectApi.Application().Projects.Single(Function(p) p.FullName = other.FullName)
        AddIn.WithMSProject(Sub()
                                Dim update As New MileVo.MSPUpdater(project)
                                update.UpdateShapeToMSP(hammock) : update.UpdateShapeToMSP(bar)
                            End Sub)

        Assert.Equal("FMilestone Complete", MileVo.Task.GetTaskShapeType(AddIn.Named(slide, "Backend")))
        Assert.Equal("Summary Complete", MileVo.Task.GetTaskShapeType(AddIn.Named(slide, "Frontend")))
    End Sub

End Class

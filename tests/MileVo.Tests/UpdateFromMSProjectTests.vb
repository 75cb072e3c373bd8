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

End Class

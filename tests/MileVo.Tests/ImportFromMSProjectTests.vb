Imports Xunit
Imports PowerPoint = Microsoft.Office.Interop.PowerPoint

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class ImportFromMSProjectTests

    ''' <summary>
    ''' Job 18 from just behind the licence check of the ribbon's import button: the selected tasks of
    ''' the sample schedule become a timeline and task shapes on the slide.
    ''' </summary>
    <Fact>
    Public Sub ImportsTheSelectedTasksOfTheSampleScheduleOntoTheSlide()
        Dim slide = AddIn.Start()
        AddIn.Project.SelectAll()
        Dim taskCount As Integer = AddIn.Project.ActiveSelection.Tasks.Count
        AddIn.Import(slide)

        Dim shapes = slide.Shapes.Cast(Of PowerPoint.Shape).ToList()
        Assert.Contains(shapes, Function(s) s.Name.ToLower.Contains("timeline"))
        Assert.Equal(taskCount, AddIn.TaskShapes(slide).Count)
    End Sub

End Class

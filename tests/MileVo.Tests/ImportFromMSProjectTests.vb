Imports System.Diagnostics
Imports System.IO
Imports Xunit
Imports PowerPoint = Microsoft.Office.Interop.PowerPoint
Imports MSP = Microsoft.Office.Interop.MSProject

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class ImportFromMSProjectTests

    Private Class PowerPointHost
        Implements IServiceProvider
        Public App As New PowerPoint.Application()
        Public Function GetService(serviceType As Type) As Object Implements IServiceProvider.GetService
            Return If(serviceType Is GetType(PowerPoint.Application), App, Nothing)
        End Function
    End Class

    ''' <summary>
    ''' Job 18 from just behind the licence check of the ribbon's import button: the selected tasks of
    ''' the sample schedule become a timeline and task shapes on the slide.
    ''' </summary>
    <Fact>
    Public Sub ImportsTheSelectedTasksOfTheSampleScheduleOntoTheSlide()
        Dim host As New PowerPointHost
        Dim pres = host.App.Presentations.Add()
        Dim slide = pres.Slides.Add(1, PowerPoint.PpSlideLayout.ppLayoutBlank)

        Dim addIn As New MileVo.PresentationPro(New Microsoft.Office.Tools.Factory(), host)
        ' The VSTO start; under Mono its WPF application cannot start, so the steps after it are run here.
        Try
            addIn.Start()
        Catch ex As Exception
        End Try
        addIn.StartBootStrap()
        addIn.Defaults = New MileVo.PresentationProDefaultSettings()
        addIn.ScalePct = 1
        MileVo.PresentationPro.PPTWindow = New MileVo.ActivePowerPointWindow
        ' Without a vertical grid: deleted gridlines go to Marshal.ReleaseComObject, which refuses the stand-in's shapes (no COM objects).
        addIn.Defaults.TimelineDefaults.AddVerticalGrid = False

        Dim project As New MSP.ApplicationClass()
        MSP.ApplicationClass.Open(Path.Combine(AppContext.BaseDirectory, "Sample.xml"), True)
        project.SelectAll()
        Dim taskCount As Integer = project.ActiveSelection.Tasks.Count

        ' MS Project counts as open when a process of that name runs.
        Dim exe As String = Path.Combine(Path.GetTempPath(), "WINPROJ")
        File.Copy("/bin/sleep", exe, True)
        Using winproj As Process = Process.Start(exe, "60")
            Try
                Dim importer As New MileVo.MSPImporter
                importer.ImportSelectedMSPTasks(pres, slide.SlideID)
            Finally
                winproj.Kill()
            End Try
        End Using

        Dim shapes = slide.Shapes.Cast(Of PowerPoint.Shape).ToList()
        Assert.Contains(shapes, Function(s) s.Name.ToLower.Contains("timeline"))
        Assert.Equal(taskCount, shapes.Where(Function(s) MileVo.Task.ShapeIsSSITaskShape(s)).Count)
    End Sub

End Class

Imports System.Diagnostics
Imports System.IO
Imports PowerPoint = Microsoft.Office.Interop.PowerPoint
Imports MSP = Microsoft.Office.Interop.MSProject

''' <summary>Starts the add-in on the PowerPoint stand-in as far as Mono allows and imports the sample schedule.</summary>
Public Module AddIn

    Private Class PowerPointHost
        Implements IServiceProvider
        Public App As New PowerPoint.Application()
        Public Function GetService(serviceType As Type) As Object Implements IServiceProvider.GetService
            Return If(serviceType Is GetType(PowerPoint.Application), App, Nothing)
        End Function
    End Class

    Public Project As MSP.ApplicationClass
    Public Pro As MileVo.PresentationPro
    Private Pres As PowerPoint.Presentation

    ''' <summary>A new selected blank slide of the one presentation of the add-in, started behind its licence check (VSTO starts it once).</summary>
    Public Function Start() As PowerPoint.Slide
        If Pro Is Nothing Then
            Dim host As New PowerPointHost
            Pres = host.App.Presentations.Add()
            Pro = New MileVo.PresentationPro(New Microsoft.Office.Tools.Factory(), host)
            ' The VSTO start; under Mono its WPF application cannot start, so the steps after it are run here.
            Try
                Pro.Start()
            Catch ex As Exception
            End Try
            Pro.StartBootStrap()
            ' The add-in's PowerPoint event handlers all serve its WPF task panes, which cannot load under Mono: detach them.
            For Each ev In GetType(PowerPoint.Application).GetEvents()
                Dim handlers = CType(GetType(PowerPoint.Application).GetField(ev.Name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(host.App), [Delegate])
                If handlers IsNot Nothing Then ev.RemoveEventHandler(host.App, handlers)
            Next
            Pro.ScalePct = 1
            MileVo.PresentationPro.PPTWindow = New MileVo.ActivePowerPointWindow
            Project = New MSP.ApplicationClass()
        End If
        ' The settings live in the registry and outlast a run: set up any missing keys, then restore the defaults.
        Pro.Defaults = New MileVo.PresentationProDefaultSettings()
        MileVo.SettingsTemplate.RestorePresentationProDefaultSettings()
        Project.Quit(MSP.PjSaveType.pjDoNotSave)
        MSP.ApplicationClass.Open(Path.Combine(AppContext.BaseDirectory, "Sample.xml"), True)
        Dim slide = Pres.Slides.Add(Pres.Slides.Count + 1, PowerPoint.PpSlideLayout.ppLayoutBlank)
        slide.Select()
        Return slide
    End Function

    ''' <summary>Runs the action while a process named WINPROJ runs: the add-in counts MS Project as open by that name.</summary>
    Public Sub WithMSProject(action As Action)
        Dim exe As String = Path.Combine(Path.GetTempPath(), "WINPROJ")
        If Not File.Exists(exe) Then File.Copy("/bin/sleep", exe)
        Using winproj As Process = Process.Start(exe, "60")
            Try
                action()
            Finally
                winproj.Kill()
                winproj.WaitForExit()
            End Try
        End Using
    End Sub

    ''' <summary>Imports all tasks of the schedule onto the slide, as the ribbon's import button does.</summary>
    Public Sub Import(slide As PowerPoint.Slide)
        Project.SelectAll()
        WithMSProject(Sub() Call New MileVo.MSPImporter().ImportSelectedMSPTasks(slide.Presentation, slide.SlideID))
    End Sub

    Public Function TaskShapes(slide As PowerPoint.Slide) As List(Of PowerPoint.Shape)
        Return slide.Shapes.Cast(Of PowerPoint.Shape).Where(Function(s) MileVo.Task.ShapeIsSSITaskShape(s)).ToList()
    End Function

    Public Function Named(slide As PowerPoint.Slide, text As String) As PowerPoint.Shape
        Return TaskShapes(slide).Single(Function(s) s.TextFrame.TextRange.Text = text)
    End Function

    ''' <summary>Selects the task shapes of these texts in the PowerPoint window.</summary>
    Public Sub SelectTasks(slide As PowerPoint.Slide, ParamArray texts() As String)
        slide.Shapes.Range(texts.Select(Function(t) CObj(Named(slide, t).Name)).ToArray()).Select()
    End Sub

    Public Function LegendOf(slide As PowerPoint.Slide, legendType As String) As PowerPoint.Shape
        Return MileVo.Legend.ReturnLegendShape(slide.Presentation, slide.SlideID, legendType)
    End Function

End Module

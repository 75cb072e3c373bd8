' Runs the add-in's lifecycle inside PowerPoint. Startup launches a WPF application and its
' resources, runs a bootstrapper that supplies the host Application and the add-in app object,
' creates the defaults and forms, and builds one timeline, task and swimlane pane for each open
' presentation. PowerPoint events then keep those three pane lists in step: a new presentation
' adds one pane of each kind, closing a presentation removes them, and slide, selection and
' color-scheme changes reload the affected panes. Shutdown disposes the defaults and forms before
' stopping the WPF application, and the generated region wires the host objects before startup
' runs.
#Region " Imports "

Imports System
Imports CyraVik.Common
Imports CyraVik.Common.Framework
Imports System.Collections.Generic
Imports System.Linq
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports Microsoft.VisualBasic
Imports Microsoft.Office.Core
Imports Microsoft.Office.Tools
Imports SD = System.Drawing
Imports WF = System.Windows.Forms
Imports Xml = System.Xml
Imports Microsoft.Office.Tools.Ribbon
Imports Microsoft.Office.Interop
Imports PP = Microsoft.Office.Interop.PowerPoint
Imports Microsoft.Office.Interop.PowerPoint
Imports Microsoft.Win32

#End Region

<Global.Microsoft.VisualStudio.Tools.Applications.Runtime.StartupObjectAttribute(0), Global.System.Security.Permissions.PermissionSetAttribute(Global.System.Security.Permissions.SecurityAction.Demand, Name:="FullTrust")>
Public NotInheritable Class PresentationPro
   Inherits Global.Microsoft.Office.Tools.AddInBase

   ''' <summary>
   ''' Shared, and replaced on every NewPresentation event; its Handle is what
   ''' PerformFirstTimeOpeningOperations receives.
   ''' </summary>
   Public Shared PPTWindow As ActivePowerPointWindow

	#Region " Private Member Variables "

	Private _scalePct As Double
   ''' <summary>
   ''' Nothing until InitializeBRASATECAddInComponents creates it empty during startup.
   ''' </summary>
   Public BrowsedFiles As List(Of String)
#End Region

#Region " Public Properties "

   ''' <summary>
   ''' Declared WithEvents, so the Handles clauses below attach when StartBootStrap assigns it and
   ''' detach when DisposeDependencies sets it to Nothing.
   ''' </summary>
   Private WithEvents _pptApp As PowerPoint.Application
   ''' <summary>
   ''' The slide ID and presentation seen by the last slide selection event, which lets
   ''' PPTApp_SlideSelectionChanged skip reloading when neither has changed.
   ''' </summary>
   Private _currentSlideID As Integer
   Private _currentPresentation As PowerPoint.Presentation
   Public ReadOnly Property Boostrapper() As PPBootstrapper
      Get
         Return _bootStrapper
      End Get
   End Property
   Public Property ScalePct() As Double
		Get
			Return _scalePct
		End Get
		Set(ByVal value As Double)
			_scalePct = value
		End Set
	End Property
   ''' <summary>
   ''' The three pane lists are parallel: each presentation gets one entry in each list, added and
   ''' removed together, and PPTApp_SlideSelectionChanged reads all three lists with one shared
   ''' index.
   ''' </summary>
   Private _timelineTools As List(Of TimelineToolsTaskPane)
   Public ReadOnly Property TimelineTools() As List(Of TimelineToolsTaskPane)
      Get
         Return _timelineTools
      End Get
   End Property
   Private _taskTools As List(Of TaskToolsTaskPane)
   Public ReadOnly Property TaskTools() As List(Of TaskToolsTaskPane)
      Get
         Return _taskTools
      End Get
   End Property
   Private _swimlaneTools As List(Of SwimlaneToolsTaskPane)
   Public ReadOnly Property SwimlaneTools() As List(Of SwimlaneToolsTaskPane)
      Get
         Return _swimlaneTools
      End Get
   End Property
   Public ReadOnly Property PPTApp() As PowerPoint.Application
      Get
         Return _pptApp
      End Get
   End Property
   Private _defaults As PresentationProDefaultSettings
   Public Property Defaults() As PresentationProDefaultSettings
      Get
         Return _defaults
      End Get
      Set(ByVal value As PresentationProDefaultSettings)
         _defaults = value
      End Set
   End Property
   Private _userForms As Forms
   Public ReadOnly Property UserForms() As Forms
      Get
         Return _userForms
      End Get
   End Property
   Private _bootStrapper As PPBootstrapper
   Private _brasatecApp As IAldeTix
   Public ReadOnly Property BRASATECApp() As IAldeTix
      Get
         Return _brasatecApp
      End Get
   End Property

#End Region

	#Region " Private Events "

	Private Sub ThisAddIn_Startup(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Startup
      'Initialize Main variables
      System.Windows.Forms.Application.EnableVisualStyles()

      ' Order matters. The WPF application and resources come first, then the bootstrapper, which
      ' sets _pptApp and _brasatecApp, then the pane lists that AssignPanes fills.
      CyraVik.Common.Application.BRASATECBoostrapper.StartupBRASATEC_WPFApplication()

      CyraVik.Common.Application.BRASATECBoostrapper.LoadResourceDictionaries()
      StartBootStrap()
      InitializeBRASATECAddInComponents()
      ' If reading ActivePresentation throws, the empty Catch also skips AssignPanes, so no panes
      ' are built here for presentations that are already open.
      Try
         _currentPresentation = _pptApp.ActivePresentation
         AssignPanes()
      Catch ex As Exception

      End Try

      ' Depends on _brasatecApp having been set by StartBootStrap.
      _brasatecApp.Logger.Log("Add-in startup complete.")
   End Sub
	Private Sub ThisAddIn_Shutdown() Handles Me.Shutdown
      DisposeDependencies()
      Me.Boostrapper.ShutdownBRASATEC_WPFApplication()
   End Sub
   Private Sub DisposeDependencies()
      ' Temporary legend types are removed from the defaults before the forms are disposed and the
      ' host references are dropped.
      _defaults.RemoveTempLegendTypes()
      _userForms.Dispose()
      ' Clearing the WithEvents field unhooks every PowerPoint event handler in this class.
      _pptApp = Nothing
      _currentPresentation = Nothing
   End Sub

   ''' <summary>
   ''' Acts only when exactly one editable task shape is selected. It then takes the first visible
   ''' task pane belonging to the active presentation and, only if that pane already holds an
   ''' ExistingTask, points it at the new shape and reloads it. A pane with no ExistingTask is left
   ''' untouched.
   ''' </summary>
   Private Sub App_WindowSelectionChange(ByVal sel As PowerPoint.Selection) Handles _pptApp.WindowSelectionChange
      If sel.Type = PowerPoint.PpSelectionType.ppSelectionShapes Then
         If _pptApp.ActiveWindow.Selection.ShapeRange.Count = 1 Then
            If Task.TaskShapeIsEditable(_pptApp.ActiveWindow.Selection.ShapeRange(1)) Then
               ' Uses And rather than AndAlso, so both Visible and the presentation test are
               ' evaluated for each pane.
               Dim tt As TaskToolsTaskPane = _taskTools.Where(Function(tti) tti.Pane.Visible And tti.Presentation Is PPTUtilities.GetActivePpt).FirstOrDefault
               If tt IsNot Nothing Then
                  If tt.TaskTools.TaskToolsWPF.ExistingTask IsNot Nothing Then
                     tt.TaskTools.TaskToolsWPF.ExistingTask = _pptApp.ActiveWindow.Selection.ShapeRange(1)
                     tt.TaskTools.TaskToolsWPF.LoadTaskPane()
                  End If
               End If
            End If
         End If
      End If
   End Sub
   ''' <summary>
   ''' Color pickers are reloaded in every pane, whether visible or not and for every presentation,
   ''' because the palette they show comes from the color scheme.
   ''' </summary>
   Private Sub PPTApp_ColorSchemeChanged(ByVal SldRange As SlideRange) Handles _pptApp.ColorSchemeChanged
      _timelineTools.ForEach(Sub(x) x.TimelineTools.TimelineToolsWPF.LoadColorPickers())
      _taskTools.ForEach(Sub(x) x.TaskTools.TaskToolsWPF.LoadColorPickers())
      _swimlaneTools.ForEach(Sub(x) x.SwimlaneTools.SwimlaneToolsWPF.LoadColorPickers())
   End Sub
   Private Sub PPTApp_SlideSelectionChanged(ByVal SldRange As SlideRange) Handles _pptApp.SlideSelectionChanged
      Dim i As Integer
      Try
         ' A slide number of 0, or an AccessViolationException while reading it, ends the handler
         ' before the recorded slide and presentation are updated.
         If SldRange.SlideNumber = 0 Then Exit Sub
      Catch ex As AccessViolationException
         Exit Sub
      End Try

      Try
         ' Reloads when either the slide ID or the active presentation differs. For example,
         ' moving from slide ID 256 in one presentation to slide ID 256 in another still reloads,
         ' because the presentation test is true.
         If SldRange.SlideID <> _currentSlideID Or _currentPresentation IsNot _pptApp.ActivePresentation Then
            ' The loop bound comes from _timelineTools but also indexes _taskTools and
            ' _swimlaneTools, which relies on the three lists having equal length. Any exception
            ' inside the loop is caught and ends the remaining reloads.
            For i = 0 To _timelineTools.Count - 1
               ' Compares against the newly active presentation, not the one recorded on the
               ' previous call.
               If _timelineTools(i).Presentation Is _pptApp.ActivePresentation And _timelineTools(i).Pane.Visible Then _timelineTools(i).TimelineTools.TimelineToolsWPF.LoadTaskPane()
               If _taskTools(i).Presentation Is _pptApp.ActivePresentation And _taskTools(i).Pane.Visible Then _taskTools(i).TaskTools.TaskToolsWPF.LoadTaskPane()
               If _swimlaneTools(i).Presentation Is _pptApp.ActivePresentation And _swimlaneTools(i).Pane.Visible Then _swimlaneTools(i).SwimlaneTools.SwimlaneToolsWPF.LoadTaskPane()
            Next
         End If

      Catch
      End Try
      ' The slide and presentation are recorded even when the reload loop failed, so the next
      ' event compares against this selection.
      _currentPresentation = _pptApp.ActivePresentation
      _currentSlideID = SldRange.SlideID
   End Sub
   ''' <summary>
   ''' Panes are added before the window handle is captured, the first-time operations run and the
   ''' ribbon checks for a license key.
   ''' </summary>
   Private Sub App_NewPresentation(ByVal Pres As Presentation) Handles _pptApp.NewPresentation
      AddNewTaskPanes(Pres)
      PPTWindow = New ActivePowerPointWindow
      Me.Boostrapper.PerformFirstTimeOpeningOperations(PPTWindow.Handle)
      Globals.Ribbons.GetRibbon(Of PresentationProRibbon).CheckForLicenseKey()
   End Sub
   Private Sub App_PresentationClose(ByVal Pres As Presentation) Handles _pptApp.PresentationClose
      RemoveTaskPanes(Pres)
   End Sub

   Private Sub AddNewTaskPanes(ByVal pres As Presentation)
      _timelineTools.Add(New TimelineToolsTaskPane(pres))
      _taskTools.Add(New TaskToolsTaskPane(pres))
      _swimlaneTools.Add(New SwimlaneToolsTaskPane(pres))
   End Sub
   ''' <summary>
   ''' First throws InvalidOperationException when a list has no pane for this presentation. Any
   ''' removals already made from the earlier lists stay done.
   ''' </summary>
   Private Sub RemoveTaskPanes(ByVal pres As Presentation)
      _timelineTools.Remove(_timelineTools.Where(Function(x) x.Presentation Is pres).First)
      _taskTools.Remove(_taskTools.Where(Function(x) x.Presentation Is pres).First)
      _swimlaneTools.Remove(_swimlaneTools.Where(Function(x) x.Presentation Is pres).First)
   End Sub
   ''' <summary>
   ''' Called once at startup so that presentations already open get panes; later presentations get
   ''' theirs from App_NewPresentation.
   ''' </summary>
   Private Sub AssignPanes()
      For Each pres As PowerPoint.Presentation In _pptApp.Presentations
         AddNewTaskPanes(pres)
      Next
   End Sub
   ''' <summary>
   ''' Must run before AssignPanes and before any handler touches the pane lists, because every list
   ''' starts as Nothing.
   ''' </summary>
   Private Sub InitializeBRASATECAddInComponents()
      _defaults = New PresentationProDefaultSettings
      _userForms = New Forms
      BrowsedFiles = New List(Of String)
      _timelineTools = New List(Of TimelineToolsTaskPane)
      _taskTools = New List(Of TaskToolsTaskPane)
      _swimlaneTools = New List(Of SwimlaneToolsTaskPane)
   End Sub
   ''' <summary>
   ''' Reads the host Application that Initialize stored, so it must not run before Initialize; the
   ''' assignment to _pptApp is also what hooks the PowerPoint events.
   ''' </summary>
   Public Sub StartBootStrap()
		_bootStrapper = New PPBootstrapper
      _bootStrapper.Run()
      _brasatecApp = _bootStrapper.BRASATECApp
		_pptApp = Me.Application
   End Sub

#End Region

#Region " Generated Code "

   ''' <summary>
   ''' Created in InitializeControls and disposed in OnShutdown.
   ''' </summary>
   Friend WithEvents CustomTaskPanes As Global.Microsoft.Office.Tools.CustomTaskPaneCollection

   <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "17.0.0.0")>
   Friend WithEvents Application As Global.Microsoft.Office.Interop.PowerPoint.Application

   <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)>
   Public Sub New(ByVal factory As Global.Microsoft.Office.Tools.Factory, ByVal serviceProvider As Global.System.IServiceProvider)
      MyBase.New(factory, serviceProvider, "AddIn", "ThisAddIn")
      Globals.Factory = factory
   End Sub

   <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "17.0.0.0"), Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)>
   Protected Overrides Sub Initialize()
      MyBase.Initialize()
      Me.Application = MyBase.GetHostItem(Of Global.Microsoft.Office.Interop.PowerPoint.Application)(GetType(Global.Microsoft.Office.Interop.PowerPoint.Application), "Application")
      Globals.PresentationPro = Me
      Global.System.Windows.Forms.Application.EnableVisualStyles()
      Me.InitializeCachedData()
      Me.InitializeControls()
      Me.InitializeComponents()
      Me.InitializeData()
   End Sub

   <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "17.0.0.0"), Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)>
   Protected Overrides Sub FinishInitialization()
      Me.OnStartup()
   End Sub

   <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "17.0.0.0"), Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)>
   Protected Overrides Sub InitializeDataBindings()
      Me.BeginInitialization()
      Me.BindToData()
      Me.EndInitialization()
   End Sub

   <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "17.0.0.0"), Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)>
   Private Sub InitializeCachedData()
      ' Cached data is filled only when a data host exists and its cache is already initialized.
      If (Not (MyBase.DataHost) Is Nothing) AndAlso MyBase.DataHost.IsCacheInitialized Then
         MyBase.DataHost.FillCachedData(Me)
      End If
   End Sub

   <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "17.0.0.0"), Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)>
   Private Sub InitializeData()
   End Sub

   <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "17.0.0.0"), Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)>
   Private Sub BindToData()
   End Sub

   <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>
   Private Sub StartCaching(ByVal MemberName As String)
      MyBase.DataHost.StartCaching(Me, MemberName)
   End Sub

   <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>
   Private Sub StopCaching(ByVal MemberName As String)
      MyBase.DataHost.StopCaching(Me, MemberName)
   End Sub

   <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>
   Private Function IsCached(ByVal MemberName As String) As Boolean
      Return MyBase.DataHost.IsCached(Me, MemberName)
   End Function

   <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "17.0.0.0"), Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)>
   Private Sub BeginInitialization()
      Me.BeginInit()
      Me.CustomTaskPanes.BeginInit()
   End Sub

   <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "17.0.0.0"), Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)>
   Private Sub EndInitialization()
      Me.CustomTaskPanes.EndInit()
      Me.EndInit()
   End Sub

   <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "17.0.0.0"), Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)>
   Private Sub InitializeControls()
      Me.CustomTaskPanes = Globals.Factory.CreateCustomTaskPaneCollection(Nothing, Nothing, "CustomTaskPanes", "CustomTaskPanes", Me)
   End Sub

   <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "17.0.0.0"), Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)>
   Private Sub InitializeComponents()
   End Sub

   <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>
   Private Function NeedsFill(ByVal MemberName As String) As Boolean
      Return MyBase.DataHost.NeedsFill(Me, MemberName)
   End Function

   <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "17.0.0.0"), Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)>
   Protected Overrides Sub OnShutdown()
      CType(Me.CustomTaskPanes, Global.System.IDisposable).Dispose()
      MyBase.OnShutdown()
   End Sub

#End Region

End Class

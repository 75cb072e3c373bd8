' Wraps a custom task pane that hosts the task tools control for a presentation window, and can
' carry a shape to hand to that control. The constructor builds the host and adds the pane to the
' add-in's collection. Each time the pane is shown, any shape held in ExistingTask is passed to
' the WPF control before it loads. Dispose releases the pane and the host.
Imports System.Windows.Forms
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Tools

Public Class TaskToolsTaskPane
    Implements IDisposable

#Region "Properties"

    Public WithEvents Pane As CustomTaskPane
    Public Presentation As PowerPoint.Presentation
    Public TaskTools As TaskToolsHost
    ''' <summary>
    ''' Set from outside before the pane is shown. When it is left Nothing, the control loads
    ''' without a shape.
    ''' </summary>
    Public ExistingTask As PowerPoint.Shape = Nothing

#End Region


#Region "Public Methods"

    Public Sub New(pres As PowerPoint.Presentation)

        'Set properties.

        Presentation = pres

        TaskTools = New TaskToolsHost

        'Create new instance of custom task pane.

        If pres Is Nothing Then
            Pane = Globals.PresentationPro.CustomTaskPanes.Add(TaskTools, "Task Tools")
        Else
            Pane = Globals.PresentationPro.CustomTaskPanes.Add(TaskTools, "Task Tools", pres.Application.ActiveWindow)
        End If

    End Sub

#End Region


#Region "EventHandlers"

    Private Sub TaskToolsTaskPane_VisibleChanged(sender As Object, e As EventArgs) Handles Pane.VisibleChanged

        'Load WPF control.

        If Pane.Visible Then

            If ExistingTask Is Nothing Then
                TaskTools.TaskToolsWPF.LoadTaskPane()
            Else
                ' Assigned before LoadTaskPane is called, so the load can use the shape.
                TaskTools.TaskToolsWPF.ExistingTask = ExistingTask
                TaskTools.TaskToolsWPF.LoadTaskPane()
            End If

        End If

    End Sub

#End Region

#Region "IDisposable Support"

    Protected Overridable Sub Dispose(disposing As Boolean)
        If disposing Then
            Pane.Dispose()
            TaskTools.Dispose()
            Presentation = Nothing
        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

End Class

' Wraps a custom task pane that hosts the swimlane tools control and ties it to a presentation's
' window. The constructor builds the Windows Forms host and adds it to the add-in's task pane
' collection. Each time the pane becomes visible, the WPF control inside the host is told to load.
' Dispose releases the pane, then the host, and clears the presentation reference.
Imports System.Windows.Forms
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Tools

Public Class SwimlaneToolsTaskPane
    Implements IDisposable

#Region "Properties"

    ''' <summary>
    ''' Declared WithEvents so the VisibleChanged handler below is wired up as soon as the
    ''' constructor assigns the pane.
    ''' </summary>
    Public WithEvents Pane As CustomTaskPane
    Public Presentation As PowerPoint.Presentation
    Public SwimlaneTools As SwimlaneToolsHost

#End Region


#Region "Public Methods"

    Public Sub New(pres As PowerPoint.Presentation)

        'Set properties.

        Presentation = pres

        SwimlaneTools = New SwimlaneToolsHost

        'Create new instance of custom task pane.

        If pres Is Nothing Then
            ' With no presentation there is no window to attach to, so the pane is added without
            ' one.
            Pane = Globals.PresentationPro.CustomTaskPanes.Add(SwimlaneTools, "BRASATEC Swimlane Tools")
        Else
            ' Passing the active window ties the pane to that document window, so it shows only
            ' there.
            Pane = Globals.PresentationPro.CustomTaskPanes.Add(SwimlaneTools, "BRASATEC Swimlane Tools", pres.Application.ActiveWindow)
        End If

    End Sub

#End Region

#Region "EventHandlers"

    Private Sub TimelineToolsTaskPane_VisibleChanged(sender As Object, e As EventArgs) Handles Pane.VisibleChanged

        'Load WPF control.

        If Pane.Visible Then

            ' Runs on every show, not only the first, so the control reloads whenever the pane is
            ' reopened.
            SwimlaneTools.SwimlaneToolsWPF.LoadTaskPane()

        End If

    End Sub

#End Region

#Region "IDisposable Support"

    Protected Overridable Sub Dispose(disposing As Boolean)
        If disposing Then
            Pane.Dispose()
            SwimlaneTools.Dispose()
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

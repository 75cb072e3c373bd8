Imports System.Windows.Forms

Public Class SwimlaneToolsHost

#Region "Properties"

    Public ReadOnly Property SwimlaneToolsWPF As SwimlaneToolsWPF
        Get
            ' Returns the hosted child converted to SwimlaneToolsWPF; the Load handler creates
            ' that child, so read this property only after the form has loaded.
            Return ElementHost1.Child
        End Get
    End Property

#End Region

#Region "EventHandlers"

    Private Sub SwimlaneToolsHost_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        'Add WPF control to ElementHost.

        ElementHost1.Child = New SwimlaneToolsWPF

        PPTUtilities.SetScalePct(Me)

    End Sub

#End Region

End Class

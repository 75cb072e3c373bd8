' Windows Forms host that puts a new TaskToolsWPF control into its ElementHost on load and exposes
' that control through a read-only property.
Imports System.Windows.Forms

Public Class TaskToolsHost

#Region "Properties"

    Public ReadOnly Property TaskToolsWPF As TaskToolsWPF
        Get
            Return ElementHost1.Child
        End Get
    End Property

#End Region


#Region "EventHandlers"

    Private Sub TaskToolsHost_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        'Add WPF control to ElementHost.

        ElementHost1.Child = New TaskToolsWPF

        PPTUtilities.SetScalePct(Me)

    End Sub

#End Region

End Class

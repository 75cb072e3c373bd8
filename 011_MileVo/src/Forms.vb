''' <summary>
''' Holds one instance each of five dialog forms, all created with the holder, and disposes all five
''' together through the IDisposable pattern when Dispose is called.
''' </summary>
Public Class Forms
    Implements IDisposable

    Public AddOrRemoveDatesForm As New frmAddOrRemoveDates
    Public ProgressBarForm As New frmProgressBar
    Public ShapeTextToolsForm As New frmShapeTextTools
    Public AdvancedImportForm As New frmAdvancedMSPImport
    Public DependencyLinksForm As New frmDependencyLinks
    Public Sub New()

    End Sub
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        ' The forms are disposed only when disposing is True, which is the path taken through the
        ' public Dispose.
        If disposing Then
            Me.AddOrRemoveDatesForm.Dispose()
            Me.ProgressBarForm.Dispose()
            Me.ShapeTextToolsForm.Dispose()
            Me.AdvancedImportForm.Dispose()
            Me.DependencyLinksForm.Dispose()

        End If
    End Sub
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
End Class

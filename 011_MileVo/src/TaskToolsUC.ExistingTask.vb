' Keeps one PowerPoint shape on the task tools control, returning exactly what was last assigned.
Imports Microsoft.Office.Interop.PowerPoint
Partial Public Class TaskToolsUC
    Inherits System.Windows.Forms.UserControl

    Public Property ExistingTask As Shape
        Get
            Return _existingTask
        End Get
        Set(value As Shape)
            ' Nothing is accepted and stored as given.
            _existingTask = value
        End Set
    End Property

End Class

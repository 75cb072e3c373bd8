''' <summary>
''' Declares frmProgressBar, which has no fields, methods or handlers of its own.
''' </summary>
Public Class frmProgressBar

End Class

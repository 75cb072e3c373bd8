' Gathers a PowerPoint task shape's ID, primary type, style, start and finish into one plain
' object, reading each value through the Task helpers.
Option Explicit On

Imports PPT = Microsoft.Office.Interop.PowerPoint

Public Class ShapePropsForClip
    Public Property ID As String
    Public Property PrimaryType As String
    Public Property ShapeStyle As String
    Public Property Start As String
    Public Property Finish As String

    Public Shared Function FromTaskShape(ByVal taskShp As PPT.Shape) As ShapePropsForClip
        If taskShp IsNot Nothing Then
            Return New ShapePropsForClip With {
            .ID = Task.GetTaskShapeID(taskShp), .PrimaryType = Task.GetTaskShapePrimaryType(taskShp), .ShapeStyle = Task.GetTaskShapeStyle(taskShp), .Start = Task.GetTaskShapeStart(taskShp), .Finish = Task.GetTaskShapeFinish(taskShp)}
        Else
            ' Callers must check the result for Nothing, because a missing shape gives no object
            ' at all rather than one with empty fields.
            Return Nothing
        End If
    End Function
End Class

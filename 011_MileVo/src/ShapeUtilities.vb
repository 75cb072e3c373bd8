' Shared helpers for PowerPoint shapes: they pick a group's main member, find which open
' presentation and slide hold a shape, read the current selection, resize shapes by kind and
' snapshot z-order. The lookups match by shape name only. They try the active slide of the active
' presentation first, then scan each slide of each open presentation, so the first shape with that
' name wins. Most helpers catch COM exceptions and return a fallback instead.
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel

Imports FentaLin

Imports CyraVik.Common.Extensions

Public Class ShapeUtilities
    ''' <summary>
    ''' Returns the first group member whose name contains "center", ignoring case. If no member
    ''' matches, or Shp is not a group and GroupItems throws, Shp itself is returned.
    ''' </summary>
    Public Shared Function GetMainShape(Shp As PowerPoint.Shape) As PowerPoint.Shape
        Dim retval As PowerPoint.Shape
        retval = Shp
        Try
            For Each tmpShp As PowerPoint.Shape In Shp.GroupItems
                If tmpShp.Name.ToLower.Contains("center") Then
                    retval = tmpShp
                    Exit For
                End If
            Next
        Catch ex As Exception
            retval = Shp
        End Try
        Return retval
    End Function
    Public Shared Function GetShapePresentation(Shp As PowerPoint.Shape) As PowerPoint.Presentation
        Dim mypres As PowerPoint.Presentation = Nothing
        Try

            ' An exception here also selects the active presentation. So the scan below runs only
            ' if this lookup returns Nothing without throwing.
            If PPTUtilities.GetActivePpt().Slides.FindBySlideID(PPTUtilities.GetActiveSlideID()).Shapes(Shp.Name) IsNot Nothing Then
                mypres = PPTUtilities.GetActivePpt()
            End If
        Catch ex As Exception
            mypres = PPTUtilities.GetActivePpt()
        End Try
        If mypres Is Nothing Then
            For Each pres As PowerPoint.Presentation In Globals.PresentationPro.PPTApp.Presentations
                For i As Integer = 1 To pres.Slides.Count
                    ' This scan has no Try, unlike the one in GetShapeSlideID, so an exception
                    ' from a name lookup reaches the caller.
                    If pres.Slides(i).Shapes(Shp.Name) IsNot Nothing Then
                        mypres = pres
                        Exit For
                    End If
                Next
                If mypres IsNot Nothing Then Exit For
            Next
        End If

        Return mypres
    End Function

    Public Shared Function GetShapeSlideID(Shp As PowerPoint.Shape) As Integer
        ' A result of 0 means no slide holding a shape with this name was found.
        Dim retVal As Integer = 0
        Try

            If PPTUtilities.GetActivePpt().Slides.FindBySlideID(PPTUtilities.GetActiveSlideID()).Shapes(Shp.Name) IsNot Nothing Then
                retVal = PPTUtilities.GetActiveSlideID()
            End If
        Catch ex As Exception
            retVal = 0
        End Try
        If retVal = 0 Then
            For Each pres As PowerPoint.Presentation In Globals.PresentationPro.PPTApp.Presentations
                For i As Integer = 1 To pres.Slides.Count
                    ' The Try on each slide lets a failed name lookup on one slide move on to the
                    ' next.
                    Try
                        If pres.Slides(i).Shapes(Shp.Name) IsNot Nothing Then
                            retVal = pres.Slides(i).SlideID
                            ' Pushing i past Slides.Count ends the inner loop after this pass, and
                            ' the outer loop then stops on retVal <> 0.
                            i = 10000
                        End If
                    Catch ex As Exception
                    End Try
                Next
                If retVal <> 0 Then Exit For
            Next
        End If

        Return retVal
    End Function
    ''' <summary>
    ''' Returns Nothing whenever reading the active window's selection throws.
    ''' </summary>
    Public Shared Function GetSelectedShapes() As PowerPoint.ShapeRange
        Dim retVal As PowerPoint.ShapeRange
        Try
            retVal = Globals.PresentationPro.PPTApp.ActiveWindow.Selection.ShapeRange
        Catch ex As Exception
            retVal = Nothing
        End Try
        Return retVal
    End Function
    ''' <summary>
    ''' Works like GetSelectedShapes, but a failure gives an empty list, so callers can loop over
    ''' the result without a null check.
    ''' </summary>
    Public Shared Function GetSelectedShapesList() As List(Of PowerPoint.Shape)
        Dim retVal As List(Of PowerPoint.Shape)
        Try
            retVal = Globals.PresentationPro.PPTApp.ActiveWindow.Selection.ShapeRange.ToList
        Catch ex As Exception
            retVal = New List(Of PowerPoint.Shape)
        End Try
        Return retVal
    End Function
    ''' <summary>
    ''' A shape counts as grouped only if its first group item can be read. For a non-group,
    ''' GroupItems throws and the result is False.
    ''' </summary>
    Public Shared Function ShapeIsGroupedShape(Shp As PowerPoint.Shape) As Boolean
        Dim retVal As Boolean = False
        Dim tempStr As String
        Try
            tempStr = Shp.GroupItems.Item(1).Name
            retVal = True
        Catch ex As Exception
            retVal = False
        End Try
        Return retVal

    End Function
    ''' <summary>
    ''' Increment may be negative. For task shapes, milestones stay square because width is copied
    ''' from the new height, and "w/bar" shapes re-place their outer shapes afterwards. Gantt lines
    ''' and dependency links keep their height. Other shapes resize unless they are timeline or
    ''' status line shapes. All errors are ignored.
    ''' </summary>
    Public Shared Sub ChangeShapeHeight(Shp As PowerPoint.Shape, Increment As Double)
        Try
            If Shp.Name.ToLower.Contains("brasatec task shape") Then
                If Task.IsTaskTypeAMilestoneType(Shp) Then
                    Shp.Height += Increment
                    Shp.Width = Shp.Height
                ElseIf Shp.Name.ToLower.Contains("w/bar") Then
                    Shp.Height += Increment
                    Task.ResetOuterShapesLeftPostions(Shp)
                Else
                    If Task.GetTaskShapePrimaryType(Shp).ToLower <> "gantt line" And Task.GetTaskShapePrimaryType(Shp).ToLower <> "dependency link" Then
                        Shp.Height += Increment
                    End If
                End If
            ElseIf Not Shp.Name.ToLower.Contains("ssi timeline shape") And Not Shp.Name.ToLower.Contains("ssi status lin shape") Then
                Shp.Height += Increment
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Row x holds the name and the ZOrderPosition text of the x-th shape in Shapes order. For
    ''' example, 3 shapes fill rows 0 to 2, and an empty slide gives a zero-row array.
    ''' </summary>
    Public Shared Function GetZorderArray(Pres As PowerPoint.Presentation, SlideID As Integer) As String(,)
        Dim retVal(-1 + Pres.Slides.FindBySlideID(SlideID).Shapes.Count, 1) As String
        Dim x As Integer
        For Each shp As PowerPoint.Shape In Pres.Slides.FindBySlideID(SlideID).Shapes
            retVal(x, 0) = shp.Name
            retVal(x, 1) = CStr(shp.ZOrderPosition)
            x += 1
        Next
        Return retVal
    End Function

End Class

Imports CyraVik.Common.Extensions
Imports CyraVik.WPF.Extended

''' <summary>
''' Extension methods in VB must live in a Module. These extend Office interop and WPF types for the
''' whole add-in.
''' </summary>
Module Extentions
    ''' <summary>
    ''' Converts the color into an ARGB Integer value
    ''' </summary>
    ''' <param name="col">BRASATECColor object</param>
    ''' <returns>Integer representing the color in ARGB format</returns>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension> Public Function ToARGB(ByVal col As BRASATECColor) As Integer
        Return ColorUtilities.RGBtoARGB(col.RGB)
    End Function

    ''' <summary>
    ''' Reading GroupItems on a shape that is not a group throws, so any exception here means "no
    ''' grouped items".
    ''' </summary>
    <System.Runtime.CompilerServices.Extension> Public Function HasGroupedItems(ByVal shp As PowerPoint.Shape) As Boolean
        'Checks the number of shapes inside a group...used to prevent strange errors
        Try
            If shp.GroupItems.Count > 0 Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            'Not the group shape
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Always pair this with OptimizeExcelEnd. Until that runs, formulas do not recalculate and the
    ''' Excel window does not redraw.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension> Public Sub OptimizeExcelStart(ByVal xlApp As Microsoft.Office.Interop.Excel.Application)

        'Pass the Excel application reference in so it can be optimized to run faster using manual calculation mode and stop updating the screen
        xlApp.ScreenUpdating = False
        xlApp.Calculation = Microsoft.Office.Interop.Excel.XlCalculation.xlCalculationManual

    End Sub

    <System.Runtime.CompilerServices.Extension> Public Sub OptimizeExcelEnd(ByVal xlApp As Microsoft.Office.Interop.Excel.Application)

        'Pass the Excel application reference in to have it idled back down to normal operating state calculation mode and resume updating the screen
        xlApp.ScreenUpdating = True
        ' This always restores automatic calculation, whatever mode Excel was in before
        ' OptimizeExcelStart.
        xlApp.Calculation = Microsoft.Office.Interop.Excel.XlCalculation.xlCalculationAutomatic

    End Sub

    ''' <summary>
    ''' Extension to convert Array of Integers to an Array of strings
    ''' </summary>
    ''' <param name="IntArray">Integer Array to convert</param>
    ''' <returns>String Array(IntArray)</returns>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension> Public Function ToStringArray(ByVal IntArray() As Integer) As String()

        If IntArray IsNot Nothing Then
            ' An empty array gives an empty array, but a Nothing array gives Nothing, which
            ' callers such as String.Join must handle.
            Return (From x In IntArray Select s = x.ToString).ToArray
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Extension to convert PPT ShapeCollection to List(Of PowerPoint.Shape)
    ''' </summary>
    ''' <param name="shps">PowerPoint ShapeCollection</param>
    ''' <returns>List of PowerPoint Shapes</returns>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension> Public Function ToList(ByVal shps As PowerPoint.Shapes) As List(Of PowerPoint.Shape)

        'Takes a ShapeCollection and converts it to a list
        Dim i As Integer
        ' Unlike the GroupShapes overload, a Nothing input makes this return Nothing, not an empty
        ' list.
        Dim ShapeList As New List(Of PowerPoint.Shape)

        If shps IsNot Nothing Then
            'Populate the ShapeList list
            For i = 1 To shps.Count
                ShapeList.Add(shps(i))
            Next
        Else
            ShapeList = Nothing
        End If
        Return ShapeList
    End Function

    ''' <summary>
    ''' Extension to convert PowerPoint shape range to List(of PowerPoint.shape)
    ''' </summary>
    ''' <param name="ShpRng">A PowerPoint shape range object</param>
    ''' <returns>List of PowerPoint Shapes</returns>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension> Public Function ToList(ByVal ShpRng As PowerPoint.ShapeRange) As List(Of PowerPoint.Shape)
        ' A Nothing range returns Nothing, not an empty list, so callers must check before they
        ' enumerate.
        Dim ShapeList As New List(Of PowerPoint.Shape)

        'Takes a ShapeRange and converts it to a list
        If ShpRng IsNot Nothing Then
            'Populate the ShapeList list
            For Each shp As PowerPoint.Shape In ShpRng
                ShapeList.Add(shp)
            Next
        Else
            ShapeList = Nothing
        End If
        Return ShapeList
    End Function

    ''' <summary>
    ''' Extension to retrieve the grouped items in a powerpoint.Group object as a list of PowerPoint.Shape
    ''' </summary>
    ''' <param name="GroupShapes">Shape.GroupItems object</param>
    ''' <returns>List(of PowerPoint.Shape)</returns>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension> Public Function ToList(ByVal GroupShapes As PowerPoint.GroupShapes) As List(Of PowerPoint.Shape)
        'Takes a GroupShape object and creates a list of those items

        Dim ShapeList As New List(Of PowerPoint.Shape)
        'Populate the ShapeList list
        If GroupShapes IsNot Nothing Then
            ' A Nothing GroupShapes returns an empty list here, unlike the other two ToList
            ' overloads.
            For Each shp As PowerPoint.Shape In GroupShapes
                ShapeList.Add(shp)
            Next
        End If
        Return ShapeList
    End Function

    ''' <summary>
    ''' Extension to add a .Presentation property to a PowerPoint Shape object
    ''' </summary>
    ''' <param name="Shp">PowerPoint.Shape object</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension> Public Function Presentation(ByVal Shp As PowerPoint.Shape) As PowerPoint.Presentation
        'Add a .Presentation property to a PowerPoint shape object

        If Shp IsNot Nothing Then
            Return ShapeUtilities.GetShapePresentation(Shp)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Extension to add a .SlideID to a PowerPoint.Shape object
    ''' </summary>
    ''' <param name="Shp">PowerPoint.Shape object</param>
    ''' <returns>Integer(SlideID)</returns>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension> Public Function SlideID(ByVal Shp As PowerPoint.Shape) As Integer
        'Add a .SlideID propert to a PowerPoint shape object

        If Shp IsNot Nothing Then
            Return ShapeUtilities.GetShapeSlideID(Shp)
        Else
            ' Zero stands for "no shape", so callers can test for it without catching an
            ' exception.
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Extension to get child Visual items of a parent Visual
    ''' </summary>
    ''' <param name="parent">Visual object</param>
    ''' <param name="recurse">Enumerate children recursively</param>
    ''' <returns>Child items of the parent as Media.Visuals</returns>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension> Public Iterator Function GetChildren(parent As System.Windows.Media.Visual, Optional recurse As Boolean = True) As  _
    Collections.Generic.IEnumerable(Of System.Windows.Media.Visual)
        ' This walks the tree depth-first, yielding each child before its own children. Children
        ' that are not Visual, and everything beneath them, are skipped.
        For i As Integer = 0 To System.Windows.Media.VisualTreeHelper.GetChildrenCount(parent) - 1
            Dim v = TryCast(System.Windows.Media.VisualTreeHelper.GetChild(parent, i), System.Windows.Media.Visual)
            If v IsNot Nothing Then
                Yield v
                If recurse Then
                    For Each u In GetChildren(v, recurse)
                        Yield u
                    Next
                End If
            End If
        Next
    End Function

End Module

Option Explicit On
Imports PPT = Microsoft.Office.Interop.PowerPoint
Imports CyraVik.Common.Application

''' <summary>
''' treats a set of task shapes as one row ("plane") that is aligned and numbered together
''' </summary>
Public Class TaskShapePlane
    Private _shps As PPT.ShapeRange
    Private _minStartDate As Date
    Private _maxFinishDate As Date

    Public ReadOnly Property MinStartDate As Date
        Get
            Return Task.GetShapeListDateExtrema(_shps.ToList, True)
        End Get
    End Property

    Public ReadOnly Property MaxFinishDate As Date
        Get
            Return Task.GetShapeListDateExtrema(_shps.ToList, False)
        End Get
    End Property

    Public Property PlaneShapes As PPT.ShapeRange
        Get
            Return _shps
        End Get
        Set(ByVal value As PPT.ShapeRange)
            _shps = value
        End Set
    End Property

    Public ReadOnly Property Top As Double
        Get
            Dim shp As PPT.Shape
            ' starts high so any shape wins; an empty range returns 10000
            Dim tmp As Double = 10000
            For Each shp In _shps
                If shp.Top < tmp Then
                    tmp = shp.Top
                End If
            Next
            Return tmp
        End Get
    End Property

    Public ReadOnly Property MaxHeight As Double
        Get
            Dim tmp As Double = 0
            Dim shp As PPT.Shape
            For Each shp In _shps
                If shp.Height > tmp Then
                    tmp = shp.Height
                End If
            Next
            Return tmp
        End Get
    End Property

    Public ReadOnly Property Left As Single
        Get
            Return _shps.ToList.Min(Function(x) x.Left)
        End Get
    End Property

    Public ReadOnly Property Width As Single
        Get
            Dim shpList = _shps.ToList
            Dim minLeft = shpList.Min(Function(x) x.Left)
            ' the right edge is the greatest Left + Width of any shape, e.g. Left 10 Width 30
            ' and Left 50 Width 20 give 70 - 10 = 60
            Dim maxRight = shpList.Max(Function(shp) shp.Left + shp.Width)
            Return CSng(maxRight - minLeft)
        End Get
    End Property

    Public Sub New(ByVal TaskShapeRange As PPT.ShapeRange)
        ' a Nothing range leaves _shps unset until PlaneShapes is given a value
        If TaskShapeRange IsNot Nothing Then
            _shps = TaskShapeRange
        End If
    End Sub

    Public Sub CreatePlane()
        'throw out any existing plane number
        UnNumberPlaneShapes()
        AlignPlaneShapes()
        'assign plane number
        AssignPlaneNumber()
        'reconnect shapes to their refs in case they got broken by alignment
        Try
            ' ShapeRange is 1-based, so this is the first shape; a failed reconnect is ignored so
            ' the new number stays
            Task.ReconnectReferenceConnectors(_shps(1).Presentation, _shps(1).SlideID)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub AssignPlaneNumber()
        ' the highest number is read from the active slide, not from the slide holding _shps
        Dim currentPlaneNumber As Integer = GetHighestPlaneNumber()
        Dim shp As PPT.Shape
        For Each shp In _shps
            ' case-insensitive check; tagged shapes are renumbered in place, untagged ones get
            ' ",Plane:n" added to their name
            If shp.Name.ToLower.Contains("plane:") Then
                'update the planes shape and its associated shapes
                Task.UpdateShapePlaneNumber(shp, currentPlaneNumber + 1)
                'also update the grouped item plane number if appropriate
                If Task.GetGroupedTaskMainShape(shp) IsNot shp Then
                    Task.UpdateShapePlaneNumber(Task.GetGroupedTaskMainShape(shp), currentPlaneNumber + 1)
                End If
                'update the plane number in the name so can be recreated by next author who isn't using this tool
            Else
                If shp.HasGroupedItems Then
                    With Task.GetGroupedTaskMainShape(shp)
                        .Name = .Name & ",Plane:" & CStr(currentPlaneNumber + 1)
                    End With
                End If
                shp.Name = shp.Name & ",Plane:" & CStr(currentPlaneNumber + 1)
            End If
        Next
    End Sub

    Public Sub AlignPlaneShapes()
        'just in case plane shapes arent currently aligned, keep track of the 
        'current top value and top value after calling the msoalignmiddles
        'then use the difference in value to align all plane shapes
        If _shps.Count > 1 Then
            ' the second loop indexes origTops in the same For Each order, so the two loops must
            ' walk the range identically
            Dim origTops(_shps.Count - 1) As Double
            Dim thisIndex As Integer = 0
            Dim shp As PPT.Shape
            For Each shp In _shps
                origTops(thisIndex) = shp.Top
                thisIndex += 1
            Next
            ' msoFalse aligns the shapes to each other rather than to the slide; only the task
            ' shapes move here
            _shps.Align(Microsoft.Office.Core.MsoAlignCmd.msoAlignMiddles, Microsoft.Office.Core.MsoTriState.msoFalse)
            thisIndex = 0
            For Each shp In _shps
                AlignAllTaskShapeSupportingShapes(shp, origTops(thisIndex))
                thisIndex += 1
            Next
        End If
    End Sub

    Private Sub UnNumberPlaneShapes()
        For Each shp In _shps
            If shp.Name.ToLower.Contains("plane:") Then Task.UpdateShapePlaneNumber(shp, -1)
        Next
    End Sub

    Private Sub AlignAllTaskShapeSupportingShapes(ByVal taskShp As PPT.Shape, ByVal oldTop As Double)
        'if this is a formatted gantt, move the textbox, and ganttline shapes
        If Task.TaskIsFormattedGantt(taskShp) Then
            Try
                ' the text box is snapped to the task top, the other shapes are shifted by the
                ' move, e.g. old top 100 and new top 120 gives +20; an error here still lets the
                ' progress bar and refs move
                Task.GetGanttTaskTextBox(taskShp).Top = taskShp.Top
                Dim shp As PPT.Shape = Task.GetTaskGanttLineShp(taskShp)
                shp.Top = shp.Top + (taskShp.Top - oldTop)
            Catch ex As Exception
            End Try
        End If
        'if this is a progress bar task, move the progress bar shape
        Dim pbarShp As PPT.Shape = ProgressBar.GetTaskProgressBarShape(taskShp)
        If pbarShp IsNot Nothing Then
            Dim shp = pbarShp
            shp.Top = shp.Top + (taskShp.Top - oldTop)
        End If
        'move the reference shapes, if any
        Dim arrRefShps() As PPT.Shape = Task.GetTaskReferenceShapes(taskShp)
        If arrRefShps IsNot Nothing Then
            Dim i As Integer
            For i = 0 To UBound(arrRefShps)
                Dim shp = arrRefShps(i)
                shp.Top = shp.Top + (taskShp.Top - oldTop)
            Next
        End If

    End Sub

    Private Function GetHighestPlaneNumber() As Integer
        Dim maxPlaneNumber As Integer = 0
        Dim shpPlaneNumber As Integer
        Dim shp As PPT.Shape
        For Each shp In PPTUtilities.GetActivePpt.Slides.FindBySlideID(PPTUtilities.GetActiveSlideID).Shapes
            ' only shapes with this name are counted; none found gives 0, so the first row is 1
            If shp.Name.ToLower.Contains("brasatec task shape") Then
                shpPlaneNumber = Task.GetShapePlaneNumber(shp)
                If shpPlaneNumber > maxPlaneNumber Then maxPlaneNumber = shpPlaneNumber
            End If
        Next
        Return maxPlaneNumber
    End Function

    Public Shared Sub RemoveSelectedShapesFromPlanes()
        'get the selected shapes
        Dim selectedShps As PPT.ShapeRange = Nothing
        selectedShps = ShapeUtilities.GetSelectedShapes()

        If selectedShps IsNot Nothing Then
            'loop through the selected shapes
            Dim shp As PPT.Shape
            For Each shp In selectedShps
                'if it is task shape
                If shp.Name.ToLower.Contains("plane:") Then
                    'set the shape plane number to -1
                    Task.UpdateShapePlaneNumber(shp, -1)
                    'if it is grouped shape
                    If shp.HasGroupedItems Then
                        'do same for the grouped shape
                        Task.UpdateShapePlaneNumber(shp.GroupItems(1), -1)
                    End If
                End If
            Next
            ' shown even when no selected shape had a plane tag
            MsgBox("Done", MsgBoxStyle.Information, "Presentation Professional")
        Else
            MsgBox("No shapes are selected. Please select a group of shapes and try again.", MsgBoxStyle.Exclamation, "Presentation Professional")
        End If
    End Sub
End Class

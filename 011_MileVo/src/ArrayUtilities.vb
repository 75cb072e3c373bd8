' Shared array helpers for shapes, task panes and task planes. The ReOrganize methods compact an
' array in place by dropping Nothing entries. The Sort and Order functions reorder their
' argument's elements with a nested exchange sort, keyed on Top or on a task's start or finish
' date. They return Nothing if anything throws. The Convert functions map between Integer, Double
' and String arrays and build their results one element at a time with ReDim Preserve.
Imports Microsoft.Office.Interop

Public Class ArrayUtilities

    ''' <summary>
    ''' Replaces Arr with a new array holding only its non-Nothing entries, in their original order.
    ''' For example, {a, Nothing, b} becomes {a, b}. If every entry is Nothing, or Arr is empty, Arr
    ''' ends up as Nothing rather than an empty array.
    ''' </summary>
    Public Shared Sub ReOrganizeTimelineToolsTaskPaneArray(ByRef Arr() As TimelineToolsTaskPane)
        Dim index As Integer
        Dim newIndex As Integer = 0
        Dim newArr() As TimelineToolsTaskPane = Nothing

        For index = 0 To UBound(Arr)
            If Arr(index) IsNot Nothing Then
                ' The array grows by one slot per kept item, so each kept item costs a copy of
                ' everything kept so far.
                ReDim Preserve newArr(newIndex)
                newArr(newIndex) = Arr(index)
                newIndex = newIndex + 1
            End If
        Next index

        Arr = newArr
    End Sub
    ''' <summary>
    ''' Same compaction as for the timeline panes, applied to task tool panes.
    ''' </summary>
    Public Shared Sub ReOrganizeTaskToolsTaskPaneArray(ByRef Arr() As TaskToolsTaskPane)
        Dim index As Integer
        Dim newIndex As Integer = 0
        Dim newArr() As TaskToolsTaskPane = Nothing

        For index = 0 To UBound(Arr)
            If Arr(index) IsNot Nothing Then
                ReDim Preserve newArr(newIndex)
                newArr(newIndex) = Arr(index)
                newIndex = newIndex + 1
            End If
        Next index

        Arr = newArr
    End Sub


    ''' <summary>
    ''' Same compaction again, for swimlane tool panes.
    ''' </summary>
    Public Shared Sub ReOrganizeSwimlaneToolsTaskPaneArray(ByRef Arr() As SwimlaneToolsTaskPane)
        Dim index As Integer
        Dim newIndex As Integer = 0
        Dim newArr() As SwimlaneToolsTaskPane = Nothing

        For index = 0 To UBound(Arr)
            If Arr(index) IsNot Nothing Then
                ReDim Preserve newArr(newIndex)
                newArr(newIndex) = Arr(index)
                newIndex = newIndex + 1
            End If
        Next index

        Arr = newArr
    End Sub

    ''' <summary>
    ''' Same compaction for interop shapes. Only the references are dropped; the shapes themselves
    ''' are untouched.
    ''' </summary>
    Public Shared Sub ReOrganizeShapeArray(ByRef Arr() As PowerPoint.Shape)
        Dim index As Integer
        Dim newIndex As Integer = 0
        Dim newArr() As PowerPoint.Shape = Nothing

        For index = 0 To UBound(Arr)
            If Arr(index) IsNot Nothing Then
                ReDim Preserve newArr(newIndex)
                newArr(newIndex) = Arr(index)
                newIndex = newIndex + 1
            End If
        Next index

        Arr = newArr
    End Sub

    ''' <summary>
    ''' Sorts ascending by Top. The swaps happen inside the caller's own array object, so the caller
    ''' sees the new order as well as the return value. Trace with Tops {30,10,20}: i=0 swaps in 10,
    ''' giving {10,30,20}; i=1 swaps 20 with 30, giving {10,20,30}. Equal Tops are never swapped,
    ''' but the sort is not stable.
    ''' </summary>
    Public Shared Function SortShapeArrayTopToBottom(shapeArray() As PowerPoint.Shape) As PowerPoint.Shape()
        Try
            Dim i As Integer
            Dim j As Integer
            Dim temp As PowerPoint.Shape

            For i = 0 To UBound(shapeArray)
                For j = i To UBound(shapeArray)
                    ' Each swap leaves the smaller Top at position i, so later j values compare
                    ' against the current minimum.
                    If shapeArray(j).Top < shapeArray(i).Top Then
                        temp = shapeArray(j)
                        shapeArray(j) = shapeArray(i)
                        shapeArray(i) = temp
                    End If
                Next j
            Next i

        Catch ex As Exception
            ' Returning Nothing is the only failure signal, and earlier swaps may already have
            ' reordered the caller's array.
            shapeArray = Nothing
        End Try
        Return shapeArray
    End Function

    ''' <summary>
    ''' Same ascending sort by Top, for task shape planes.
    ''' </summary>
    Public Shared Function SortShapePlaneArrayTopToBottom(PlaneArray() As TaskShapePlane) As TaskShapePlane()
        Try
            Dim i As Integer
            Dim j As Integer
            Dim temp As TaskShapePlane

            For i = 0 To UBound(PlaneArray)
                For j = i To UBound(PlaneArray)
                    If PlaneArray(j).Top < PlaneArray(i).Top Then
                        temp = PlaneArray(j)
                        PlaneArray(j) = PlaneArray(i)
                        PlaneArray(i) = temp
                    End If
                Next j
            Next i

        Catch ex As Exception
            PlaneArray = Nothing
        End Try
        Return PlaneArray
    End Function


    ''' <summary>
    ''' Mirror of the top-to-bottom sort: the greater Top wins position i, so the lowest shape on
    ''' the slide comes first.
    ''' </summary>
    Public Shared Function SortShapeArrayBottomToTop(shapeArray() As PowerPoint.Shape) As PowerPoint.Shape()
        Try
            Dim i As Integer
            Dim j As Integer
            Dim temp As PowerPoint.Shape

            For i = 0 To UBound(shapeArray)
                For j = i To UBound(shapeArray)
                    If shapeArray(j).Top > shapeArray(i).Top Then
                        temp = shapeArray(j)
                        shapeArray(j) = shapeArray(i)
                        shapeArray(i) = temp
                    End If
                Next j
            Next i
        Catch ex As Exception
            shapeArray = Nothing
        End Try
        Return shapeArray
    End Function

    ''' <summary>
    ''' Each Integer becomes its string form through implicit conversion. A Nothing or empty input
    ''' returns Nothing.
    ''' </summary>
    Public Shared Function ConvertArrayIntoStringArray(arr() As Integer) As String()
        Dim outArr() As String = Nothing
        If arr IsNot Nothing Then
            For i As Integer = 0 To UBound(arr)
                ReDim Preserve outArr(i)
                outArr(i) = arr(i)
            Next
        End If
        Return outArr
    End Function


    ''' <summary>
    ''' Double counterpart. An empty input also returns Nothing because the loop never runs.
    ''' </summary>
    Public Shared Function ConvertArrayIntoStringArray(arr() As Double) As String()
        Dim outArr() As String = Nothing

        For i As Integer = 0 To UBound(arr)
            ReDim Preserve outArr(i)
            outArr(i) = arr(i)
        Next

        Return outArr
    End Function


    ''' <summary>
    ''' Parses each trimmed entry with CInt and silently skips entries that fail. For example, {"
    ''' 4", "x", "7"} gives {4, 7}. CInt also accepts text with a fractional part and rounds it, so
    ''' "2.5" gives 2. If nothing parses, the result is Nothing.
    ''' </summary>
    Public Shared Function ConvertArrayIntoIntArray(arr() As String) As Integer()
        Dim outArr() As Integer = Nothing

        Dim count As Integer = 0

        For i As Integer = 0 To UBound(arr)
            Try
                Dim varInt As Integer = CInt(Trim(arr(i)))
                ReDim Preserve outArr(count)
                outArr(count) = varInt
                count = count + 1
            Catch ex As Exception

            End Try
        Next

        Return outArr
    End Function

    ''' <summary>
    ''' Sorts ascending by Task.GetTaskShapeStart, calling it twice per comparison. The array is
    ''' reordered in place even though it is passed ByVal. Any exception, including one from reading
    ''' a date, makes the result Nothing.
    ''' </summary>
    Public Shared Function OrderTaskShapeArrayByStartDate(ByVal TaskShapes() As PowerPoint.Shape) As PowerPoint.Shape()
        Try

            Dim i As Integer
            Dim j As Integer
            Dim temp As PowerPoint.Shape

            For i = 0 To UBound(TaskShapes)
                For j = i To UBound(TaskShapes)
                    If Task.GetTaskShapeStart(TaskShapes(j)) < Task.GetTaskShapeStart(TaskShapes(i)) Then
                        temp = TaskShapes(j)
                        TaskShapes(j) = TaskShapes(i)
                        TaskShapes(i) = temp
                    End If
                Next
            Next
        Catch ex As Exception
            TaskShapes = Nothing
        End Try

        Return TaskShapes
    End Function

    ''' <summary>
    ''' Despite the name, the &gt;= test puts the latest finish first. Trace with finishes {1,3,2}:
    ''' i=0 moves 3 to the front, giving {3,1,2}; i=1 swaps in 2, giving {3,2,1}.
    ''' </summary>
    Public Shared Function OrderTaskShapeArrayByFinishDate(ByVal TaskShapes() As PowerPoint.Shape) As PowerPoint.Shape()
        Try
            Dim i As Integer
            Dim j As Integer
            Dim temp As PowerPoint.Shape
            Dim dtFinish As DateTime

            For i = 0 To UBound(TaskShapes)
                dtFinish = Task.GetTaskShapeFinish(TaskShapes(i))
                For j = i To UBound(TaskShapes)
                    ' With >=, j=i always swaps an element with itself, which is harmless. An
                    ' entry whose finish equals the one at i is exchanged with it.
                    If Task.GetTaskShapeFinish(TaskShapes(j)) >= dtFinish Then
                        temp = TaskShapes(j)
                        TaskShapes(j) = TaskShapes(i)
                        TaskShapes(i) = temp
                        ' dtFinish is refreshed so that later j values compare against the element
                        ' now at position i.
                        dtFinish = Task.GetTaskShapeFinish(TaskShapes(i))
                    End If
                Next
            Next
        Catch ex As Exception
            TaskShapes = Nothing
        End Try
        Return TaskShapes
    End Function


    ''' <summary>
    ''' Stops at the first entry CInt rejects. An empty array returns True. Fractional text such as
    ''' "2.5" passes, since CInt rounds it instead of failing.
    ''' </summary>
    Public Shared Function AllItemsInArrayAreInteger(arr() As String) As Boolean
        Dim allIntegers As Boolean = True

        For i As Integer = 0 To UBound(arr)
            Try
                Dim parsed As Integer = CInt(arr(i))
            Catch ex As Exception
                allIntegers = False
                Exit For
            End Try
        Next

        Return allIntegers
    End Function


End Class

' Lists the task shapes on the active PowerPoint slide, filtered by primary task type, and lets
' the user select, delete, realign text in, or nudge the shapes picked in the list.
' PopulateDisplayTypes fills the type combo box, and setting its text raises TextChanged, which
' rebuilds the list through PopulateLsvTasks. That rebuild keeps _shapeArray parallel to the list
' rows, so row Index maps to _shapeArray(Index), and every action handler depends on that mapping.
' Each action catches and ignores exceptions one shape at a time, so a failing shape does not stop
' the rest.
Imports Microsoft.Office.Interop
Public Class frmShapeTextTools

    ''' <summary>
    ''' Holds the shape behind each list row at the same index; rebuilt on every repopulation, and a
    ''' deleted entry stays Nothing until the next rebuild.
    ''' </summary>
    Private _shapeArray() As Microsoft.Office.Interop.PowerPoint.Shape
    Private ReadOnly Property _pptApp() As PowerPoint.Application = Globals.PresentationPro.PPTApp
    ''' <summary>
    ''' While False, cboDisplayOnly_TextChanged ignores text changes, so clearing the items does not
    ''' trigger a rebuild.
    ''' </summary>
    Private _update As Boolean = True
    ''' <summary>
    ''' True once the list columns have been scaled to the display DPI.
    ''' </summary>
    Private _columnsScaled As Boolean = False

    Private Sub frmShapeTextTools_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        PopulateDisplayTypes()
    End Sub

    Private Sub PopulateDisplayTypes()
        Dim slideTaskTypes() As String
        slideTaskTypes = Task.GetAllCurrentTaskTypes(PPTUtilities.GetActivePpt, PPTUtilities.GetActiveSlideID)
        Dim i As Integer = 0
        ' Scale factor is horizontal DPI over 96, so at 144 DPI ScalePct is 1.5 and a 100-pixel
        ' column becomes 150; it is stored on the shared Globals object.
        Dim g As Graphics = Me.CreateGraphics
        Globals.PresentationPro.ScalePct = (g.DpiX / 96)
        g.Dispose()
        ' This method runs again on every slide change, and scaling the columns each time would
        ' compound their widths.
        If Not _columnsScaled Then
            For i = 0 To Me.lsvTasks.Columns.Count - 1
                Me.lsvTasks.Columns(i).Width = Me.lsvTasks.Columns(i).Width * Globals.PresentationPro.ScalePct
            Next
            _columnsScaled = True
        End If
        Try
            _update = False
            cboDisplayOnly.Items.Clear()
            _update = True
            cboDisplayOnly.Items.Add("All")
            For i = 0 To UBound(slideTaskTypes)
                cboDisplayOnly.Items.Add(slideTaskTypes(i))
            Next
            cboDisplayOnly.Text = cboDisplayOnly.Items(0)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub PopulateLsvTasks(ByVal type As String)
        Dim shp As Microsoft.Office.Interop.PowerPoint.Shape
        Dim i As Integer = 0
        Dim taskShapesArray() As Microsoft.Office.Interop.PowerPoint.Shape
        Dim mainText As String
        Dim taskType As String
        Dim groupedTaskMain As Microsoft.Office.Interop.PowerPoint.Shape
        ' Sorting makes the list order follow the vertical position of the shapes on the slide.
        taskShapesArray = ArrayUtilities.SortShapeArrayTopToBottom(Task.GetTaskShapeArray(PPTUtilities.GetActivePpt, PPTUtilities.GetActiveSlideID))
        lsvTasks.Items.Clear()
        ' Reset to a single empty slot before the early exit, so with no task shapes the array
        ' holds one Nothing entry and the list is empty.
        ReDim _shapeArray(0)
        If taskShapesArray Is Nothing Then Exit Sub
        For Each shp In taskShapesArray
            ' Gantt pieces, reference connectors and dependency links are excluded by a
            ' case-insensitive name match.
            If Not shp.Name.ToLower.Contains("gantt") And _
               Not shp.Name.ToLower.Contains("reference connector") And _
               Not shp.Name.ToLower.Contains("dependency link") Then
                groupedTaskMain = Task.GetGroupedTaskMainShape(shp)
                taskType = Task.GetTaskShapePrimaryType(groupedTaskMain)
                ' "All" accepts every shape, and otherwise the primary type must match
                ' case-insensitively. Both branches append to _shapeArray and to the list
                ' together, so i always equals the new row's index.
                If type.ToLower = "all" Then
                    ReDim Preserve _shapeArray(i)
                    ' The listed shape itself is stored, not its grouped main shape, so later
                    ' actions act on what the row names.
                    _shapeArray(i) = shp
                    i = i + 1
                    mainText = GetMainText(taskType, groupedTaskMain, shp)
                    lsvTasks.Items.Add(mainText)
                    lsvTasks.Items(lsvTasks.Items.Count - 1).SubItems.Add(taskType)

                ElseIf taskType.ToLower = type.ToLower Then
                    ReDim Preserve _shapeArray(i)
                    _shapeArray(i) = shp
                    i = i + 1
                    mainText = GetMainText(taskType, groupedTaskMain, shp)
                    lsvTasks.Items.Add(mainText)
                    lsvTasks.Items(lsvTasks.Items.Count - 1).SubItems.Add(taskType)
                End If
            End If
        Next shp
    End Sub

    ''' <summary>
    ''' mainShp is ByRef, so the reassignments below also change the caller's groupedTaskMain, which
    ''' is reloaded on the next loop pass.
    ''' </summary>
    Private Function GetMainText(ByVal taskType As String, _
                                 ByRef mainShp As Microsoft.Office.Interop.PowerPoint.Shape, _
                                 ByRef shpOG As Microsoft.Office.Interop.PowerPoint.Shape) As String
        Dim mainText As String = ""
        ' Progress bars and reference tasks take their text from the task shape found by the ID
        ' stored on shpOG, then add shpOG's own text. For example, "Design" and "50%" give "Design
        ' Progress bar - 50%".
        If taskType.ToLower = "progress bar" Or taskType.ToLower.Contains("reference task") Then
            mainShp = Task.GetTaskShapeByID(PPTUtilities.GetActivePpt, _
                                            PPTUtilities.GetActiveSlideID, _
                                            Task.GetTaskShapeID(shpOG))
        End If
        ' Formatted Gantt tasks keep their text in a separate text box, which is read instead.
        If Task.TaskIsFormattedGantt(shpOG) Then
            mainShp = Task.GetGanttTaskTextBox(mainShp)
            mainText = Task.GetTaskMainText(mainShp)
        Else
            mainText = Task.GetTaskMainText(mainShp)
        End If
        If taskType.ToLower = "progress bar" Then
            mainText = mainText & " Progress bar - " & shpOG.TextFrame.TextRange.Text
        End If
        If taskType.ToLower.Contains("reference task") Then
            mainText = mainText & " Reference task - " & shpOG.TextFrame.TextRange.Text
        End If
        Return mainText
    End Function

    Private Sub cboDisplayOnly_TextChanged(sender As Object, e As EventArgs) Handles cboDisplayOnly.TextChanged
        If _update Then
            ' Typed text rebuilds the list only when the validator accepts it as an option.
            If InputValidation.ComboBoxInputIsValidOption(Me.cboDisplayOnly, True) Then
                PopulateLsvTasks(cboDisplayOnly.Text)
            End If
        End If
    End Sub

    Private Sub btnFindShapes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFindShapes.Click
        SelectShapes()
    End Sub

    Private Sub SelectShapes()
        Dim Index As Integer
        For Index = 0 To lsvTasks.Items.Count - 1
            If lsvTasks.Items(Index).Selected = True Then
                Try
                    ' Passing False adds to the current PowerPoint selection instead of replacing
                    ' it, so every highlighted row ends up selected. A Nothing entry or a removed
                    ' shape just throws and is skipped.
                    _shapeArray(Index).Select(False)
                Catch ex As Exception

                End Try
            Else
            End If
        Next
        Me.Activate()
    End Sub

    Private Sub btnDeleteShapes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDeleteShapes.Click
        ' Starts a fresh undo entry, so the deletions that follow group apart from earlier edits.
        Globals.PresentationPro.PPTApp.StartNewUndoEntry()
        DeleteShapes()
    End Sub

    Private Sub DeleteShapes()
        Dim Index As Integer
        For Index = 0 To lsvTasks.Items.Count - 1
            If lsvTasks.Items(Index).Selected = True Then
                Try
                    ' The connector is found by the connected shape's name, so it must be removed
                    ' while the milestone still exists.
                    If _shapeArray(Index).Name.ToLower.Contains("reference milestone") Then
                        'Remove reference connector
                        DeleteReferenceConnector(_shapeArray(Index))
                    End If
                    _shapeArray(Index).Delete()
                    _shapeArray(Index) = Nothing
                Catch ex As Exception

                End Try
            End If
        Next
        ' Rebuilding drops the rows of deleted shapes and realigns the row indices with
        ' _shapeArray.
        PopulateLsvTasks(cboDisplayOnly.Text)
        Me.Activate()
    End Sub

    ''' <summary>
    ''' Either end of a connector may attach to ogShp. Only the first match is deleted, and Exit For
    ''' stops the enumeration right after the collection changes.
    ''' </summary>
    Private Sub DeleteReferenceConnector(ByVal ogShp As PowerPoint.Shape)
        Dim connectorShp As PowerPoint.Shape
        For Each connectorShp In PPTUtilities.GetActivePpt.Slides.FindBySlideID(PPTUtilities.GetActiveSlideID).Shapes
            If connectorShp.Name.ToLower.Contains("reference connector") Then
                If (connectorShp.ConnectorFormat.BeginConnected = Microsoft.Office.Core.MsoTriState.msoTrue AndAlso _
                    connectorShp.ConnectorFormat.BeginConnectedShape.Name = ogShp.Name) OrElse _
                   (connectorShp.ConnectorFormat.EndConnected = Microsoft.Office.Core.MsoTriState.msoTrue AndAlso _
                    connectorShp.ConnectorFormat.EndConnectedShape.Name = ogShp.Name) Then
                    connectorShp.Delete()
                    Exit For
                End If
            End If
        Next
    End Sub

    Private Sub btnSetTextAligntment_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCenter.Click, btnTop.Click, btnRight.Click, btnLeft.Click, btnBottom.Click
        Dim alignment As String = "center"
        Globals.PresentationPro.PPTApp.StartNewUndoEntry()
        Dim Index As Integer
        ' The late-bound sender name picks the alignment, and "center" remains for any unmatched
        ' name.
        Select Case sender.name
            Case "btnTop"
                alignment = "top"
            Case "btnRight"
                alignment = "right"
            Case "btnLeft"
                alignment = "left"
            Case "btnCenter"
                alignment = "center"
            Case "btnBottom"
                alignment = "bottom"
        End Select
        For Index = 0 To lsvTasks.Items.Count - 1
            If lsvTasks.Items(Index).Selected = True Then
                Try
                    TextTools.SetTextAlignment(alignment, _shapeArray(Index))
                Catch ex As Exception

                End Try
            End If
        Next
        Me.Activate()
    End Sub

    ''' <summary>
    ''' A hidden form skips the refresh; shown again, it still lists the old slide until another
    ''' refresh.
    ''' </summary>
    Public Sub slideChanged()
        If Me.Visible = True Then
            PopulateDisplayTypes()
        End If
    End Sub

    Private Sub vsbUpDown_Scroll(sender As Object, e As ScrollEventArgs)
        Dim Direction As String
        ' Direction comes from comparing the scroll values. Any sender other than vsbUpDown maps
        ' to left and right, and an unchanged value returns without bumping.
        If e.NewValue < e.OldValue Then
            If sender.name = "vsbUpDown" Then
                Direction = "up"
            Else
                Direction = "left"
            End If
        ElseIf e.NewValue = e.OldValue Then
            Exit Sub
        Else
            If sender.name = "vsbUpDown" Then
                Direction = "down"
            Else
                Direction = "right"
            End If
        End If
        Bump(Direction)
    End Sub

    Private Sub frmShapeTextTools_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        ' Disposing on close means this instance cannot be shown again.
        Me.Dispose()
    End Sub

    Private Sub btnBumpLeft_Click(sender As Object, e As EventArgs) Handles btnBumpLeft.Click
        Bump("left")
    End Sub

    Private Sub btnBumpRight_Click(sender As Object, e As EventArgs) Handles btnBumpRight.Click
        Bump("right")
    End Sub
    Private Sub Bump(ByVal direction As String)
        Dim moveText As Boolean
        ' With radMoveShape checked the whole shape moves; otherwise the text inside it moves. The
        ' increment is passed as the raw combo text.
        If radMoveShape.Checked = True Then
            moveText = False
        Else
            moveText = True
        End If
        Dim Index As Integer
        For Index = 0 To lsvTasks.Items.Count - 1
            If lsvTasks.Items(Index).Selected = True Then
                Try
                    TextTools.Bump(direction, _shapeArray(Index), moveText, cboMoveIncrement.Text)
                Catch ex As Exception

                End Try
            Else
            End If
        Next
    End Sub

    ''' <summary>
    ''' Button1 and Button2 nudge up and down, alongside the left and right buttons.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Bump("up")
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Bump("down")
    End Sub

End Class

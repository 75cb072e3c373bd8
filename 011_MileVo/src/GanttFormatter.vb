' Converts task shapes on a slide between a waterfall layout, where a task's label sits in its
' main shape, and a Gantt layout, where the label moves into a new textbox at the left and a
' horizontal line is drawn under the task up to the timeline's right margin. A GanttFormatter
' instance holds the line style, width, colour, replacement text and vertical offset, and
' SetGanttShape applies them to one task. The shared methods loop over a slide or the selection
' and call it. The reverse methods copy the textbox text back into the main shape and delete the
' added shapes, which they find through names that embed the main shape's ID.
Imports PowerPoint = Microsoft.Office.Interop.PowerPoint

Public Class GanttFormatter
    Private _lineStyle As String
    Private _lineWidth As Double
    Private _lineColorArgb As Integer
    Private _text As String
    Private _verticalSpacing As Double
    ''' <summary>
    ''' Distance below the main shape's bottom at which the line is drawn; the slide-wide methods
    ''' overwrite it for each task, so a reused instance keeps the last value set.
    ''' </summary>
    Public Property VerticalSpacing As Double
        Get
            Return _verticalSpacing
        End Get
        Set(value As Double)
            _verticalSpacing = value
        End Set
    End Property


    ''' <summary>
    ''' The style is matched case-insensitively against "dotted" and "dashed" only; any other value,
    ''' including "Solid", leaves the line with the dash style AddLine gives it.
    ''' </summary>
    Public Sub New(verticalSpacing As Double, Optional ganttLineStyle As String = "Dashed", Optional GanttLineWidth As Double = 1, Optional ganttLineColorArgb As Integer = 0, Optional ganttText As String = "")
        _lineStyle = ganttLineStyle
        _lineColorArgb = ganttLineColorArgb
        _lineWidth = GanttLineWidth
        _text = ganttText
        _verticalSpacing = verticalSpacing
    End Sub
    ''' <summary>
    ''' Does nothing unless the name contains "brasatec task shape", the primary type is not in
    ''' TaskShapesThatArentTasks and the slide has a timeline.
    ''' </summary>
    Public Sub SetGanttShape(Shp As PowerPoint.Shape)
        Dim Pres As PowerPoint.Presentation = ShapeUtilities.GetShapePresentation(Shp)
        Dim SlideID As Integer = ShapeUtilities.GetShapeSlideID(Shp)
        Dim TLObj As Timeline = Timeline.ReturnTimelineObject(Pres, SlideID)
        If Shp.Name.ToLower.Contains("brasatec task shape") And Task.TaskShapesThatArentTasks.Contains(Task.GetTaskShapePrimaryType(Shp), StringComparer.CurrentCultureIgnoreCase) = False And TLObj IsNot Nothing Then
            Dim MainShp As PowerPoint.Shape = Task.GetGroupedTaskMainShape(Shp)
            ' Left and width here are provisional; the box is repositioned further down, once the
            ' line exists, because its left edge comes from the line.
            Dim TextShape As PowerPoint.Shape = Pres.Slides.FindBySlideID(SlideID).Shapes.AddTextbox(Microsoft.Office.Core.MsoTextOrientation.msoTextOrientationHorizontal, 0, MainShp.Top, 72, Shp.Height)
            TextShape.TextFrame.AutoSize = PowerPoint.PpAutoSize.ppAutoSizeNone
            TextShape.TextFrame.VerticalAnchor = Microsoft.Office.Core.MsoVerticalAnchor.msoAnchorMiddle
            TextShape.TextFrame.TextRange.Text = MainShp.TextFrame.TextRange.Text
            TextTools.SetIdenticalTextAndFontProperties(MainShp, TextShape, True)
            ' The line is horizontal at main shape bottom plus spacing: Top 100, Height 40 and
            ' spacing 9 put it at y 149. It runs from GetGanttLineLeft (0 or 36) to slide width
            ' minus the right margin, e.g. 960 - 72 = 888.
            Dim GanttLineShape As PowerPoint.Shape = Pres.Slides.FindBySlideID(SlideID).Shapes.AddLine(GanttFormatter.GetGanttLineLeft(TLObj), (MainShp.Top + MainShp.Height + _verticalSpacing), Pres.PageSetup.SlideWidth - TLObj.RightMargin, (MainShp.Top + MainShp.Height + _verticalSpacing))
            GanttLineShape.Line.Weight = _lineWidth
            Select Case _lineStyle.ToLower
                Case "dotted"
                    GanttLineShape.Line.DashStyle = Microsoft.Office.Core.MsoLineDashStyle.msoLineRoundDot
                Case "dashed"
                    GanttLineShape.Line.DashStyle = Microsoft.Office.Core.MsoLineDashStyle.msoLineDash
            End Select
            GanttLineShape.Line.ForeColor.RGB = ColorUtilities.ARGBToRGB(_lineColorArgb)
            ' The main shape's ID in this name links the line back to its task. The "brasatec task
            ' shape" and "gantt" parts are what the waterfall methods match on.
            GanttLineShape.Name = "BRASATEC Task Shape," & MainShp.Id & ",Gantt Line"

            TextShape.Left = GanttLineShape.Left
            ' The textbox fills the space up to the timeline's left margin: with LeftMargin 144
            ' the line starts at 36, so the width is 108.
            TextShape.Width = TLObj.LeftMargin - TextShape.Left
            TextShape.Height = MainShp.Height
            TextShape.Top = MainShp.Top
            TextShape.Name = "BRASATEC Task Shape," & MainShp.Id & ",Gantt Text"
            Task.SetDisplayDatesInShapeName(Shp, TextShape)
            ' The label now lives only in the textbox; the waterfall methods read it back from
            ' there, so the textbox must survive until they run.
            MainShp.TextFrame.TextRange.Text = _text
        End If
    End Sub
    Overloads Shared Sub FormattAllTasksAsGantt(Pres As PowerPoint.Presentation, SlideID As Integer)
        Dim TaskArray As PowerPoint.Shape() = Task.GetTaskShapeArray(Pres, SlideID)
        Dim LowestTaskShape As PowerPoint.Shape = Task.GetOverallLowestTaskShape(Pres, SlideID)
        Dim GF As GanttFormatter = GetDefaultGanttFormatter()
        TaskArray = ArrayUtilities.SortShapeArrayTopToBottom(TaskArray)
        If TaskArray IsNot Nothing Then
            For i As Integer = 0 To UBound(TaskArray)
                If TaskArray(i).Name.ToLower.Contains("brasatec task shape") AndAlso Task.TaskShapesThatArentTasks.Contains(Task.GetTaskShapePrimaryType(TaskArray(i)), StringComparer.CurrentCultureIgnoreCase) = False AndAlso Task.TaskIsFormattedGantt(TaskArray(i)) = False Then
                    If Task.GetTaskShapeID(TaskArray(i)) <> Task.GetTaskShapeID(LowestTaskShape) Then
                        GF.VerticalSpacing = Task.GetBottomSpacing(TaskArray(i)) / 2
                    End If
                    GF.SetGanttShape(TaskArray(i))
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Same loop as the other overload, but it uses the caller's formatter and overwrites that
    ''' formatter's VerticalSpacing.
    ''' </summary>
    Overloads Shared Sub FormattAllTasksAsGantt(Pres As PowerPoint.Presentation, SlideID As Integer, GF As GanttFormatter)
        Dim TaskArray As PowerPoint.Shape() = Task.GetTaskShapeArray(Pres, SlideID)
        Dim LowestTaskShape As PowerPoint.Shape = Task.GetOverallLowestTaskShape(Pres, SlideID)
        TaskArray = ArrayUtilities.SortShapeArrayTopToBottom(TaskArray)
        If TaskArray IsNot Nothing Then
            For i As Integer = 0 To UBound(TaskArray)
                If TaskArray(i).Name.ToLower.Contains("brasatec task shape") AndAlso Task.TaskShapesThatArentTasks.Contains(Task.GetTaskShapePrimaryType(TaskArray(i)), StringComparer.CurrentCultureIgnoreCase) = False AndAlso Task.TaskIsFormattedGantt(TaskArray(i)) = False Then
                    If Task.GetTaskShapeID(TaskArray(i)) <> Task.GetTaskShapeID(LowestTaskShape) Then
                        GF.VerticalSpacing = Task.GetBottomSpacing(TaskArray(i)) / 2
                    End If
                    GF.SetGanttShape(TaskArray(i))
                End If
            Next
        End If
    End Sub


    ''' <summary>
    ''' Every shape whose name has both "brasatec task shape" and "gantt" is queued for deletion,
    ''' both lines and texts. Only the text shapes also restore their task: the ID in the name finds
    ''' the original, its main shape gets the text back, and dates, date text, fonts and alignment
    ''' are reapplied.
    ''' </summary>
    Public Shared Sub FormattAllTasksAsWaterfall(Pres As PowerPoint.Presentation, SlideID As Integer)
        Dim Shp As PowerPoint.Shape
        Dim ShpNames() As String = Nothing
        Dim ShpCount As Integer
        For Each Shp In Pres.Slides.FindBySlideID(SlideID).Shapes
            If Shp.Name.ToLower.Contains("brasatec task shape") And Shp.Name.ToLower.Contains("gantt") Then
                If Task.GetTaskShapePrimaryType(Shp).ToLower = "gantt text" Then
                    Dim OriginalTextShp As PowerPoint.Shape = Task.GetTaskShapeByID(Pres, SlideID, Task.GetTaskShapeID(Shp))
                    If OriginalTextShp IsNot Nothing Then
                        Dim MainShp As PowerPoint.Shape = Task.GetGroupedTaskMainShape(OriginalTextShp)
                        MainShp.TextFrame.TextRange.Text = Shp.TextFrame.TextRange.Text
                        Task.SetDisplayDatesInShapeName(Shp, OriginalTextShp)
                        If OriginalTextShp.Name.ToLower.Contains("date format") = True Then
                            Task.AddTaskDatesText(OriginalTextShp)
                        End If
                        TextTools.SetIdenticalTextAndFontProperties(Shp, MainShp, False)
                        TextTools.SetTextAlignment("Auto", OriginalTextShp)
                    End If
                End If
                ' The name array grows by one slot per match, and ShpCount is both the next index
                ' and the count.
                ReDim Preserve ShpNames(ShpCount)
                ShpNames(ShpCount) = Shp.Name
                ShpCount += 1
            End If
        Next
        ' All deletion happens in one Range call after the loop, so the Shapes collection is not
        ' changed while it is enumerated. Any failure here is ignored, which leaves the restored
        ' text in place even if Gantt shapes remain.
        Try
            If ShpNames IsNot Nothing Then
                Pres.Slides.FindBySlideID(SlideID).Shapes.Range(ShpNames).Delete()
            End If
        Catch ex As Exception
        End Try
    End Sub
    Public Shared Function GetDefaultGanttFormatter() As GanttFormatter
        ' TopMargin is multiplied by 72 and halved, so a TopMargin of 0.25 gives 9 points of
        ' spacing.
        Return New GanttFormatter(Globals.PresentationPro.Defaults.TaskDefaults.TopMargin * 72 / 2, Globals.PresentationPro.Defaults.TaskDefaults.GanttLineStyle, Globals.PresentationPro.Defaults.TaskDefaults.GanttLineWidth, Globals.PresentationPro.Defaults.TaskDefaults.GanttLineColorARGB, "")
    End Function
    ''' <summary>
    ''' A timeline left margin of 72 or less puts the line at 0; for example 100 puts it at 36.
    ''' </summary>
    Public Shared Function GetGanttLineLeft(existingTimeline As Timeline) As Double
        If existingTimeline.LeftMargin <= (72) Then
            Return 0
        Else
            Return 36
        End If
    End Function
    ''' <summary>
    ''' Maps the line's dash style back to the names the constructor takes; any style other than
    ''' solid or round dot is reported as "Dashed".
    ''' </summary>
    Public Shared Function GetGanttLineDashStyle(GanttLineShape As PowerPoint.Shape) As String
        Dim DashStyle As String = "Dashed"
        Select Case GanttLineShape.Line.DashStyle
            Case Microsoft.Office.Core.MsoLineDashStyle.msoLineSolid
                DashStyle = "Solid"
            Case Microsoft.Office.Core.MsoLineDashStyle.msoLineRoundDot
                DashStyle = "Dotted"
            Case Else
                DashStyle = "Dashed"
        End Select
        Return DashStyle
    End Function
    ''' <summary>
    ''' Returns a Boolean typed as Object. It is True when any task shape type contains "Gantt"
    ''' (case-sensitive) and False when the slide has no task shapes.
    ''' </summary>
    Public Shared Function AreGanttShapesOnSlide(Pres As PowerPoint.Presentation, SlideID As Integer) As Object
        Dim ItHas As Boolean = False
        Dim Shps As PowerPoint.Shape() = Task.GetTaskShapeArray(Pres, SlideID)
        If Shps IsNot Nothing Then
            If Shps.Where(Function(shp) Task.GetTaskShapeType(shp).Contains("Gantt")).Count > 0 Then
                ItHas = True
            End If
        End If
        Return ItHas
    End Function
    Public Shared Sub ColorAllGanttLines(Pres As PowerPoint.Presentation, SlideID As Integer)
        Dim Shps As PowerPoint.Shape() = Task.GetTaskShapeArray(Pres, SlideID)
        If Shps IsNot Nothing Then
            ' Recolouring is grouped under one new undo entry. If the slide has no task shapes at
            ' all, the method ends without a message.
            Globals.PresentationPro.PPTApp.StartNewUndoEntry()
            Dim GanttLineShps As IEnumerable(Of PowerPoint.Shape) = Shps.Where(Function(shp) Task.GetTaskShapeType(shp).Contains("Gantt Line"))
            If GanttLineShps.Count > 0 Then
                ' The picker opens on the default line colour, and its ARGB result is converted to
                ' the RGB value PowerPoint expects.
                Dim NewColor As Color = ColorUtilities.OpenColorPickerFormAndSelectColor(Globals.PresentationPro.Defaults.TaskDefaults.GanttLineColorARGB)
                Dim RGB As Integer = ColorUtilities.ARGBToRGB(NewColor.ToArgb())
                For Each shp As PowerPoint.Shape In GanttLineShps
                    shp.Line.ForeColor.RGB = RGB
                Next
            Else
                MsgBox("No gantt line shapes exist on this slide. To set the display style of this slide to gantt, select ""Display Gantt"" from the ""Change Display Style"" dropdown button on the Presentation Pro Ribbon.", MsgBoxStyle.Exclamation, "Presentation Professional")
            End If
        End If
    End Sub
    ''' <summary>
    ''' Restores selected Gantt tasks one by one, much like the slide-wide method. A task whose
    ''' textbox cannot be found is left untouched, line included.
    ''' </summary>
    Public Shared Sub FormatSelectedShapesAsWaterfall()
        Dim shp As PowerPoint.Shape
        Dim ganttTextBox As PowerPoint.Shape

        Dim ShapeList As List(Of PowerPoint.Shape) = Task.GetSelectedMainTaskShapeList()
        If ShapeList.Any Then
            For Each shp In ShapeList
                If Task.TaskIsFormattedGantt(shp) = True Then
                    ganttTextBox = Task.GetGanttTaskTextBox(shp)
                    If ganttTextBox IsNot Nothing Then
                        Dim MainShp As PowerPoint.Shape = Task.GetGroupedTaskMainShape(shp)
                        MainShp.TextFrame.TextRange.Text = ganttTextBox.TextFrame.TextRange.Text
                        Task.SetDisplayDatesInShapeName(ganttTextBox, shp)
                        If shp.Name.ToLower.Contains("date format") = True Then
                            Task.AddTaskDatesText(shp)
                        End If
                        TextTools.SetIdenticalTextAndFontProperties(ganttTextBox, Task.GetGroupedTaskMainShape(shp), False)
                        TextTools.SetTextAlignment("Auto", shp)
                        ' The textbox is deleted first; a failure to find or delete the line
                        ' afterwards is ignored, so a task with a textbox but no line still
                        ' converts.
                        ganttTextBox.Delete()
                        Try
                            Task.GetTaskGanttLineShp(shp).Delete()
                        Catch ex As Exception

                        End Try
                    End If
                End If
            Next
        Else
                MsgBox("You did not select any shapes that can be formatted into the Waterfall style.", MsgBoxStyle.Exclamation, "Presentation Professional")
        End If
    End Sub
    ''' <summary>
    ''' Unlike the slide-wide methods, every selected task here gets the default spacing, because
    ''' the per-task bottom gap is never computed.
    ''' </summary>
    Public Shared Sub FormatSelectedShapesAsGantt()
        Dim ShapeList As List(Of PowerPoint.Shape) = Task.GetSelectedMainTaskShapeList()
        If ShapeList.Any Then
            Dim GF As GanttFormatter = GetDefaultGanttFormatter()
            ShapeList.ForEach(Sub(s)
                                  If Task.TaskIsFormattedGantt(s) = False Then
                                      GF.SetGanttShape(s)
                                  End If
                              End Sub
            )
        Else
            MsgBox("You did not select any shapes that can be formatted into the Gantt style.", MsgBoxStyle.Exclamation, "Presentation Professional")
        End If
    End Sub
End Class

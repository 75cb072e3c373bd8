' Positions, clips, marks and reads back task shapes on a timeline slide, keeping each task's data
' in its shape name as comma-separated fields: prefix, ID, type (primary/secondary split by "/"),
' style, start, finish, then optional extras such as chevron and display-date settings.
' FormatTaskShape writes that layout, and the Get* readers split it back apart, so both must agree
' on field positions. Clipping compares the dates parsed from the name with the timeline range,
' resizes the main shape to the timeline margins, then groups chevrons onto the clipped edges and
' rebuilds the group's name. Clip prompts share _clipAns and _applyClipToAll across calls, so one
' "apply to all" answer is reused for every later clip until those fields are reset elsewhere.
Imports System.Globalization
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop.PowerPoint

Partial Public Class Task
    ' Private members *******************************************************

    Private Shared Function GetTaskTop(ExistingTimeline As Timeline, TopMargin As Double) As Double
        Dim LowestTopValue As Double = 0
        Dim LowestHeightValue As Double = 0
        Dim shp As Shape

        Dim LowestTopAbsValue As Double = 0

        ' The lowest task is the one with the greatest Top; its Height is kept so the gap is
        ' measured from its bottom edge.
        For Each shp In ExistingTimeline.Presentation.Slides.FindBySlideID(ExistingTimeline.SlideID).Shapes
            If shp.Name.ToLower.Contains("brasatec task shape") Then
                If shp.Top > LowestTopValue Then
                    LowestTopValue = shp.Top
                    LowestHeightValue = shp.Height
                End If
            End If
        Next

        ' A Top of 0 is treated as "no task found", so a task sitting exactly at the slide's top
        ' edge is also ignored. Example: lowest task Top 100, Height 20, margin 0.1 inch gives 100
        ' + 20 + 7.2 = 127.2.
        If LowestTopValue = 0 Then
            LowestTopValue = ExistingTimeline.TimescaleShapesBottomLocation
            LowestTopAbsValue = LowestTopValue + (TopMargin * 72)
        Else
            LowestTopAbsValue = LowestTopValue + LowestHeightValue + (TopMargin * 72)
        End If
        Return LowestTopAbsValue
    End Function

    ''' <summary>
    ''' Names the shape in the field layout the Get* readers parse (ID at 1, type at 2, style at 3,
    ''' start at 4, finish at 5) and then applies the styles. Start and finish must be strings that
    ''' parse in the current culture, because GetTaskShapeStart/Finish read them back that way.
    ''' </summary>
    Private Shared Sub FormatTaskShape(TaskShp As Shape, TaskShpStyles As ShapeStyles, taskType As String, taskStart As String, taskfinish As String)
        ' Any "w/bar" style is recorded in the name as "Rectangle - Center" instead of the style's
        ' own name.
        If TaskShpStyles.ShapeStyle.ToLower.Contains("w/bar") = True Then
            TaskShp.Name = "BRASATEC Task Shape," & CStr(TaskShp.Id) & "," & taskType & "," & "Rectangle - Center" & "," & taskStart & "," & taskfinish
        Else
            TaskShp.Name = "BRASATEC Task Shape," & CStr(TaskShp.Id) & "," & taskType & "," & TaskShpStyles.ShapeStyle & "," & taskStart & "," & taskfinish
        End If
        TaskShpStyles.SetShapeStyles(TaskShp)
    End Sub

    ''' <summary>
    ''' Asks the user before clipping a task that runs outside the timeline, then adds chevrons to
    ''' mark each clipped edge. TaskShp is ByRef and is replaced by the grouped shape when chevrons
    ''' are added, so callers keep a valid reference.
    ''' </summary>
    Private Shared Function ClipTask(existingTimeline As Timeline, ByRef TaskShp As Shape) As Shape
        Dim GroupTaskMainShape As Shape = Nothing
        Dim ganttTaskText As Shape = Nothing
        Dim taskText As String = ""
        Dim ClipType As String = ""
        Dim ClipWidthAmt As Double
        Dim Pres As Presentation = existingTimeline.Presentation
        Dim SlideID As Integer = existingTimeline.SlideID

        Dim startTask As Date = GetTaskShapeStart(TaskShp)
        Dim finishTask As Date = GetTaskShapeFinish(TaskShp)

        GroupTaskMainShape = GetGroupedTaskMainShape(TaskShp)
        ganttTaskText = GetGanttTaskTextBox(GroupTaskMainShape)

        ' The prompt names the task by its Gantt text box when one exists, otherwise by the main
        ' shape's own text.
        If GetGanttTaskTextBox(GroupTaskMainShape) Is Nothing Then
            taskText = GetTaskMainText(GroupTaskMainShape)
        Else
            taskText = GetTaskMainText(ganttTaskText)
        End If

        If startTask < existingTimeline.Start Or finishTask > existingTimeline.Finish Then
            Dim text As String

            ' Select Case True runs the first case whose condition holds. A task lying wholly
            ' after the timeline matches none of them, so it is left unclipped and gets no
            ' chevrons.
            Select Case True
                Case startTask < existingTimeline.Start And finishTask <= existingTimeline.Finish
                    text = "The start of " & taskText & " predeeds the beginning of the timeline. Would you like to clip the task shape to the timeline?"
                    GetClipSettings(text)
                    If _clipAns = vbYes Then
                        ' Moves the left edge to the margin and shrinks the width by the same
                        ' amount, so the right edge stays put. Example: Left 20, Width 200,
                        ' LeftMargin 50 gives a clip of 30, Width 170, Left 50, and the right edge
                        ' stays at 220.
                        ClipWidthAmt = existingTimeline.LeftMargin - GroupTaskMainShape.Left
                        GroupTaskMainShape.Width -= ClipWidthAmt
                        GroupTaskMainShape.Left = CSng(existingTimeline.LeftMargin)
                        ClipType = "left"
                    End If

                Case startTask < existingTimeline.Start And finishTask > existingTimeline.Finish
                    text = "The start and finish of " & taskText & " predeeds and exceeds the timeline. Would you like to clip the task shape to the timeline?"
                    GetClipSettings(text)
                    If _clipAns = vbYes Then
                        GroupTaskMainShape.Left = CSng(existingTimeline.LeftMargin)
                        ' Width runs from the new left edge to the slide width minus the right
                        ' margin, widened by the outline weight. Example: slide 720, right margin
                        ' 36, Left 50, outline 1 gives Width 635.
                        GroupTaskMainShape.Width = CSng((Pres.PageSetup.SlideWidth - existingTimeline.RightMargin) - GroupTaskMainShape.Left + existingTimeline.OutlineWeight)
                        ClipType = "both"
                    End If

                Case startTask < existingTimeline.Finish And startTask >= existingTimeline.Start And finishTask > existingTimeline.Finish
                    text = "The finish of " & taskText & " exceeds the timeline. Would you like to clip the task shape to the timeline?"
                    GetClipSettings(text)
                    If _clipAns = vbYes Then
                        ' Only the right edge moves; Left is kept. Example: slide 720, right
                        ' margin 36, Left 100, outline 1 gives Width 585.
                        GroupTaskMainShape.Width = CSng(Pres.PageSetup.SlideWidth - existingTimeline.RightMargin - GroupTaskMainShape.Left + existingTimeline.OutlineWeight)
                        ClipType = "right"
                    End If
            End Select
        End If
        ' Runs whether or not anything was clipped. SetChevrons returns the shape unchanged when
        ' ClipType is still empty, which is the case when the user answered no.
        ResetOuterShapesLeftPostions(TaskShp)
        TaskShp = SetChevrons(ClipType, TaskShp)
        Return TaskShp
    End Function

    ''' <summary>
    ''' Applies the same clipping geometry and chevrons as ClipTask but without prompting, so every
    ''' out-of-range task is clipped.
    ''' </summary>
    Public Shared Function ClipTaskNoMessages(existingTimeline As Timeline, ByRef TaskShp As Shape) As Shape
        Dim GroupTaskMainShape As Shape = Nothing
        Dim ganttTaskText As Shape = Nothing
        Dim taskText As String = ""
        Dim ClipType As String = ""
        Dim ClipWidthAmt As Double
        Dim Pres As Presentation = existingTimeline.Presentation
        Dim SlideID As Integer = existingTimeline.SlideID

        Dim startTask As Date = GetTaskShapeStart(TaskShp)
        Dim finishTask As Date = GetTaskShapeFinish(TaskShp)

        GroupTaskMainShape = GetGroupedTaskMainShape(TaskShp)
        ganttTaskText = GetGanttTaskTextBox(GroupTaskMainShape)

        If GetGanttTaskTextBox(GroupTaskMainShape) Is Nothing Then
            taskText = GetTaskMainText(GroupTaskMainShape)
        Else
            taskText = GetTaskMainText(ganttTaskText)
        End If

        If startTask < existingTimeline.Start Or finishTask > existingTimeline.Finish Then
            Select Case True
                Case startTask < existingTimeline.Start And finishTask <= existingTimeline.Finish
                    ClipWidthAmt = existingTimeline.LeftMargin - GroupTaskMainShape.Left
                    GroupTaskMainShape.Width -= ClipWidthAmt
                    GroupTaskMainShape.Left = CSng(existingTimeline.LeftMargin)
                    ClipType = "left"
                Case startTask < existingTimeline.Start And finishTask > existingTimeline.Finish
                    GroupTaskMainShape.Left = CSng(existingTimeline.LeftMargin)
                    GroupTaskMainShape.Width = CSng((Pres.PageSetup.SlideWidth - existingTimeline.RightMargin) - GroupTaskMainShape.Left + existingTimeline.OutlineWeight)
                    ClipType = "both"
                Case startTask < existingTimeline.Finish And startTask >= existingTimeline.Start And finishTask > existingTimeline.Finish
                    GroupTaskMainShape.Width = CSng(Pres.PageSetup.SlideWidth - existingTimeline.RightMargin - GroupTaskMainShape.Left + existingTimeline.OutlineWeight)
                    ClipType = "right"
            End Select
        End If
        ResetOuterShapesLeftPostions(TaskShp)
        TaskShp = SetChevrons(ClipType, TaskShp)
        Return TaskShp
    End Function

    ''' <summary>
    ''' Shows the clip dialog only while "apply to all" is off. Once the user ticks it, later calls
    ''' skip the dialog and reuse the last stored answer.
    ''' </summary>
    Private Shared Sub GetClipSettings(message As String)
        If Not _applyClipToAll Then
            Dim frm As New frmAskToClipShape
            frm.lblMessage.Text = message
            frm.ShowDialog(PresentationPro.PPTWindow)
            _clipAns = frm.Result
            _applyClipToAll = frm.ApplyToAll
            ' The answer is copied into the shared fields before the form is disposed, so reading
            ' the form's properties after Dispose is never needed.
            frm.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Groups one or two chevrons with the task shape for the given clip side and returns the
    ''' group, or the task shape unchanged when clipType is empty.
    ''' </summary>
    Private Shared Function SetChevrons(clipType As String, taskShp As Shape) As Shape
        Dim chevShp1 As Shape
        Dim chevShp2 As Shape
        Dim grpShp As Shape = taskShp
        Dim Pres As Presentation = ShapeUtilities.GetShapePresentation(taskShp)
        Dim SlideID As Integer = ShapeUtilities.GetShapeSlideID(taskShp)
        ' Text settings and the name fields are captured before grouping, because the group gets a
        ' freshly built name and its text formatting is reapplied from these copies afterwards.
        Dim textProps As New TextProperties(taskShp, 0)
        If clipType = "" Then Return grpShp
        Dim shapeProps As ShapePropsForClip = ShapePropsForClip.FromTaskShape(taskShp)

        Select Case clipType
            Case "left"
                chevShp1 = CreateChevron(taskShp, taskShp.Left, True)

                grpShp = Pres.Slides.FindBySlideID(SlideID).Shapes.Range({chevShp1.Name, taskShp.Name}).Group()
                ' After grouping, taskShp points at the group's first item so the plane number,
                ' display dates and alternative text are copied from the member to the new group.
                taskShp = grpShp.GroupItems(1)

                ' The group reuses the task's ID, type, style and dates, so the Get* readers still
                ' see the same fields on it; the trailing ",Chevron left" records which edge was
                ' clipped.
                grpShp.Name = "BRASATEC Task Shape," & shapeProps.ID & "," & shapeProps.PrimaryType & "," & shapeProps.ShapeStyle & "," & shapeProps.Start & "," & shapeProps.Finish & ",Chevron left"
                SetPlaneNumberInShapeName(taskShp, grpShp)
                SetDisplayDatesInShapeName(taskShp, grpShp)
                grpShp.AlternativeText = taskShp.AlternativeText

            Case "right"
                ' The chevron is a square of side Height, so its left is the task's right edge
                ' minus Height. Example: Left 100, Width 300, Height 20 places it at 380.
                chevShp1 = CreateChevron(taskShp, taskShp.Left + taskShp.Width - taskShp.Height)

                grpShp = Pres.Slides.FindBySlideID(SlideID).Shapes.Range({chevShp1.Name, taskShp.Name}).Group()
                taskShp = grpShp.GroupItems(1)

                grpShp.Name = "BRASATEC Task Shape," & shapeProps.ID & "," & shapeProps.PrimaryType & "," & shapeProps.ShapeStyle & "," & shapeProps.Start & "," & shapeProps.Finish & ",Chevron right"
                SetPlaneNumberInShapeName(taskShp, grpShp)
                SetDisplayDatesInShapeName(taskShp, grpShp)
                grpShp.AlternativeText = taskShp.AlternativeText

            Case "both"
                chevShp1 = CreateChevron(taskShp, taskShp.Left, True)
                chevShp2 = CreateChevron(taskShp, taskShp.Left + taskShp.Width - taskShp.Height)

                grpShp = Pres.Slides.FindBySlideID(SlideID).Shapes.Range({chevShp1.Name, chevShp2.Name, taskShp.Name}).Group()
                taskShp = grpShp.GroupItems(1)

                grpShp.Name = "BRASATEC Task Shape," & shapeProps.ID & "," & shapeProps.PrimaryType & "," & shapeProps.ShapeStyle & "," & shapeProps.Start & "," & shapeProps.Finish & ",Chevron both"
                SetPlaneNumberInShapeName(taskShp, grpShp)
                SetDisplayDatesInShapeName(taskShp, grpShp)
                grpShp.AlternativeText = taskShp.AlternativeText
        End Select

        textProps.SetTextProperties(grpShp)
        Return grpShp
    End Function

    ''' <summary>
    ''' Adds a square chevron (side equal to the task's Height) at the given left on the task's
    ''' slide, styled to match the task's outline. Pass horizontalFlip for the left edge so the
    ''' chevron points outward.
    ''' </summary>
    Private Shared Function CreateChevron(shp As Shape, left As Double, Optional horizontalFlip As Boolean = False) As Shape
        Dim chevRefShp As Shape
        Dim chevShp As Shape

        chevRefShp = ShapeUtilities.GetShapePresentation(shp).Slides.FindBySlideID(ShapeUtilities.GetShapeSlideID(shp)).Shapes.AddShape(
            MsoAutoShapeType.msoShapeChevron, CSng(left), shp.Top, shp.Height, shp.Height)
        chevShp = chevRefShp
        ' A zero line weight on the task means no outline, so the chevron's line is hidden instead
        ' of copied.
        If shp.Line.Weight > 0 Then
            chevShp.Line.Weight = shp.Line.Weight
            chevShp.Line.ForeColor.RGB = shp.Line.ForeColor.RGB
        Else
            chevShp.Line.Visible = MsoTriState.msoFalse
        End If
        chevShp.Fill.Solid()
        chevShp.Fill.ForeColor.RGB = RGB(0, 0, 0)
        chevShp.Shadow.Visible = MsoTriState.msoFalse
        chevShp.ThreeD.Visible = MsoTriState.msoFalse
        If horizontalFlip Then
            chevShp.Flip(MsoFlipCmd.msoFlipHorizontal)
            ' The chevron's name carries the task ID taken from the source shape's name plus its
            ' own shape Id, and the clip side.
            chevShp.Name = "BRASATEC Task Shape," & GetTaskShapeID(shp) & "," & chevRefShp.Id & ",Chevron Clip - Left"
        Else
            chevShp.Name = "BRASATEC Task Shape," & GetTaskShapeID(shp) & "," & chevRefShp.Id & ",Chevron Clip - Right"
        End If
        ' Only clears the local alias; the chevron itself is returned through chevRefShp.
        chevShp = Nothing

        Return chevRefShp
    End Function

    ' Public Static *********************************************************
    Public Shared Sub AddTaskDates(TextShp As Shape, DisplayStartLeft As Boolean, DisplayFinishLeft As Boolean,
                                   DisplayStartRight As Boolean, DisplayFinishRight As Boolean, DateFormat As String)

        Dim MainTaskShape = GetGroupedTaskMainShape(TextShp)
        Dim TaskShape As Shape
        Dim currentDatesLeft As String = ""
        Dim currentDatesRight As String = ""

        ' For reference shapes the passed shape itself supplies the dates; otherwise the owning
        ' task shape is found by the ID in the main shape's name.
        If ShapeIsSSIReferenceShape(MainTaskShape) Or ShapeIsSSIReferenceShape(TextShp) Then
            TaskShape = TextShp
        Else
            TaskShape = GetTaskShapeByID(ShapeUtilities.GetShapePresentation(MainTaskShape), ShapeUtilities.GetShapeSlideID(MainTaskShape), GetTaskShapeID(MainTaskShape))
        End If

        ' A one-character format would be read as a standard format specifier; the leading space
        ' turns "h" or "d" into a custom pattern for the hour or day.
        If (DateFormat = "h" Or DateFormat = "d") Then
            DateFormat = " " & DateFormat
        End If


        If DisplayStartLeft = True And DisplayFinishLeft = False Then
            ' The text is prepended only when the trimmed text does not already start with the
            ' same bracketed date, so repeated calls do not stack duplicates.
            If MainTaskShape.TextFrame.TextRange.Text.Trim().StartsWith("(" & Format(GetTaskShapeStart(TaskShape), DateFormat) & ")") = False Then
                MainTaskShape.TextFrame.TextRange.Text = "(" & Format(GetTaskShapeStart(TaskShape), DateFormat) & ")" & " " & MainTaskShape.TextFrame.TextRange.Text
            End If
            currentDatesLeft = "Start Date Left" & ";"
        End If
        If DisplayFinishLeft = True And DisplayStartLeft = False Then
            If MainTaskShape.TextFrame.TextRange.Text.Trim().StartsWith("(" & Format(GetTaskShapeFinish(TaskShape), DateFormat) & ")") = False Then
                MainTaskShape.TextFrame.TextRange.Text = "(" & Format(GetTaskShapeFinish(TaskShape), DateFormat) & ")" & " " & MainTaskShape.TextFrame.TextRange.Text
            End If
            currentDatesLeft = "Finish Date Left" & ";"
        End If
        ' currentDatesRight accumulates the full setting string while currentDatesLeft is reused
        ' as scratch for each side. After the left side it holds "Start Date Left;", "Finish Date
        ' Left;" or "No Date Left;".
        If currentDatesLeft = "" Then
            currentDatesRight = "No Date Left;"
        Else
            currentDatesRight = currentDatesLeft
        End If
        currentDatesLeft = ""

        If DisplayStartRight = True And DisplayFinishRight = False Then
            ' The right side checks EndsWith on the trimmed text before appending, mirroring the
            ' left side.
            If MainTaskShape.TextFrame.TextRange.Text.Trim().EndsWith("(" & Format(GetTaskShapeStart(TaskShape), DateFormat) & ")") = False Then
                MainTaskShape.TextFrame.TextRange.Text = MainTaskShape.TextFrame.TextRange.Text & " " & "(" & Format(GetTaskShapeStart(TaskShape), DateFormat) & ")"
            End If
            currentDatesLeft = "Start Date Right"
        End If
        If DisplayFinishRight = True And DisplayStartRight = False Then
            If MainTaskShape.TextFrame.TextRange.Text.Trim().EndsWith("(" & Format(GetTaskShapeFinish(TaskShape), DateFormat) & ")") = False Then
                MainTaskShape.TextFrame.TextRange.Text = MainTaskShape.TextFrame.TextRange.Text & " " & "(" & Format(GetTaskShapeFinish(TaskShape), DateFormat) & ")"
            End If
            currentDatesLeft = "Finish Date Right"
        End If
        If currentDatesLeft = "" Then
            currentDatesRight += "No Date Right"
        Else
            currentDatesRight += currentDatesLeft
        End If

        ' Example: start on the left and nothing on the right gives "Start Date Left;No Date
        ' Right" and is stored. Only the all-"No" string clears the stored settings, and it does
        ' so only in names that already hold them.
        If currentDatesRight <> "No Date Left;No Date Right" Then
            ' Existing Display Dates and Date Format fields are updated in place; otherwise both
            ' are appended to the end of the name.
            If TextShp.Name.ToLower.Contains("date format:") = True Then
                UpdateTaskDisplayDates(TextShp, currentDatesRight)
                UpdateTaskDisplayDateFormat(TextShp, DateFormat)
            Else
                TextShp.Name = TextShp.Name & ",Display Dates:" & currentDatesRight & ",Date Format:" & DateFormat
            End If
            ' The owning task shape gets the same setting, except when it is the text shape itself
            ' or the text shape is a Gantt text box.
            If TextShp IsNot TaskShape AndAlso TextShp.Name.ToLower.Contains("gantt text") = False Then
                If TaskShape.Name.ToLower.Contains("date format:") = True Then
                    UpdateTaskDisplayDates(TaskShape, currentDatesRight)
                    UpdateTaskDisplayDateFormat(TaskShape, DateFormat)
                Else
                    TaskShape.Name = TaskShape.Name & ",Display Dates:" & currentDatesRight & ",Date Format:" & DateFormat
                End If
            End If
        Else
            If TextShp.Name.ToLower.Contains("date format:") = True Then
                UpdateTaskDisplayDates(TextShp, "")
                UpdateTaskDisplayDateFormat(TextShp, "")
            End If
            If TextShp Is TaskShape = False And TaskShape IsNot Nothing Then
                If TaskShape.Name.ToLower.Contains("date format:") = True Then
                    UpdateTaskDisplayDates(TaskShape, "")
                    UpdateTaskDisplayDateFormat(TaskShape, "")
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds date text on a task shape from the display settings already stored in its name.
    ''' Nothing happens when no date format is stored.
    ''' </summary>
    Public Shared Sub AddTaskDatesText(shp As Shape)
        Dim currTaskDisplayFormat As String = ""
        Dim displayStartLeft As Boolean = False
        Dim displayFinishLeft As Boolean = False
        Dim displayStartRight As Boolean = False
        Dim displayFinishRight As Boolean = False
        If shp.Name.ToLower.Contains("brasatec task shape") Then
            currTaskDisplayFormat = Task.GetTaskDisplayDateFormat(shp)
            If currTaskDisplayFormat <> "" Then
                Select Case GetTaskLeftDisplayDate(shp).ToLower
                    Case "start date left"
                        displayStartLeft = True
                    Case "finish date left"
                        displayFinishLeft = True
                End Select
                Select Case GetTaskRightDisplayDate(shp).ToLower
                    Case "start date right"
                        displayStartRight = True
                    Case "finish date right"
                        displayFinishRight = True
                End Select
                ' The first call with every flag false clears the stored settings; the second
                ' writes them back from the values just read, re-adding any bracketed date that is
                ' not already in the text.
                AddTaskDates(shp, False, False, False, False, currTaskDisplayFormat)
                AddTaskDates(shp, displayStartLeft, displayFinishLeft, displayStartRight, displayFinishRight, currTaskDisplayFormat)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns the task shape with the greatest Top whose primary type, lowercased, contains
    ''' taskType, or Nothing when none match. taskType must be lowercase to match, and shapes at Top
    ''' 0 or above the slide are never chosen.
    ''' </summary>
    Public Shared Function GetLowestTask(pres As Presentation, slideID As Integer, taskType As String) As Shape
        Dim shp As Shape = Nothing
        Dim lowestTask As Shape = Nothing
        Dim lowestTop As Double = 0
        For Each shp In pres.Slides.FindBySlideID(slideID).Shapes
            If shp.Name.ToLower.Contains("brasatec task shape") _
                And TaskShapeIsNotATask(shp) = False _
                AndAlso Task.GetTaskShapePrimaryType(shp).ToLower.Contains(taskType) _
                AndAlso shp.Top > lowestTop Then
                lowestTop = shp.Top
                lowestTask = shp
            End If
        Next
        Return lowestTask
    End Function

    ''' <summary>
    ''' Same search as GetLowestTask but over every task type.
    ''' </summary>
    Public Shared Function GetOverallLowestTaskShape(pres As Presentation, slideID As Integer) As Shape
        Dim shp As Shape = Nothing
        Dim lowestTask As Shape = Nothing
        Dim lowestTop As Double = 0
        For Each shp In pres.Slides.FindBySlideID(slideID).Shapes
            If shp.Name.ToLower.Contains("brasatec task shape") _
                And TaskShapeIsNotATask(shp) = False _
                AndAlso shp.Top > lowestTop Then
                lowestTop = shp.Top
                lowestTask = shp
            End If
        Next

        Return lowestTask
    End Function

    ''' <summary>
    ''' Returns the earliest task date on the slide, skipping types listed in
    ''' TaskShapesThatDontHaveDates (case-insensitive). Returns Date.MaxValue when no dated shape
    ''' exists, and a shape whose start does not parse contributes Date.MinValue.
    ''' </summary>
    Public Shared Function GetMinStartDate(Pres As Presentation, SlideID As Integer) As Date
        Dim minDate As Date = Date.MaxValue
        For Each shp As Shape In Pres.Slides.FindBySlideID(SlideID).Shapes
            If shp.Name.ToLower.Contains("brasatec task shape") _
                AndAlso Not TaskShapesThatDontHaveDates.Contains(Task.GetTaskShapePrimaryType(shp), StringComparer.CurrentCultureIgnoreCase) Then

                Dim startDate As Date
                ' A secondary type containing "fmilestone" is dated by its finish field instead of
                ' its start.
                If GetTaskShapeSecondaryType(shp).ToLower.Contains("fmilestone") = False Then
                    startDate = GetTaskShapeStart(shp)
                Else
                    startDate = GetTaskShapeFinish(shp)
                End If
                If startDate < minDate Then
                    minDate = startDate
                End If
            End If
        Next
        Return minDate
    End Function

    ''' <summary>
    ''' Returns the latest task date on the slide, or Date.MinValue when no dated shape exists. A
    ''' secondary type containing "smilestone" is dated by its start field.
    ''' </summary>
    Public Shared Function GetMaxFinishDate(Pres As Presentation, SlideID As Integer) As Date
        Dim maxDate As Date = Date.MinValue
        For Each shp As Shape In Pres.Slides.FindBySlideID(SlideID).Shapes
            If shp.Name.ToLower.Contains("brasatec task shape") _
                AndAlso Not TaskShapesThatDontHaveDates.Contains(Task.GetTaskShapePrimaryType(shp), StringComparer.CurrentCultureIgnoreCase) Then

                Dim finishDate As Date
                If GetTaskShapeSecondaryType(shp).ToLower.Contains("smilestone") = False Then
                    finishDate = GetTaskShapeFinish(shp)
                Else
                    finishDate = GetTaskShapeStart(shp)
                End If
                If finishDate > maxDate Then
                    maxDate = finishDate
                End If
            End If
        Next
        Return maxDate
    End Function

    ''' <summary>
    ''' Reads the ID from field 1 of the name. Example: "…,17,…" gives 17. A missing or non-numeric
    ''' field returns 0.
    ''' </summary>
    Public Shared Function GetTaskShapeID(TaskShape As Shape) As Integer
        Try
            Return CInt(Split(TaskShape.Name, ",", -1, Microsoft.VisualBasic.CompareMethod.Binary)(1))
        Catch ex As Exception
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Parses field 4 in the current culture; a missing or unparseable field gives Date.MinValue,
    ''' which callers compare against real dates.
    ''' </summary>
    Public Shared Function GetTaskShapeStart(TaskShape As Shape) As Date
        Dim splitStartDate As Date
        Try
            If Date.TryParse(Split(TaskShape.Name, ",", -1, Microsoft.VisualBasic.CompareMethod.Binary)(4), CultureInfo.CurrentCulture, DateTimeStyles.AssumeLocal, splitStartDate) = False Then
                splitStartDate = Date.MinValue
            End If
        Catch ex As Exception
            splitStartDate = Date.MinValue
        End Try
        Return splitStartDate
    End Function

    ''' <summary>
    ''' Parses field 5 the same way as the start, with Date.MinValue on a missing or unparseable
    ''' field.
    ''' </summary>
    Public Shared Function GetTaskShapeFinish(TaskShape As Shape) As Date
        Dim splitFinishDate As Date
        Try
            If Date.TryParse(Split(TaskShape.Name, ",", -1, Microsoft.VisualBasic.CompareMethod.Binary)(5), CultureInfo.CurrentCulture, DateTimeStyles.AssumeLocal, splitFinishDate) = False Then
                splitFinishDate = Date.MinValue
            End If
        Catch ex As Exception
            splitFinishDate = Date.MinValue
        End Try
        Return splitFinishDate
    End Function

    ''' <summary>
    ''' Returns the start-to-finish span in minutes when the slide's timeline uses day or hour as
    ''' its smallest interval, otherwise in days. Returns 0 when no timeline object exists for the
    ''' slide.
    ''' </summary>
    Public Shared Function GetTaskShapeDuration(TaskShape As Shape) As Integer
        Dim TaskShapeStartFinish As String()
        Dim Duration As Integer
        Dim CurrentTimeline = Timeline.ReturnTimelineObject(ShapeUtilities.GetShapePresentation(TaskShape), ShapeUtilities.GetShapeSlideID(TaskShape))
        If CurrentTimeline IsNot Nothing Then
            TaskShapeStartFinish = Split(TaskShape.Name, ",", -1, Microsoft.VisualBasic.CompareMethod.Binary)
            Select Case CurrentTimeline.SmallestDateInterval
                Case DateInterval.Day, DateInterval.Hour
                    ' Example: 08:00 to 17:00 on the same day gives 540 minutes.
                    Duration = CInt(DateDiff(DateInterval.Minute, CDate(TaskShapeStartFinish(4)), CDate(TaskShapeStartFinish(5))))
                Case Else
                    Duration = CInt(DateDiff(DateInterval.Day, CDate(TaskShapeStartFinish(4)), CDate(TaskShapeStartFinish(5))))
            End Select
        End If
        Return Duration
    End Function

    ''' <summary>
    ''' Returns the part of field 2 before "/". Example: "Task/SMilestone" gives "Task". Returns ""
    ''' when the name has fewer than three fields.
    ''' </summary>
    Public Shared Function GetTaskShapePrimaryType(TaskShape As Shape) As String
        Dim TaskShapeType() As String
        Dim Type As String
        Try
            TaskShapeType = Split(TaskShape.Name, ",", -1, Microsoft.VisualBasic.CompareMethod.Binary)
            Type = Split(TaskShapeType(2), "/", -1, Microsoft.VisualBasic.CompareMethod.Binary)(0)
        Catch ex As Exception
            Type = ""
        End Try
        Return Type
    End Function

    ''' <summary>
    ''' Returns the part of field 2 after "/", falling back to the primary type when there is no
    ''' "/". Example: "Task" gives "Task".
    ''' </summary>
    Public Shared Function GetTaskShapeSecondaryType(TaskShape As Shape) As String
        Dim TaskShapeType() As String = Split(TaskShape.Name, ",", -1, Microsoft.VisualBasic.CompareMethod.Binary)
        Dim Type As String
        Try
            Type = Split(TaskShapeType(2), "/", -1, Microsoft.VisualBasic.CompareMethod.Binary)(1)
        Catch ex As Exception
            Type = GetTaskShapePrimaryType(TaskShape)
        End Try
        Return Type
    End Function

    ''' <summary>
    ''' Returns field 2 whole, including any "/secondary" part, or "" when absent.
    ''' </summary>
    Public Shared Function GetTaskShapeType(TaskShape As Shape) As String
        Dim TaskShapeType() As String = Split(TaskShape.Name, ",", -1, Microsoft.VisualBasic.CompareMethod.Binary)
        Dim Type As String
        Try
            Type = TaskShapeType(2)
        Catch ex As Exception
            Type = ""
        End Try
        Return Type
    End Function

    ''' <summary>
    ''' Returns the style from field 3, or "" when absent.
    ''' </summary>
    Public Shared Function GetTaskShapeStyle(TaskShape As Shape) As String
        Dim TaskShapeType() As String = Split(TaskShape.Name, ",", -1, Microsoft.VisualBasic.CompareMethod.Binary)
        Dim ShapeStyle As String
        Try
            ShapeStyle = TaskShapeType(3)
        Catch ex As Exception
            ShapeStyle = ""
        End Try
        Return ShapeStyle
    End Function

    ''' <summary>
    ''' Reads the integer IDs listed after the 9-character "msp uids:" label in the comma-separated
    ''' alternative text. Example: "MSP UIDs:12;15" gives {12, 15}. Returns Nothing when no such
    ''' entry exists or its list is empty.
    ''' </summary>
    Public Shared Function GetTaskShapeMSPReferenceUIDs(TaskShape As Shape) As Integer()
        Dim AltTextSplit() As String = Split(TaskShape.AlternativeText, ",", -1, Microsoft.VisualBasic.CompareMethod.Binary)
        Dim MspUIDTextSplit() As String = Nothing
        Dim UIDText As String
        Dim MspUIDs As Integer() = Nothing

        For i = 0 To UBound(AltTextSplit)
            If AltTextSplit(i).ToLower.Contains("msp uids:") Then
                UIDText = Mid(AltTextSplit(i), 10, AltTextSplit(i).Length - 9)
                If UIDText <> "" Then
                    MspUIDTextSplit = Split(UIDText, ";", -1, Microsoft.VisualBasic.CompareMethod.Binary)
                    For k = 0 To UBound(MspUIDTextSplit)
                        ReDim Preserve MspUIDs(k)
                        MspUIDs(k) = CInt(MspUIDTextSplit(k))
                    Next
                End If
            End If
        Next
        Return MspUIDs
    End Function


End Class

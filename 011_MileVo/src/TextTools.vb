Imports Microsoft.Office.Interop
Imports Microsoft.Office.Core

Public Class TextTools
    Public Shared Sub SetTextAlignment(direction As String)
        Dim shp As PowerPoint.Shape
        Dim tmarg As Double = 0
        Dim bmarg As Double = 0
        Dim lmarg As Double = 0
        Dim rmarg As Double = 0
        Dim aln As PowerPoint.PpParagraphAlignment = PowerPoint.PpParagraphAlignment.ppAlignCenter
        Try
            ' A failure on one shape skips that shape, and the exception is swallowed. Later shapes
            ' in the selection are still processed.
            For Each shp In ShapeUtilities.GetSelectedShapes()
                Try
                    shp = GetCorrectShape(shp)
                    Select Case direction.ToLower
                        Case "left" 'set text to left of textbox
                            ' With word wrap off and a right margin wider than the shape,
                            ' right-aligned text ends 7.2 pt (0.1 inch) left of the shape's left edge.
                            ' For example, a width of 100 gives a margin of 107.2.
                            ' GetShapeTextAlignment expects exactly this formula, so change both
                            ' together.
                            rmarg = shp.Width + 7.2 'how many margins do we need?
                            aln = PowerPoint.PpParagraphAlignment.ppAlignRight 'if possible we want this alignment.
                        Case "right" 'set text to right of textbox
                            lmarg = shp.Width + 7.2
                            aln = PowerPoint.PpParagraphAlignment.ppAlignLeft
                        Case "top" 'set text to the top of textbox
                            ' Top and bottom use a 14.4 pt gap past the shape's height and keep the
                            ' centered alignment. GetShapeTextAlignment matches on Height + 14.4.
                            bmarg = shp.Height + 14.4
                        Case "bottom" 'set text to the bottom of textbox
                            tmarg = shp.Height + 14.4
                        Case "auto"
                            SetAutoTextAlignment(shp)
                            ' Auto sets the margins itself, so the assignments below are skipped for
                            ' this shape.
                            Continue For
                    End Select
                    shp.TextFrame.MarginTop = tmarg
                    shp.TextFrame.MarginLeft = lmarg
                    shp.TextFrame.MarginRight = rmarg
                    shp.TextFrame.MarginBottom = bmarg
                    shp.TextFrame.TextRange.ParagraphFormat.Alignment = aln
                    ' Wrap is turned off so the label lays out on one line beyond the shape rather
                    ' than inside the space left between the margins.
                    shp.TextFrame.WordWrap = Microsoft.Office.Core.MsoTriState.msoFalse
                Catch ex As Exception
                End Try
            Next
        Catch ex As Exception
        End Try
    End Sub

    Private Shared Function GetCorrectShape(shp As Microsoft.Office.Interop.PowerPoint.Shape) As Microsoft.Office.Interop.PowerPoint.Shape
        'Need to get the swimlane text box
        If shp.Name.ToLower.Contains("swimlane") Then
            If shp.Type = Microsoft.Office.Core.MsoShapeType.msoGroup Then
                Dim shapes As Microsoft.Office.Interop.PowerPoint.ShapeRange = Nothing
                Try
                    ' ChildShapeRange throws when no shape inside a group is selected. In that
                    ' case the group itself is returned.
                    shapes = Globals.PresentationPro.Application.ActiveWindow.Selection.ChildShapeRange 'get shapegroup
                Catch ex As Exception
                    'do nothing
                End Try
                If shapes IsNot Nothing Then
                    ' Shape ranges are 1-based. Only the current selection's child range is used,
                    ' not the children of shp.
                    shp = shapes(1) 'first contained shape is the textbox
                End If
            End If
        End If
        Return shp
    End Function
    Public Shared Sub SetTextAlignment(direction As String, shp As Microsoft.Office.Interop.PowerPoint.Shape)
        Dim tmarg As Double = 0
        Dim bmarg As Double = 0
        Dim lmarg As Double = 0
        Dim rmarg As Double = 0
        Dim aln As PowerPoint.PpParagraphAlignment = PowerPoint.PpParagraphAlignment.ppAlignCenter
        Try
            ' Matching ignores case. Any other value, such as the "Center" passed by
            ' SetAutoTextAlignment, leaves all four margins at 0 and centers the text.
            Select Case direction.ToLower
                Case "left" 'set text to left of textbox
                    rmarg = shp.Width + 7.2 'how many margins do we need?
                    aln = PowerPoint.PpParagraphAlignment.ppAlignRight 'if possible we want this alignment.
                Case "right" 'set text to right of textbox
                    lmarg = shp.Width + 7.2
                    aln = PowerPoint.PpParagraphAlignment.ppAlignLeft
                Case "top" 'set text to the top of textbox
                    bmarg = shp.Height + 14.4
                Case "bottom" 'set text to the bottom of textbox
                    tmarg = shp.Height + 14.4
                Case "auto"
                    SetAutoTextAlignment(shp)
                    ' Auto sets the margins itself through this overload, so the assignments below
                    ' must not run after it.
                    Exit Sub
            End Select
            shp.TextFrame.MarginTop = tmarg
            shp.TextFrame.MarginLeft = lmarg
            shp.TextFrame.MarginRight = rmarg
            shp.TextFrame.MarginBottom = bmarg
            shp.TextFrame.TextRange.ParagraphFormat.Alignment = aln
            shp.TextFrame.WordWrap = Microsoft.Office.Core.MsoTriState.msoFalse
        Catch ex As Exception

        End Try
    End Sub

    Private Shared Sub SetAutoTextAlignment(shp As PowerPoint.Shape)
        ' -- for now, this sub is designed for use with PPT text frames, and shouldn't be applied to non-task
        '   shapes that are inside the timeline or off slide. These conditions can be treated similarly
        '   for timelines, but for PPT slides, there isn't off slide. Need to design something else for that.
        Dim prz As PowerPoint.Presentation = ShapeUtilities.GetShapePresentation(shp)
        Dim slideID As Integer = ShapeUtilities.GetShapeSlideID(shp)
        Dim tb As PowerPoint.Shape = shp
        Dim textWidth As Single = tb.TextFrame.TextRange.BoundWidth
        Dim textHeight As Single = tb.TextFrame.TextRange.BoundHeight
        Dim tType As String = ""
        ' Shapes that are tasks are handled in this block. Their text is centered only when it is
        ' both shorter than the shape and narrower than the grouped main shape. Otherwise the
        ' timeline picks the side.
        If Not Task.TaskShapesThatArentTasks.Contains(Task.GetTaskShapePrimaryType(shp), StringComparer.CurrentCultureIgnoreCase) Then
            'handle exceptions to standard text label handling

            'For progress bar special case, we need to get the task shape for which it is the progress bar to move the labels to the same position as that shape's label.
            If Task.TaskShapeHasProgressBar(shp) = True Then
                ' A task with a progress bar always uses the timeline side, even when its text
                ' would fit inside.
                SetTextAlignment(GetRecommendedTextDirectionFromTimeline(shp), shp)
                Exit Sub
            ElseIf shp.Height > textHeight And Task.GetGroupedTaskMainShape(shp).Width > textWidth Then
                'the text fits inside the shape, so center it
                SetTextAlignment("Center", shp)
            Else
                'Text lies outside the swimlaneheight, however there is room to the left or right of the object to place the text so get the recommended direction and run the sub.
                SetTextAlignment(GetRecommendedTextDirectionFromTimeline(shp), shp)
            End If 'top bottom of main shp height check
            ' Only the shape types listed below reach the type switch. Any other type is left
            ' unchanged.
            Exit Sub
        End If

        Select Case Task.GetTaskShapePrimaryType(shp).ToLower
            Case "reference task", "baseline reference task", "other reference task"
                'send the text to the bottom area of the swimlane.
                SetTextAlignment("Bottom", shp)
            Case "reference milestone", "baseline reference milestone", "deadline reference milestone", "other reference milestone"
                'Put text at an appropriate point for a reference artifact.
                SetTextAlignment(GetRecommendedTextDirectionFromTimeline(shp), shp)
            Case "progress bar"
                'prgbars are a special case because they are nested inside a task element but treated as separate geometry, they are never swimlanes, are not allowed to
                'lie outside the timeline area, are always handled when the prgbar position is changed, and should use the task shape to determine the recommended direction
                SetTextAlignment(GetRecommendedProgBarTextDirection(shp), shp)
        End Select
    End Sub
    Private Shared Function GetRecommendedProgBarTextDirection(progBarShp As PowerPoint.Shape) As String
        'prgbars ares are a special case because they are nested inside a task element but treated as separate geometry
        '  they are never swimlanes,
        '  are not allowed to lie outside the timeline area,
        '  are always handled when the prgbar position is changed, and should use the task shape to determine the recommended direction.

        'the progress bar is only available with a task shape, so get the task that contains the prgbar.
        Dim tskShp As PowerPoint.Shape = ProgressBar.GetProgressBarsTaskShape(progBarShp)

        'check where the task text is and then make sure it doesn't intersect with the progress bar shape to the extent that the prgbar text will be in the same location.
        'if they are, then move the prgbar text to a new location if that can potentially solve the problem.
        'first get the current location of the task text, and if it is not top, then we can just put the prgbar text at the top.
        'get current textframe location
        Dim recommendedTextDirection As String = "Top"
        ' The task's label side is read back from its margins, so a task label moved by Bump reads
        ' as "Center".
        Select Case GetShapeTextAlignment(tskShp).ToLower
            Case "center" 'if the tsk text is centered, then move the prgbar in the direction that will not intersect as much with the task text, and that will not push it off-page.
                If GetRecommendedTextDirectionFromTimeline(progBarShp) = "Right" Then 'we want to check each of the other possible text location orientations to ensure a good fit
                    recommendedTextDirection = "Top"
                Else
                    recommendedTextDirection = "Left"
                End If
            Case "left" 'if the tsk text is on the left, then move the prgbar in either top or bottom, or right depending on which will push it off-page.
                If GetRecommendedTextDirectionFromTimeline(progBarShp) = "Left" Then 'we want to check each of the other possible text location orientations to ensure a good fit
                    recommendedTextDirection = "Top"
                Else
                    recommendedTextDirection = "Right"
                End If
            Case "right" 'if the tsk text is on the right, then move the prgbar in either top or bottom, or left depending on which will push it off-page.
                If GetRecommendedTextDirectionFromTimeline(progBarShp) = "Right" Then 'we want to check each of the other possible text location orientations to ensure a good fit
                    recommendedTextDirection = "Top"
                Else
                    recommendedTextDirection = "Left"
                End If
            Case "bottom" 'if the tsk text is on the bottom, then move the prgbar in the top
                recommendedTextDirection = "Top"
            Case "top" 'if tsk is top, then move the prgbar to the bottom
                recommendedTextDirection = "Bottom"
        End Select

        'In the special case the task shape has a reference shape:
        If Task.GetTaskReferenceShapes(tskShp) IsNot Nothing Then recommendedTextDirection = "Top"
        ' A task with any reference shapes always gets "Top" here, whatever was chosen above.
        Return recommendedTextDirection
    End Function

    Private Shared Function GetRecommendedTextDirectionFromTimeline(shp As PowerPoint.Shape) As String
        Dim prz As PowerPoint.Presentation = ShapeUtilities.GetShapePresentation(shp)
        Dim slideID As Integer = ShapeUtilities.GetShapeSlideID(shp)
        Dim tmln As Timeline = Timeline.ReturnTimelineObject(prz, slideID)
        ' The width is the label's current laid-out width, measured before any margins change.
        Dim textwidth As Single = shp.TextFrame.TextRange.BoundWidth
        Dim recommendedTextDirection As String = "Right"
        Dim tooFarLeft As Boolean = False
        Dim tooFarRight As Boolean = False
        ' With a vertical grid, the label must stay between the timeline's LeftMargin and
        ' TimelineRight. Otherwise it must stay between slide x = 0 and SlideWidth. For example,
        ' Left 20 with a text width of 40 gives 20 - 40 = -20 < 0, so the label goes "Right".
        If tmln.HasVerticalGrid = True Then
            'if text will go outside of timeline area, place on opposite side.
            '  if that will also be off the timeline area, align to the top
            If shp.Left - textwidth < tmln.LeftMargin Then
                recommendedTextDirection = "Right"
                tooFarLeft = True
            End If
            If shp.Left + shp.Width + textwidth > tmln.TimelineRight Then
                recommendedTextDirection = "Left"
                tooFarRight = True
            End If
        Else
            If shp.Left - textwidth < 0 Then
                recommendedTextDirection = "Right"
                tooFarLeft = True
            End If
            If shp.Left + shp.Width + textwidth > prz.PageSetup.SlideWidth Then
                recommendedTextDirection = "Left"
                tooFarRight = True
            End If
        End If
        ' When neither side has room, the label goes above the shape. The result is always
        ' "Right", "Left" or "Top", in that capitalization, which callers compare against exactly.
        If tooFarLeft And tooFarRight Then recommendedTextDirection = "Top"
        Return recommendedTextDirection
    End Function

    Public Shared Sub Bump(direction As String, Optional text As Boolean = True, Optional increment As String = "normal")
        ' -- this sub is for use only with the Analyze File Ribbon ALT key activated buttons
        Dim shp As PowerPoint.Shape
        'Need to determine the proper distance for moves when using the keyboard shortcuts.
        Dim stepDivisor As Double = 1
        ' The steps are divided by stepDivisor: 7.2 pt for a text margin and 1.8 pt for a shape
        ' move. Coarse gives 14.4 and 3.6, fine 3.6 and 0.9, and "so fine" 1.8 and 0.45. An
        ' unknown increment keeps the normal step.
        Select Case increment.ToLower
            Case "normal"
                stepDivisor = 1
            Case "coarse"
                stepDivisor = 0.5
            Case "fine"
                stepDivisor = 2
            Case "so fine"
                stepDivisor = 4
        End Select

        Try
            For Each shp In ShapeUtilities.GetSelectedShapes()
                Try
                    shp = GetCorrectShape(shp)
                    Select Case direction.ToLower
                        ' Moving text changes only one margin. Afterwards GetShapeTextAlignment no
                        ' longer recognises the label side.
                        Case "left" 'bigger right margin=move text to the left
                            If text Then
                                shp.TextFrame.MarginRight = shp.TextFrame.MarginRight + 7.2 / stepDivisor
                            Else
                                shp.Left = shp.Left - (1.8 / stepDivisor)
                            End If
                        Case "right" 'bigger left margin=move text to the right
                            If text = True Then
                                shp.TextFrame.MarginLeft = shp.TextFrame.MarginLeft + 7.2 / stepDivisor
                            Else
                                shp.Left = shp.Left + (1.8 / stepDivisor)
                            End If
                        Case "up" 'bigger bottom margin=move text up
                            If text = True Then
                                shp.TextFrame.MarginBottom = shp.TextFrame.MarginBottom + 7.2 / stepDivisor
                            Else
                                shp.Top = shp.Top - (1.8 / stepDivisor)
                            End If
                        Case "down" 'bigger top margin=move text down
                            If text = True Then
                                shp.TextFrame.MarginTop = shp.TextFrame.MarginTop + 7.2 / stepDivisor
                            Else
                                shp.Top = shp.Top + (1.8 / stepDivisor)
                            End If
                    End Select
                Catch ex As Exception
                End Try
            Next
        Catch ex As Exception
        End Try
    End Sub
    Public Shared Sub Bump(direction As String, Shp As PowerPoint.Shape, Optional text As Boolean = True, Optional increment As String = "normal")
        ' -- this sub is for use only with right-click menus
        Dim stepDivisor As Double = 1
        'Need to determine the proper distance for moves when using the keyboard shortcuts.

        Select Case increment.ToLower
            Case "normal"
                stepDivisor = 1
            Case "coarse"
                stepDivisor = 0.5
            Case "fine"
                stepDivisor = 2
            Case "so fine"
                stepDivisor = 4
        End Select

        Try
            Select Case direction.ToLower
                Case "left" 'bigger right margin=move text to the left
                    If text = True Then
                        Shp.TextFrame.MarginRight = Shp.TextFrame.MarginRight + 7.2 / stepDivisor
                    Else
                        Shp.Left = Shp.Left - (1.8 / stepDivisor)
                    End If
                Case "right" 'bigger left margin=move text to the right
                    If text = True Then
                        Shp.TextFrame.MarginLeft = Shp.TextFrame.MarginLeft + 7.2 / stepDivisor
                    Else
                        Shp.Left = Shp.Left + (1.8 / stepDivisor)
                    End If
                Case "up" 'bigger bottom margin=move text up
                    If text = True Then
                        Shp.TextFrame.MarginBottom = Shp.TextFrame.MarginBottom + 7.2 / stepDivisor
                    Else
                        Shp.Top = Shp.Top - (1.8 / stepDivisor)
                    End If
                Case "down" 'bigger top margin=move text down
                    If text = True Then
                        Shp.TextFrame.MarginTop = Shp.TextFrame.MarginTop + 7.2 / stepDivisor
                    Else
                        Shp.Top = Shp.Top + (1.8 / stepDivisor)
                    End If
            End Select
        Catch ex As Exception
        End Try
    End Sub
    Public Shared Sub IncreaseFontSize(shp As PowerPoint.Shape)
        Try
            If shp IsNot Nothing Then
                ' Grows in 0.5 pt steps only while the size is under 4000.
                If shp.TextFrame.TextRange.Font.Size < 4000 Then shp.TextFrame.TextRange.Font.Size += 0.5
            End If
        Catch ex As Exception

        End Try
    End Sub
    Public Shared Sub DecreaseFontSize(shp As PowerPoint.Shape)
        Try
            If shp IsNot Nothing Then
                ' Shrinks in 0.5 pt steps only while the size is above 1. For example, 1.5 becomes
                ' 1 and then stops.
                If shp.TextFrame.TextRange.Font.Size > 1 Then shp.TextFrame.TextRange.Font.Size -= 0.5
            End If
        Catch ex As Exception

        End Try
    End Sub
    Public Shared Function GetShapeTextAlignment(shp As PowerPoint.Shape) As String
        Dim idealAlignment As String = "Center"
        Try
            If shp IsNot Nothing Then
                Select Case True
                    ' This reverses the margins set by SetTextAlignment: a right margin of Width +
                    ' 7.2 means the label was put on the "Left". For example, a shape 50 wide
                    ' gives a margin of 57.2. Both sides are cast to Single and rounded to 2
                    ' places because the margins are stored as Single, and an exact Double
                    ' comparison would miss. The first matching case wins. Once Bump has changed a
                    ' margin, no case matches and the result is "Center".
                    Case Math.Round(shp.TextFrame.MarginRight, 2) = Math.Round(CSng(shp.Width + 7.2), 2) 'how many margins do we need?
                        idealAlignment = "Left"
                    Case Math.Round(shp.TextFrame.MarginLeft, 2) = Math.Round(CSng(shp.Width + 7.2), 2)
                        idealAlignment = "Right"
                    Case Math.Round(shp.TextFrame.MarginBottom, 2) = Math.Round(CSng(shp.Height + 14.4), 2)
                        idealAlignment = "Top"
                    Case Math.Round(shp.TextFrame.MarginTop, 2) = Math.Round(CSng(shp.Height + 14.4), 2)
                        idealAlignment = "Bottom"
                    Case Else
                        idealAlignment = "Center"
                End Select
            End If
        Catch
        End Try
        Return idealAlignment
    End Function

    ''' <summary>
    ''' Copies from Shape1 to Shape2. Shape1 is never changed.
    ''' </summary>
    Public Shared Sub SetIdenticalTextAndFontProperties(Shape1 As PowerPoint.Shape, Shape2 As PowerPoint.Shape, Optional WordWrap As Boolean = False)
        ' When WordWrap is True, Shape2's existing wrap setting is kept rather than turned on.
        If Not WordWrap Then Shape2.TextFrame.WordWrap = Microsoft.Office.Core.MsoTriState.msoFalse
        Shape2.TextFrame.TextRange.Font.Size = Shape1.TextFrame.TextRange.Font.Size

        ' If Shape1's text fill is hidden, Shape2 gets black (RGB 0) instead of Shape1's stored
        ' color. Shape2's own fill visibility is not changed.
        If Shape1.TextFrame2.TextRange.Font.Fill.Visible = MsoTriState.msoFalse Then
            Shape2.TextFrame.TextRange.Font.Color.RGB = 0
        Else
            Shape2.TextFrame.TextRange.Font.Color.RGB = Shape1.TextFrame.TextRange.Font.Color.RGB
        End If

        Shape2.TextFrame.TextRange.Font.Bold = Shape1.TextFrame.TextRange.Font.Bold
        Shape2.TextFrame.TextRange.Font.Italic = Shape1.TextFrame.TextRange.Font.Italic
        Shape2.TextFrame.TextRange.Font.Underline = Shape1.TextFrame.TextRange.Font.Underline
        'could also copy from 2 to 1 instead. We have no setting to indicate a preference for one to take on the other's settings.

    End Sub

End Class

' Places and maintains legend boxes on a PowerPoint slide, one rectangle per legend type, each
' labelled with its type and styled from the per-type defaults. AddLegend is the entry point: it
' normalises the type, resolves styles and size, then either rebuilds an existing legend in place
' or positions a new one after the right-most legend, below a timeline, or at the slide's lower
' left. Every legend shape is found again later only through its name, so CreateLegendShape,
' GetLegendType, GetLegendShapeStyle and the slide searches all depend on that name layout. The
' remaining helpers suggest positions, list legends, and register new legend types with the
' defaults and the ribbon.
Imports Microsoft.Office.Core
Imports PowerPoint = Microsoft.Office.Interop.PowerPoint

Public Class Legend
    Public Shared Sub AddLegend(legendType As String, legendShape As String, Optional LegendShapeStyles As ShapeStyles = Nothing)
        Dim uniformSpacing = 18
        Dim uniformWidth = 72
        Dim setDefaults As Boolean = True

        ' Start and finish variants of milestones share one legend, so "SMilestone" and
        ' "FMilestone" both map to "Milestone". The comparison ignores case.
        If legendType.ToLower = "smilestone" Or legendType.ToLower = "fmilestone" Then legendType = "Milestone"
        If legendType.ToLower = "smilestone complete" Or legendType.ToLower = "fmilestone complete" Then legendType = "Milestone Complete"

        ' An unknown type makes the Defaults lookup throw. Defaults are then created and the
        ' lookup is retried once; a second failure propagates to the caller.
        If LegendShapeStyles Is Nothing Then
            Try
                LegendShapeStyles = Globals.PresentationPro.Defaults(legendType).CreateLegendShapeStyleObj(legendShape)
            Catch ex As Exception
                Globals.PresentationPro.Defaults.AddNewLegendDefaults(legendType)
                LegendShapeStyles = Globals.PresentationPro.Defaults(legendType).CreateLegendShapeStyleObj(legendShape)
            End Try
        End If
        ' Compact symbol shapes get an 18-point box with the label to its right. Bar-like shapes
        ' get a 72-point box.
        Select Case legendShape.ToLower
            Case "diamond", "star", "up triangle", "down triangle", "up arrow", "down arrow", "circle/oval"
                uniformWidth = 18
                LegendShapeStyles.TextAlignment = "right"
            Case Else
                uniformWidth = 72
        End Select

        Select Case legendType.ToLower
            Case "baseline reference task"
                ' Reference legends are scaled by their configured relative size. For example,
                ' RelativeSize 50 gives 18 * 0.5 = 9 points of height.
                uniformSpacing = uniformSpacing * (Globals.PresentationPro.Defaults.ReferenceTaskDefaults(TaskReferenceType.Baseline).RelativeSize / 100)
                LegendShapeStyles.TextAlignment = "top"
                setDefaults = False ' If they are timeline reference tasks we already set the text alignment and sizes.
            Case "other reference task"
                uniformSpacing = uniformSpacing * (Globals.PresentationPro.Defaults.ReferenceTaskDefaults(TaskReferenceType.Other).RelativeSize / 100)
                LegendShapeStyles.TextAlignment = "top"
                setDefaults = False ' If they are timeline reference tasks we already set the text alignment and sizes.
            Case "baseline reference milestone"
                uniformSpacing = uniformSpacing * (Globals.PresentationPro.Defaults.ReferenceMilestoneDefaults(TaskReferenceType.Baseline).RelativeSize / 100)
                ' Reference milestones are square symbols, so width follows the scaled height.
                uniformWidth = uniformSpacing
                LegendShapeStyles.TextAlignment = "right"
                setDefaults = False ' If they are timeline reference tasks we already set the text alignment and sizes.
            Case "deadline reference milestone"
                uniformSpacing = uniformSpacing * (Globals.PresentationPro.Defaults.ReferenceMilestoneDefaults(TaskReferenceType.Deadline).RelativeSize / 100)
                uniformWidth = uniformSpacing
                LegendShapeStyles.TextAlignment = "right"
                setDefaults = False ' If they are timeline reference tasks we already set the text alignment and sizes.
            Case "other reference milestone"
                uniformSpacing = uniformSpacing * (Globals.PresentationPro.Defaults.ReferenceMilestoneDefaults(TaskReferenceType.Other).RelativeSize / 100)
                uniformWidth = uniformSpacing
                LegendShapeStyles.TextAlignment = "right"
                setDefaults = False ' If they are timeline reference tasks we already set the text alignment and sizes.
        End Select

        ' A legend of this type already on the slide is rebuilt at its current bounds.
        ' CreateLegendShape will ask the user before replacing it.
        Dim oLegendShape As PowerPoint.Shape = ReturnLegendShape(PPTUtilities.GetActivePpt, PPTUtilities.GetActiveSlideID, legendType)
        If oLegendShape IsNot Nothing Then
            ' A shape that is its own main shape is a plain rectangle, so its own bounds are
            ' reused as they are.
            If ShapeUtilities.GetMainShape(oLegendShape) Is oLegendShape Then
                ' Overwrite the shape
                CreateLegendShape(PPTUtilities.GetActivePpt, PPTUtilities.GetActiveSlideID, legendType, oLegendShape.Left, oLegendShape.Top, oLegendShape.Height, oLegendShape.Width, LegendShapeStyles)
            Else
                'Grouped shape, recreate the legendshape instead of replacing with the group.
                If CreateLegendShape(PPTUtilities.GetActivePpt, PPTUtilities.GetActiveSlideID, legendType, oLegendShape.Left, oLegendShape.Top, oLegendShape.Height, ShapeUtilities.GetMainShape(oLegendShape).Width, LegendShapeStyles) IsNot Nothing Then

                    ' Arrow under textbox so reposition
                    oLegendShape = ReturnLegendShape(PPTUtilities.GetActivePpt, PPTUtilities.GetActiveSlideID, legendType)
                    ' Only runs when the user confirmed the overwrite, because CreateLegendShape
                    ' returns Nothing on "No". The recreated shape is shifted right by half its
                    ' height.
                    oLegendShape.Left = oLegendShape.Left + oLegendShape.Height / 2
                End If
            End If
        Else
            ' Reference types skip registration here, so they never receive a random default
            ' colour.
            If setDefaults Then CreateNewLegendType(legendType)
            Dim OtherLegendShape As Microsoft.Office.Interop.PowerPoint.Shape = GetRightMostLegendShape(PPTUtilities.GetActivePpt, PPTUtilities.GetActiveSlideID)
            If OtherLegendShape IsNot Nothing Then
                ' Place next legend shape next to existing ones
                CreateLegendShape(PPTUtilities.GetActivePpt, PPTUtilities.GetActiveSlideID, legendType, OtherLegendShape.Left + GetLegendTotalWidth(OtherLegendShape) + 36, OtherLegendShape.Top + OtherLegendShape.Height - uniformSpacing, uniformSpacing, uniformWidth, LegendShapeStyles)
                If setDefaults Then
                    ' Fix wonky spacing (In case the other shape was a milestone with a textbox to the left)
                    If Globals.PresentationPro.Defaults(legendType).TextAlignment.ToLower = "left" Then
                        ' The newly created shape is now the right-most. It is pushed right by its
                        ' text width so left-aligned text does not overlap the previous legend.
                        OtherLegendShape = GetRightMostLegendShape(PPTUtilities.GetActivePpt, PPTUtilities.GetActiveSlideID)
                        OtherLegendShape.Left = OtherLegendShape.Left + OtherLegendShape.TextFrame.TextRange.BoundWidth
                    End If
                End If
            Else
                ''Are there any timelines on this slide?
                Dim tmline As Timeline
                ' With no other legends, the first one is anchored to the slide's timeline when
                ' there is one.
                tmline = Timeline.ReturnTimelineObject(PPTUtilities.GetActivePpt, PPTUtilities.GetActiveSlideID)

                If Not tmline Is Nothing Then
                    ' If this slide has an active timeline
                    ' Place first legend shape just below the timeline
                    If tmline.HasVerticalGrid = True Then
                        ' Adding (18 - uniformSpacing) keeps the bottom edge fixed whatever the
                        ' height. A 9-point legend starts 9 points lower than an 18-point one and
                        ' ends at the same line.
                        CreateLegendShape(PPTUtilities.GetActivePpt, PPTUtilities.GetActiveSlideID, legendType, tmline.LeftMargin, tmline.VerticalGridHeight + 10 + (18 - uniformSpacing), uniformSpacing, uniformWidth, LegendShapeStyles)
                    Else
                        ' On a 540-point slide, an 18-point legend spans 514 to 532. A 9-point
                        ' legend spans 523 to 532.
                        CreateLegendShape(PPTUtilities.GetActivePpt, PPTUtilities.GetActiveSlideID, legendType, tmline.LeftMargin, PPTUtilities.GetActivePpt.PageSetup.SlideHeight - 26 + (18 - uniformSpacing), uniformSpacing, uniformWidth, LegendShapeStyles)
                    End If
                Else
                    ' Place at lower left of the slide
                    CreateLegendShape(PPTUtilities.GetActivePpt, PPTUtilities.GetActiveSlideID, legendType, 36, PPTUtilities.GetActivePpt.PageSetup.SlideHeight - 26 + (18 - uniformSpacing), uniformSpacing, uniformWidth, LegendShapeStyles)
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Adds a rectangle whose name records its id, type and style. Height comes before width in
    ''' this signature, but AddShape below takes width first. Returns Nothing when the user declines
    ''' to replace an existing legend of the same type.
    ''' </summary>
    Public Shared Function CreateLegendShape(ByVal pres As PowerPoint.Presentation, slideID As Integer, legendType As String, left As Double, top As Double, height As Double, width As Double, legendShapeStyles As ShapeStyles) As PowerPoint.Shape
        Dim shp As Microsoft.Office.Interop.PowerPoint.Shape = ReturnLegendShape(pres, slideID, legendType)
        Dim aShape As Microsoft.Office.Interop.PowerPoint.Shape = Nothing
        If shp IsNot Nothing Then
            'Need to delete this shape then and add a new one
            If MsgBox("A legend for " & legendType & " already exists on this slide. Would you like to overwrite it?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "BRASATEC Presentation Professional") = MsgBoxResult.Yes Then
                ' On overwrite the old legend's left edge is kept and the passed left is ignored.
                ' The passed top is still used.
                left = shp.Left
                shp.Delete()
            Else
                Return Nothing
            End If
        End If
        Dim selectedSlide = pres.Slides.FindBySlideID(slideID)

        ' The name must be set before SetLegendText, which reads the label back from the name.
        aShape = selectedSlide.Shapes.AddShape(MsoAutoShapeType.msoShapeRectangle, left, top, width, height)
        ' The name encodes "BRASATEC Legend Shape,<id>,<type>,<style>". GetLegendType reads part 2
        ' and GetLegendShapeStyle reads part 3, so a legend type containing a comma would be read
        ' back only up to that comma.
        aShape.Name = "BRASATEC Legend Shape," & aShape.Id & "," & legendType & "," & legendShapeStyles.ShapeStyle

        SetLegendText(aShape)
        ' Style or alignment failures are swallowed. The shape is still returned with only the
        ' default text settings.
        Try
            legendShapeStyles.SetShapeStyles(aShape)
            TextTools.SetTextAlignment(legendShapeStyles.TextAlignment, aShape)
        Catch ex As Exception

        End Try
        Return aShape
    End Function

    ''' <summary>
    ''' Writes the legend type, read back from the shape name, as the visible label.
    ''' </summary>
    Private Shared Sub SetLegendText(ByVal shp As PowerPoint.Shape)
        Dim aShape As Microsoft.Office.Interop.PowerPoint.Shape = shp

        Try
            ' Word wrap is turned off so the label stays on one line and can extend past a narrow
            ' box. Shapes that reject the setting are left as they are.
            aShape.TextFrame.WordWrap = MsoTriState.msoFalse
        Catch ex As Exception

        End Try

        aShape.TextFrame.TextRange.Text = GetLegendType(shp)

        ' This alignment is provisional: CreateLegendShape applies the style's own alignment right
        ' after this call.
        If GetLegendType(shp).ToLower = "milestone" Then
            TextTools.SetTextAlignment("right", shp)
        Else
            TextTools.SetTextAlignment("center", shp)
        End If

        aShape = Nothing
    End Sub

    ''' <summary>
    ''' Returns the third comma-separated part of the shape name, or "" when the name has fewer than
    ''' three parts. For example, "X,5" gives "".
    ''' </summary>
    Public Shared Function GetLegendType(ByVal LegendShape As PowerPoint.Shape) As String
        Dim sr() As String
        sr = Split(LegendShape.Name, ",")
        Dim retVal As String
        Try
            retVal = sr(2)
        Catch ex As Exception
            retVal = ""
        End Try

        Return retVal
    End Function

    ''' <summary>
    ''' Returns the fourth comma-separated part, or "" when it is absent.
    ''' </summary>
    Public Shared Function GetLegendShapeStyle(ByVal LegendShape As PowerPoint.Shape) As String
        Dim splitStr() As String
        splitStr = Split(LegendShape.Name, ",")
        Dim retVal As String
        Try
            retVal = splitStr(3)
        Catch ex As Exception
            retVal = ""
        End Try

        Return retVal
    End Function

    ''' <summary>
    ''' Returns the first matching legend in the slide's shape order. The requested type is trimmed
    ''' and both sides are lower-cased, but the stored type is not trimmed.
    ''' </summary>
    Public Shared Function ReturnLegendShape(pres As PowerPoint.Presentation, slideID As Integer, legendType As String) As PowerPoint.Shape
        Dim returnShape As PowerPoint.Shape = Nothing
        For Each shp As PowerPoint.Shape In pres.Slides.FindBySlideID(slideID).Shapes
            If shp.Name.ToLower.Contains("brasatec legend shape") Then
                If GetLegendType(shp).ToLower = Trim(legendType).ToLower Then
                    returnShape = shp
                    Exit For
                End If
            End If
        Next
        Return returnShape
    End Function

    ''' <summary>
    ''' Compares Left edges only. On a tie the earlier shape in slide order wins. Returns Nothing
    ''' when the slide has no legends.
    ''' </summary>
    Public Shared Function GetRightMostLegendShape(pres As PowerPoint.Presentation, slideID As Integer) As PowerPoint.Shape
        Dim returnShape As PowerPoint.Shape = Nothing
        For Each shp As PowerPoint.Shape In pres.Slides.FindBySlideID(slideID).Shapes
            If shp.Name.ToLower.Contains("brasatec legend shape") Then
                If returnShape Is Nothing Then
                    returnShape = shp
                Else
                    If shp.Left > returnShape.Left Then returnShape = shp
                End If
            End If
        Next

        Return returnShape
    End Function
    ''' <summary>
    ''' Right-aligned text is drawn beside the box, so its bound width counts as part of the
    ''' legend's footprint. The alignment string is compared with exact case.
    ''' </summary>
    Public Shared Function GetLegendTotalWidth(LegendShape As PowerPoint.Shape) As Double
        Dim aTextAlignment As String

        aTextAlignment = TextTools.GetShapeTextAlignment(LegendShape)


        If aTextAlignment = "Right" Then
            GetLegendTotalWidth = LegendShape.Width + LegendShape.TextFrame.TextRange.BoundWidth
        Else
            GetLegendTotalWidth = LegendShape.Width
        End If

    End Function
    ''' <summary>
    ''' Collects the visible text of each legend. Shapes whose text frame throws are treated as
    ''' groups, and only members whose names contain "center" contribute text.
    ''' </summary>
    Public Shared Function GetAllLegendsOnSlide(pres As PowerPoint.Presentation, slideID As Integer) As String
        Dim retVal As String = ""
        Dim itemIndex As Integer = 0
        For Each shp As PowerPoint.Shape In pres.Slides.FindBySlideID(slideID).Shapes
            ' This match is looser than the "brasatec legend shape" test used elsewhere. Entries
            ' are joined with ";;;;;".
            If InStr(LCase(shp.Name), "brasatec") > 0 And InStr(LCase(shp.Name), "legend") > 0 Then
                Try
                    If retVal = "" Then
                        retVal = retVal & shp.TextFrame.TextRange.Text
                    Else
                        retVal = retVal & ";;;;;" & shp.TextFrame.TextRange.Text
                    End If

                Catch ex As Exception
                    Dim groupItemCount = shp.GroupItems.Count
                    For itemIndex = 1 To groupItemCount
                        If InStr(shp.GroupItems(itemIndex).Name.ToLower, "center") <> 0 Then
                            If retVal = "" Then
                                retVal = retVal & shp.GroupItems(itemIndex).TextFrame.TextRange.Text
                            Else
                                retVal = retVal & ";;;;;" & shp.GroupItems(itemIndex).TextFrame.TextRange.Text
                            End If
                        End If
                    Next
                End Try

            End If
        Next

        Return retVal

    End Function
    ''' <summary>
    ''' Searches the group's members by case-insensitive name fragment. With several matches the
    ''' last one wins, and the result is Nothing when none match.
    ''' </summary>
    Public Shared Function GetGroupedLegendPart(MainLegendShape As PowerPoint.Shape, section As String) As PowerPoint.Shape
        Dim retVal As PowerPoint.Shape = Nothing
        For itemIndex = 1 To MainLegendShape.GroupItems.Count
            If MainLegendShape.GroupItems(itemIndex).Name.ToLower.Contains(section.ToLower) Then
                retVal = MainLegendShape.GroupItems(itemIndex)
            End If
        Next
        Return retVal
    End Function
    ''' <summary>
    ''' Uses the same precedence as AddLegend: the right-most legend first, then the timeline, then
    ''' the slide bottom.
    ''' </summary>
    Public Shared Function GetSuggestedLegendTop(pres As PowerPoint.Presentation, slideID As Integer) As Double
        Dim rightMostLegendShape As PowerPoint.Shape = GetRightMostLegendShape(pres, slideID)
        If rightMostLegendShape IsNot Nothing Then
            GetSuggestedLegendTop = rightMostLegendShape.Top
            Return rightMostLegendShape.Top
        Else
            'Check for timeline
            Dim tmln As Timeline
            tmln = Timeline.ReturnTimelineObject(PPTUtilities.GetActivePpt(), PPTUtilities.GetActiveSlideID())
            If tmln IsNot Nothing Then
                Dim vertGridHeight As Double = tmln.VerticalGridHeight
                ' Worked cases for a 540-point slide: a grid of 540 or more gives grid+5; 468
                ' (height-72) gives 504; 504 (height-36) gives 515; any other value gives grid-36.
                If vertGridHeight >= pres.PageSetup.SlideHeight Then
                    Return vertGridHeight + 5
                ElseIf vertGridHeight = pres.PageSetup.SlideHeight - 72 Then
                    Return vertGridHeight + 36
                ElseIf vertGridHeight = pres.PageSetup.SlideHeight - 36 Then
                    Return vertGridHeight + 11
                Else
                    Return vertGridHeight - 36
                End If
            Else
                ' With no legend and no timeline, the suggestion is 20 points above the slide
                ' bottom.
                Return pres.PageSetup.SlideHeight - 20
            End If
        End If
    End Function

    ''' <summary>
    ''' Suggests 36 points after the right-most legend. Unlike GetLegendTotalWidth, it adds only the
    ''' box width, not any right-hand label.
    ''' </summary>
    Public Shared Function GetSuggestedLegendLeft(pres As PowerPoint.Presentation, slideID As Integer) As Double
        Dim rightMostLegendShape As PowerPoint.Shape = GetRightMostLegendShape(pres, slideID)

        If rightMostLegendShape IsNot Nothing Then
            Return rightMostLegendShape.Left + rightMostLegendShape.Width + 36
        Else
            Dim tmln As Timeline
            tmln = Timeline.ReturnTimelineObject(pres, slideID)

            If tmln IsNot Nothing Then
                Return tmln.LeftMargin
            Else
                Return 36
            End If
        End If
    End Function

    ''' <summary>
    ''' Uses the same shape list and widths as the first Select Case in AddLegend. Unrecognised
    ''' names fall back to 72.
    ''' </summary>
    Public Shared Function GetSuggestedLegendWidth(shapeType As String) As Double
        Dim retVal As Double

        Select Case shapeType.ToLower
            Case "diamond", "star", "up triangle", "down triangle", "up arrow", "down arrow", "circle/oval"
                retVal = 18
            Case Else
                retVal = 72
        End Select
        Return retVal

    End Function

    ''' <summary>
    ''' Only types missing from LegendTypesArray, compared case-insensitively, are registered.
    ''' Registration adds defaults, refreshes the ribbon's type list, assigns a random main colour,
    ''' saves the values and records the type as temporary.
    ''' </summary>
    Public Shared Sub CreateNewLegendType(taskType As String)
        If LegendDefaultSettings.LegendTypesArray.Contains(taskType, StringComparer.CurrentCultureIgnoreCase) = False Then
            Dim defaults As PresentationProDefaultSettings = Globals.PresentationPro.Defaults

            defaults.AddNewLegendDefaults(taskType)
            ' The ribbon is repopulated after the defaults entry exists, so the new type can
            ' appear in its list.
            Globals.Ribbons.Ribbon1.PopulateLegendTypes()


            defaults(taskType).MainShapeARGB = ColorUtilities.GetRandomColorARGB()
            defaults(taskType).SaveRegistryValues()
            defaults.AddTempLegendType(taskType)
        End If
    End Sub

    ''' <summary>
    ''' Maps each enum value to its stored type name, such as TaskComplete to "task complete". Every
    ''' legend is scanned with no early exit.
    ''' </summary>
    Public Shared Function CompleteLegendExistsOnSlide(Pres As PowerPoint.Presentation, SlideID As Integer, LegendType As CompleteLegendType) As Boolean
        Dim retVal As Boolean = False
        Dim listOfShapes = Pres.Slides.FindBySlideID(SlideID).Shapes.ToList()
        Dim listOfLegendShapes = listOfShapes.Where(Function(s) s.Name.ToLower.Contains("brasatec legend shape")).ToList()
        For Each legendShape In listOfLegendShapes
            If LegendType = CompleteLegendType.TaskComplete Then
                If Legend.GetLegendType(legendShape).ToLower = "task complete" Then retVal = True
            End If
            If LegendType = CompleteLegendType.MilestoneComplete Then
                If Legend.GetLegendType(legendShape).ToLower = "milestone complete" Then retVal = True
            End If
            If LegendType = CompleteLegendType.SummaryComplete Then
                If Legend.GetLegendType(legendShape).ToLower = "summary complete" Then retVal = True
            End If
        Next

        Return retVal

    End Function


    ''' <summary>
    ''' Uses an exact case-insensitive match like ReturnLegendShape, but the requested type is not
    ''' trimmed here.
    ''' </summary>
    Public Shared Function DoesLegendExistOnSlide(Pres As PowerPoint.Presentation, SlideID As Integer, LegendType As String) As Boolean
        Dim retVal As Boolean = False
        For Each shp As PowerPoint.Shape In Pres.Slides.FindBySlideID(SlideID).Shapes
            If shp.Name.ToLower.Contains("brasatec legend shape") Then
                If GetLegendType(shp).ToLower = LegendType.ToLower Then retVal = True
            End If
        Next

        Return retVal

    End Function

    ''' <summary>
    ''' Both branches end in AddLegend with the reference shape's own styles. Deleting first means
    ''' AddLegend finds no legend, so no overwrite prompt appears.
    ''' </summary>
    Public Shared Sub AddReferenceShapeLegend(refShape As PowerPoint.Shape, refShapeStyles As ShapeStyles)
        'Check if a legend exists for this shape type;
        Dim legendshape As PowerPoint.Shape
        legendshape = Legend.ReturnLegendShape(PPTUtilities.GetActivePpt, PPTUtilities.GetActiveSlideID, Task.GetTaskShapePrimaryType(refShape))


        If legendshape Is Nothing Then
            'No legend yet, so add one (adjust to have rectangular shape, log that a shape exists in the general case, add to reflegend records in registry)
            Legend.AddLegend(Task.GetTaskShapePrimaryType(refShape), refShapeStyles.ShapeStyle, refShapeStyles)
        Else
            'legend exists, so instead of skipping it, we will save the settings for this shape in the ribbon to the legend object
            legendshape.Delete()
            ' The replacement is positioned as a new legend after the right-most one, not at the
            ' deleted legend's place.
            Legend.AddLegend(Task.GetTaskShapePrimaryType(refShape), refShapeStyles.ShapeStyle, refShapeStyles)
            Return
        End If


    End Sub

    ''' <summary>
    ''' Builds display names from the DefaultLegendType enum by putting a space before "Complete".
    ''' For example, "MilestoneComplete" becomes "Milestone Complete", matching the names AddLegend
    ''' and CompleteLegendExistsOnSlide use.
    ''' </summary>
    Public Shared Function GetDefaultLegendsCollection() As String()
        Dim retList As List(Of String) = New List(Of String)

        Dim defaultsArray() As String = System.Enum.GetNames(GetType(DefaultLegendType))

        For Each item In defaultsArray
            If item.Contains("Complete") Then
                ' Replace affects every occurrence in the name, not just the last one.
                item = item.Replace("Complete", " Complete")
            End If
            retList.Add(item)
        Next

        Return retList.ToArray
    End Function
End Class

' Builds swimlane rectangles, each with an optional label text box, on a PowerPoint slide, and
' keeps existing swimlanes sized, named and stacked correctly. A swimlane is placed relative to
' the slide's timeline object when there is one, and relative to the slide edges otherwise.
' Constructing an instance immediately runs CreateNewSwimlane. That method finds the top and
' height, either from the given values or from the selected task shapes, then adds and styles the
' rectangle, groups it with its label and reorders the stacking. Every swimlane shape is found by
' a name made of a common prefix, a comma, the rectangle's shape Id and an optional part suffix.
' GetSwimalneShapeID reads that Id back, and the shared resize, re-ID and regroup methods all
' depend on this naming. All positions and sizes are in points, at 72 per inch.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Core
Imports CyraVik.Common.Application.ProPowerPoint
Imports System.Runtime.InteropServices
Imports System.Drawing

''' <summary>
''' Each instance only builds one swimlane during construction; the fields hold the constructor
''' inputs and the top and height computed in points.
''' </summary>
Public Class Swimlane

#Region "Properties"
    Private _pres As PowerPoint.Presentation
    Private _slideID As Integer
    Private _swimlaneText As String
    Private _verticalText As Boolean
    ''' <summary>
    ''' Left edge of the rectangle in points; it stays 0 when the second constructor is used, so
    ''' that rectangle starts at the slide's left edge.
    ''' </summary>
    Private _swimlaneLeftMagin As Double
    Private _swimlaneShapeStyle As ShapeStyles
    ''' <summary>
    ''' When both this and the height are 0, CreateNewSwimlane derives them from the selection
    ''' instead of using them as given.
    ''' </summary>
    Private _swimlaneTopMargin As Double
    Private _swimlaneHeight As Double
#End Region

#Region "Constructor"
    ''' <summary>
    ''' Leaves top margin and height at 0, so the swimlane's vertical extent comes from
    ''' GetSwimlaneTopAndHeight; a left margin of 0.5 inches becomes 36 points.
    ''' </summary>
    Public Sub New(ByVal Pres As PowerPoint.Presentation, ByVal SlideID As Integer, ByVal SwimlaneText As String, ByVal VerticalText As Boolean,
                   ByVal SwimlaneLeftMargin As Double, ByVal SwimlaneShapeStyle As ShapeStyles)
        _pres = Pres
        _slideID = SlideID
        _swimlaneText = SwimlaneText
        _verticalText = VerticalText
        _swimlaneLeftMagin = SwimlaneLeftMargin * 72 'Convert from inches to points
        _swimlaneShapeStyle = SwimlaneShapeStyle
        CreateNewSwimlane()
    End Sub

    ''' <summary>
    ''' Takes the top offset and height directly; with a timeline, the offset is later added to the
    ''' timescale bottom, so 10 means 10 points below it.
    ''' </summary>
    Public Sub New(ByVal Pres As PowerPoint.Presentation, ByVal SlideID As Integer, ByVal SwimlaneText As String, ByVal VerticalText As Boolean,
                   ByVal SwimlaneShapeStyle As ShapeStyles, ByVal SwimlaneTopMargin As Double, ByVal SwimlaneHeight As Double)
        _pres = Pres
        _slideID = SlideID
        _swimlaneText = SwimlaneText
        _verticalText = VerticalText
        _swimlaneShapeStyle = SwimlaneShapeStyle
        _swimlaneTopMargin = SwimlaneTopMargin
        _swimlaneHeight = SwimlaneHeight
        'ALREADY IN POINTS
        CreateNewSwimlane()
    End Sub
#End Region

#Region "Methods"
    Public Sub CreateNewSwimlane()
        ' The timeline may be Nothing, so every use below is guarded by a null check.
        Dim existingTimeline As Timeline = Timeline.ReturnTimelineObject(_pres, _slideID)
        Try
            Dim swimlaneWidth As Double
            ' Only when both values are zero are the top and height derived from the selection.
            ' Otherwise the top margin is an offset below the timescale, or below the slide's top
            ' edge when there is no timeline.
            If _swimlaneTopMargin = 0 And _swimlaneHeight = 0 Then
                GetSwimlaneTopAndHeight(existingTimeline)
            ElseIf existingTimeline IsNot Nothing Then
                ' For example, a timescale bottom of 90 and a margin of 10 put the rectangle's top
                ' at 100.
                _swimlaneTopMargin = existingTimeline.TimescaleShapesBottomLocation + _swimlaneTopMargin
            End If

            If existingTimeline IsNot Nothing Then
                ' The right edge lands at the slide width minus the timeline's right margin plus
                ' its outline weight; for slide 960, right margin 36, outline 2 and left 36, the
                ' width is 960 - 34 - 36 = 890, ending at 926.
                swimlaneWidth = (_pres.PageSetup.SlideWidth - (existingTimeline.RightMargin - existingTimeline.OutlineWeight)) - _swimlaneLeftMagin
            Else
                swimlaneWidth = _pres.PageSetup.SlideWidth
            End If
            ' AddShape takes Singles, hence the conversions from the Double fields.
            Dim swimlaneShp As PowerPoint.Shape = _pres.Slides.FindBySlideID(_slideID).Shapes.AddShape(MsoAutoShapeType.msoShapeRectangle, CSng(_swimlaneLeftMagin), CSng(_swimlaneTopMargin), CSng(swimlaneWidth), CSng(_swimlaneHeight))
            _swimlaneShapeStyle.SetShapeStyles(swimlaneShp)
            ' Naming happens after AddShape because the shape Id is only known once the shape
            ' exists; the ID field is what all lookups parse.
            swimlaneShp.Name = "BRASATEC Swimlane Shape," & swimlaneShp.Id & ",Rectangle"
            ' When a label is added, the rectangle ends up inside a group that becomes the
            ' slide-level swimlane shape.
            CreateSwimlaneTextBox(swimlaneShp, existingTimeline)
            ' Restacks all swimlanes, not just the new one, so the new shape takes its proper
            ' place among the existing ones.
            SendSwimlanesToBack(_pres, _slideID)
            If existingTimeline IsNot Nothing AndAlso existingTimeline.HasShadow Then
                existingTimeline.SendTimelineIncrementShapesBack()
            End If

        Catch ex As Exception
            ' Any failure only shows this message; shapes already added before the error stay on
            ' the slide.
            MsgBox("Swimlane could not be created.", MsgBoxStyle.Critical, "Presentation Professional")
        End Try
    End Sub

    Private Sub CreateSwimlaneTextBox(ByVal swimlaneShp As PowerPoint.Shape, existingTimeline As Timeline)
        ' With empty text no label is added and no group is made, so the swimlane stays a lone
        ' rectangle named with the Rectangle suffix.
        If _swimlaneText <> "" Then
            ' Starts one inch wide and inset by the rectangle's line weight so the label does not
            ' cover the outline; the width is replaced further down.
            Dim swimlaneTextBox As PowerPoint.Shape = _pres.Slides.FindBySlideID(_slideID).Shapes.AddTextbox(MsoTextOrientation.msoTextOrientationHorizontal, swimlaneShp.Left + swimlaneShp.Line.Weight, swimlaneShp.Top, 72, swimlaneShp.Height)
            ' Turning AutoSize off keeps the width and height assigned below from being overridden
            ' by the text.
            swimlaneTextBox.TextFrame.AutoSize = PowerPoint.PpAutoSize.ppAutoSizeNone
            swimlaneTextBox.TextFrame.TextRange.Text = _swimlaneText
            swimlaneTextBox.TextFrame.VerticalAnchor = MsoVerticalAnchor.msoAnchorMiddle
            swimlaneTextBox.TextFrame.HorizontalAnchor = MsoHorizontalAnchor.msoAnchorCenter
            TextTools.SetIdenticalTextAndFontProperties(swimlaneShp, swimlaneTextBox, True)
            ' After rotating the text upward, top and height are reassigned so the label still
            ' spans the whole rectangle.
            If _verticalText Then
                swimlaneTextBox.TextFrame.Orientation = MsoTextOrientation.msoTextOrientationUpward
                swimlaneTextBox.TextFrame.TextRange.ParagraphFormat.Alignment = PowerPoint.PpParagraphAlignment.ppAlignCenter
                swimlaneTextBox.Top = swimlaneShp.Top
                swimlaneTextBox.Height = swimlaneShp.Height
            End If
            Dim leftMarginReferencePoint As Single = GetLeftMarginReferencePoint(swimlaneShp, existingTimeline)
            ' The label reaches from its own left edge to the reference point; a left of 38 and a
            ' reference of 108 give a width of 70.
            swimlaneTextBox.Width = leftMarginReferencePoint - swimlaneTextBox.Left
            swimlaneTextBox.Name = "BRASATEC Swimlane Shape," & swimlaneShp.Id & ",Textbox"
            ' The group name has no part suffix, but its second comma field still holds the
            ' rectangle's Id, so GetSwimalneShapeID works on the group too.
            _pres.Slides.FindBySlideID(_slideID).Shapes.Range(New String() {swimlaneShp.Name, swimlaneTextBox.Name}).Group().Name = "BRASATEC Swimlane Shape," & swimlaneShp.Id
        End If
    End Sub

    ''' <summary>
    ''' Returns the x position where a label should end: the timeline's left margin, or 72 points
    ''' without a timeline, unless another swimlane further right vertically contains this one's
    ''' midpoint.
    ''' </summary>
    Private Shared Function GetLeftMarginReferencePoint(ByVal swimlaneShp As PowerPoint.Shape, ByVal existingTimeline As Timeline) As Single
        ' Shapes carrying the same parsed ID are excluded so the swimlane never matches itself or
        ' its own group.
        Dim sameLevelSwimlaneShapeArray As PowerPoint.Shape() = GetSwimlaneShapeArray(ShapeUtilities.GetShapePresentation(swimlaneShp), ShapeUtilities.GetShapeSlideID(swimlaneShp)).Where(Function(sl) GetSwimalneShapeID(sl) <> Swimlane.GetSwimalneShapeID(swimlaneShp)).ToArray()
        Dim foundSwimlaneLevel As Boolean = False
        Dim leftMarginReferencePoint As Single
        If existingTimeline IsNot Nothing Then
            leftMarginReferencePoint = existingTimeline.LeftMargin
        Else
            leftMarginReferencePoint = 72
        End If

        For Each swimlaneShape In sameLevelSwimlaneShapeArray
            Dim swimlaneShpTop = swimlaneShape.Top
            Dim swimlaneShpBottom = swimlaneShape.Top + swimlaneShape.Height
            Dim swimlaneMidPoint = swimlaneShp.Top + swimlaneShp.Height / 2
            ' For example, a swimlane at top 100 with height 80 has midpoint 140; another spanning
            ' 120 to 180 with Left 200 (greater than 36) makes 200 the reference.
            If swimlaneMidPoint >= swimlaneShpTop And swimlaneMidPoint <= swimlaneShpBottom And swimlaneShape.Left > swimlaneShp.Left Then
                leftMarginReferencePoint = swimlaneShape.Left
                foundSwimlaneLevel = True
                Exit For
            ElseIf foundSwimlaneLevel Then
                Exit For
            End If
        Next
        Return leftMarginReferencePoint
    End Function

    ''' <summary>
    ''' Each msoSendToBack puts a shape behind everything, so shapes sent later end up further back;
    ''' iterating Left values from largest to smallest leaves lanes that start further right stacked
    ''' above those starting further left.
    ''' </summary>
    Public Shared Sub SendSwimlanesToBack(ByVal pres As PowerPoint.Presentation, ByVal slideID As Integer)
        Dim swimlaneShapeArray As PowerPoint.Shape() = GetSwimlaneShapeArray(pres, slideID)
        If swimlaneShapeArray IsNot Nothing AndAlso swimlaneShapeArray.Any() Then
            Dim shapeLeftList As List(Of Single)

            ' For Left values {36, 200, 36} this gives [200, 36].
            shapeLeftList = swimlaneShapeArray.Select(Function(s) s.Left).Distinct().OrderByDescending(Function(s) s).ToList
            Try

                swimlaneShapeArray = ArrayUtilities.SortShapeArrayBottomToTop(swimlaneShapeArray)

                For i = 0 To shapeLeftList.Count - 1
                    ' Exact Single comparison works because the list values were read from these
                    ' same shapes.
                    Dim sameLeftSwimlanes = swimlaneShapeArray.Where(Function(s) s.Left = shapeLeftList(i)).ToList
                    For j = 0 To sameLeftSwimlanes.Count - 1
                        sameLeftSwimlanes(j).ZOrder(MsoZOrderCmd.msoSendToBack)
                    Next
                Next
            Catch ex As Exception

            End Try

            ' Runs even when the reordering above failed, since that exception is swallowed.
            Timeline.SendTimelineIncrementShapesBack(pres, slideID)
        End If
    End Sub

    ''' <summary>
    ''' Collects top-level slide shapes whose name contains the swimlane prefix, ignoring case; it
    ''' returns Nothing rather than an empty array when none match, which is why callers test for
    ''' Nothing.
    ''' </summary>
    Private Shared Function GetSwimlaneShapeArray(ByVal Pres As PowerPoint.Presentation, ByVal SlideID As Integer) As PowerPoint.Shape()
        Dim swimlaneShapeArray As PowerPoint.Shape() = Nothing
        Dim i As Integer = 0
        For Each shp In Pres.Slides.FindBySlideID(SlideID).Shapes
            If shp.Name.ToLower.Contains("brasatec swimlane shape") Then
                ' Grows the array by one slot for each match.
                ReDim Preserve swimlaneShapeArray(i)
                swimlaneShapeArray(i) = shp
                i = i + 1
            End If
        Next
        Return swimlaneShapeArray
    End Function

    ''' <summary>
    ''' Sets the top midway between the topmost selected task and the nearest task row above it, and
    ''' the bottom midway between the bottommost selected task and the next row below; without such
    ''' neighbours it falls back to the timescale bottom, grid or slide edges.
    ''' </summary>
    Private Sub GetSwimlaneTopAndHeight(ByVal existingTimeline As Timeline)
        ' Sentinels lie outside any slide coordinate, so the first qualifying task always replaces
        ' them.
        Dim minTopValue As Double = 10000
        Dim maxTopValue As Double = -10000
        Dim prevShpFromTopGap As Double = 0
        Dim prevShpFromBottomGap As Double = 0
        Dim topSelectedShp As PowerPoint.Shape = Nothing
        Dim bottomSelectedShp As PowerPoint.Shape = Nothing
        Dim bottomMargin As Double = 0
        Dim topMargin As Double = 0
        Dim selectedShapes As PowerPoint.ShapeRange = ShapeUtilities.GetSelectedShapes()
        Dim shapeArray As PowerPoint.Shape() = Task.GetOnlyMainTaskShapeArray(_pres, _slideID)
        Dim i As Integer = 0

        If selectedShapes IsNot Nothing Then
            For Each shp As PowerPoint.Shape In selectedShapes
                ' Only shapes named as task shapes count, and only if their primary type is not
                ' listed in Task.TaskShapesThatArentTasks.
                If shp.Name.ToLower.Contains("brasatec task shape") And Not Task.TaskShapesThatArentTasks.Contains(Task.GetTaskShapePrimaryType(shp), StringComparer.CurrentCultureIgnoreCase) Then
                    ' The strict comparison keeps the first-found shape when several selected
                    ' tasks share the same top.
                    If shp.Top < minTopValue Then
                        topSelectedShp = shp
                        minTopValue = shp.Top
                    End If
                    If shp.Top > maxTopValue Then
                        bottomSelectedShp = shp
                        maxTopValue = shp.Top
                    End If
                End If

            Next

        End If

        If shapeArray IsNot Nothing Then
            ' The gap searches below depend on this top-to-bottom order.
            shapeArray = ArrayUtilities.SortShapeArrayTopToBottom(shapeArray)
            For i = 0 To UBound(shapeArray)
                ' If no task was selected, topSelectedShp is Nothing, nothing matches and the gap
                ' stays 0.
                If shapeArray(i) Is topSelectedShp Then
                    Try
                        ' Walks upward, skipping shapes whose top rounds to the same hundredth of
                        ' an inch; for a selected top of 200 and a shape above at 150 with height
                        ' 30, the gap is 20.
                        For j = i To 0 Step -1
                            If Math.Round(shapeArray(j).Top / 72, 2) < Math.Round(shapeArray(i).Top / 72, 2) Then
                                prevShpFromTopGap = topSelectedShp.Top - (shapeArray(j).Top + shapeArray(j).Height)
                                Exit For
                            End If
                        Next
                    Catch ex As Exception
                        prevShpFromTopGap = 0
                    End Try
                    Exit For
                End If
            Next


            For i = 0 To UBound(shapeArray)
                If shapeArray(i) Is bottomSelectedShp Then
                    Try
                        For j = i To UBound(shapeArray)
                            ' Walks downward the same way; the gap is the next lower row's top
                            ' minus the selected shape's bottom.
                            If Math.Round(shapeArray(j).Top / 72, 2) > Math.Round(shapeArray(i).Top / 72, 2) Then
                                prevShpFromBottomGap = shapeArray(j).Top - (bottomSelectedShp.Top + bottomSelectedShp.Height)
                                Exit For
                            End If

                        Next
                    Catch ex As Exception
                        prevShpFromBottomGap = 0
                    End Try
                    Exit For
                End If
            Next
        End If

        ' A positive gap puts the top halfway into it, e.g. 200 - 20/2 = 190; zero or overlapping
        ' shapes use the fallback.
        If prevShpFromTopGap > 0 Then
            topMargin = topSelectedShp.Top - (prevShpFromTopGap / 2)
            _swimlaneTopMargin = topMargin
        Else

            If existingTimeline IsNot Nothing Then
                topMargin = existingTimeline.TimescaleShapesBottomLocation
            Else
                topMargin = 0
            End If
            _swimlaneTopMargin = topMargin
        End If

        If prevShpFromBottomGap > 0 Then
            ' For a selected top of 300, height 30 and the next row at 350, the gap is 20 and the
            ' bottom is 340.
            bottomMargin = bottomSelectedShp.Top + bottomSelectedShp.Height + (prevShpFromBottomGap / 2)
        ElseIf existingTimeline IsNot Nothing Then
            If existingTimeline.HasVerticalGrid Then
                bottomMargin = existingTimeline.VerticalGridHeight
            Else
                bottomMargin = _pres.PageSetup.SlideHeight
            End If
        Else
            bottomMargin = _pres.PageSetup.SlideHeight
        End If
        ' Height is the distance between the two boundaries, e.g. 340 - 190 = 150.
        _swimlaneHeight = bottomMargin - topMargin

    End Sub

    ''' <summary>
    ''' Refits every swimlane on the slide to the current slide width and timeline margins, and
    ''' realigns each label with its rectangle.
    ''' </summary>
    Public Shared Sub ResetSwimlanes(ByVal Pres As PowerPoint.Presentation, ByVal SlideID As Integer)
        Dim swimlaneShapeArray As PowerPoint.Shape() = GetSwimlaneShapeArray(Pres, SlideID)
        If swimlaneShapeArray IsNot Nothing Then
            Dim existingTimeline As Timeline = Timeline.ReturnTimelineObject(Pres, SlideID)
            Dim swimlaneWidth As Double
            If existingTimeline IsNot Nothing Then
                swimlaneWidth = Pres.PageSetup.SlideWidth - (existingTimeline.RightMargin - existingTimeline.OutlineWeight)
            Else
                swimlaneWidth = Pres.PageSetup.SlideWidth
            End If

            For i = 0 To UBound(swimlaneShapeArray)
                Dim leftMarginReferencePoint As Double = GetLeftMarginReferencePoint(swimlaneShapeArray(i), existingTimeline)
                ' Setting the width to swimlaneWidth minus Left puts every right edge at the same
                ' x, e.g. 926 for slide width 960, right margin 36 and outline 2.
                swimlaneShapeArray(i).Width = CSng(swimlaneWidth - swimlaneShapeArray(i).Left)
                Try
                    ' Item 1 is the rectangle and item 2 the label, the order in which the group
                    ' was built; shapes without group items fail here and keep only the width
                    ' change above.
                    swimlaneShapeArray(i).GroupItems(2).Left = swimlaneShapeArray(i).Left + swimlaneShapeArray(i).Line.Weight
                    ' The label width runs from the rectangle's inner left edge to the reference
                    ' point, less the line weight.
                    swimlaneShapeArray(i).GroupItems(2).Width = Math.Abs(leftMarginReferencePoint - swimlaneShapeArray(i).Left) - swimlaneShapeArray(i).Line.Weight
                    swimlaneShapeArray(i).GroupItems(2).Height = swimlaneShapeArray(i).GroupItems(1).Height
                    swimlaneShapeArray(i).GroupItems(2).Top = swimlaneShapeArray(i).GroupItems(1).Top
                Catch ex As Exception

                End Try
            Next
        End If
    End Sub

    ''' <summary>
    ''' Returns 0 when the timeline's left margin is at most one inch, otherwise 36 points.
    ''' </summary>
    Private Function GetSwimlaneLeft(ByVal existingTimeline As Timeline)
        If existingTimeline.LeftMargin <= 72 Then
            Return 0
        Else
            Return 36
        End If
    End Function

#End Region

#Region "Shared Methods"
    ''' <summary>
    ''' Reads the second comma-separated field of the name, so "...,257,Rectangle" and "...,257"
    ''' both yield 257; a missing or non-numeric field yields 0.
    ''' </summary>
    Public Shared Function GetSwimalneShapeID(ByVal SwimalneShape As PowerPoint.Shape) As Integer
        Dim splitName As String() = Split(SwimalneShape.Name, ",")
        Dim ID As Integer
        Try
            ID = CInt(splitName(1))
        Catch ex As Exception
            ID = 0
        End Try
        Return ID
    End Function

    ''' <summary>
    ''' For each distinct ID from Task.GetTaskShapeID, gathers the swimlane shapes whose parsed ID
    ''' matches, rewrites names to embed the rectangle's current Id, and groups loose rectangle and
    ''' label pairs again.
    ''' </summary>
    Public Shared Sub ReIDAndGroupAllSwimLanes(ByVal Pres As PowerPoint.Presentation, ByVal SlideID As Integer)
        Dim swimlaneShapeArray As PowerPoint.Shape() = GetSwimlaneShapeArray(Pres, SlideID)
        If swimlaneShapeArray IsNot Nothing Then
            Dim swimlaneIDs = From shp In swimlaneShapeArray Select Task.GetTaskShapeID(shp) Distinct
            For Each swimlaneID In swimlaneIDs
                Dim shapeGroup = swimlaneShapeArray.Where(Function(shp) GetSwimalneShapeID(shp) = swimlaneID)
                ' A lone shape is kept only if it is a group or a rectangle; a lone label without
                ' its rectangle is deleted.
                If shapeGroup.Count = 1 Then
                    Dim swimlaneShape As PowerPoint.Shape = shapeGroup.First
                    If swimlaneShape.HasGroupedItems Then
                        ResetGroupedSwimlaneShapeID(swimlaneShape)
                    ElseIf swimlaneShape.Name.Contains("Rectangle") Then
                        If swimlaneShape.Id <> GetSwimalneShapeID(swimlaneShape) Then
                            swimlaneShape.Name = "BRASATEC Swimlane Shape," & swimlaneShape.Id & ",Rectangle"
                        End If
                    Else
                        swimlaneShape.Delete()
                    End If
                Else
                    ' When several shapes share an ID, groups have their names repaired and each
                    ' rectangle is regrouped with a matching label.
                    For Each swimlaneShape In shapeGroup
                        If swimlaneShape.HasGroupedItems Then
                            ResetGroupedSwimlaneShapeID(swimlaneShape)
                        End If
                        If swimlaneShape.Name.Contains("Rectangle") Then
                            ReGroupSwimalne(swimlaneShape, shapeGroup)
                        End If
                    Next
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Renames the rectangle, the label and the group to the rectangle's current Id, but only when
    ''' item 1 is the rectangle and the group name's ID differs; any error leaves the names
    ''' unchanged.
    ''' </summary>
    Private Shared Sub ResetGroupedSwimlaneShapeID(groupedSwimlaneShape As PowerPoint.Shape)
        Try
            If groupedSwimlaneShape.GroupItems.Item(1).Name.Contains("Rectangle") Then
                If groupedSwimlaneShape.GroupItems.Item(1).Id <> GetSwimalneShapeID(groupedSwimlaneShape) Then
                    groupedSwimlaneShape.GroupItems.Item(1).Name = "BRASATEC Swimlane Shape," & groupedSwimlaneShape.GroupItems.Item(1).Id & ",Rectangle"
                    groupedSwimlaneShape.GroupItems.Item(2).Name = "BRASATEC Swimlane Shape," & groupedSwimlaneShape.GroupItems.Item(1).Id & ",Textbox"
                    groupedSwimlaneShape.Name = "BRASATEC Swimlane Shape," & groupedSwimlaneShape.GroupItems.Item(1).Id
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Labels qualify only when their name's ID equals the rectangle's current shape Id; with
    ''' several, the one whose bottom edge is nearest the rectangle's bottom wins.
    ''' </summary>
    Private Shared Sub ReGroupSwimalne(swimlaneRectangle As PowerPoint.Shape, swimLaneShapes As IEnumerable(Of PowerPoint.Shape))
        Dim swimlaneTextboxShps As IEnumerable(Of PowerPoint.Shape) = swimLaneShapes.Where(Function(shp) shp.Name.Contains("Textbox") And GetSwimalneShapeID(shp) = swimlaneRectangle.Id)
        Dim swimlaneTextbox As PowerPoint.Shape
        If swimlaneTextboxShps.Count > 0 Then
            swimlaneTextbox = swimlaneTextboxShps.First
            If swimlaneTextboxShps.Count > 1 Then
                For Each textBoxShp In swimlaneTextboxShps
                    ' For a rectangle bottom of 300, a label ending at 298 beats one ending at
                    ' 250.
                    If Math.Abs((textBoxShp.Top + textBoxShp.Height) - (swimlaneRectangle.Top + swimlaneRectangle.Height)) < Math.Abs((swimlaneTextbox.Top + swimlaneTextbox.Height) - (swimlaneRectangle.Top + swimlaneRectangle.Height)) Then
                        swimlaneTextbox = textBoxShp
                    End If
                Next
            End If

            ' Renaming first makes the Range lookup by name find both shapes and keeps the group
            ' name consistent with the rectangle's Id.
            If GetSwimalneShapeID(swimlaneRectangle) <> swimlaneRectangle.Id Then
                swimlaneRectangle.Name = "BRASATEC Swimlane Shape," & swimlaneRectangle.Id & ",Rectangle"
                swimlaneTextbox.Name = "BRASATEC Swimlane Shape," & swimlaneRectangle.Id & ",Textbox"
            End If
            ' When no label qualifies, nothing is grouped or renamed.
            ShapeUtilities.GetShapePresentation(swimlaneRectangle).Slides.FindBySlideID(ShapeUtilities.GetShapeSlideID(swimlaneRectangle)).Shapes.Range(New String() {swimlaneRectangle.Name, swimlaneTextbox.Name}).Group().Name = "BRASATEC Swimlane Shape," & swimlaneRectangle.Id
        End If
    End Sub

#End Region

End Class

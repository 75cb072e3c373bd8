' Captures a visual style for task and milestone shapes on PowerPoint slides and applies it to
' other shapes. The style comes either from an existing legend shape (the constructor that takes a
' shape) or from explicit values (the long constructor and the properties). SetShapeStyles is the
' entry point: it maps the style name to an AutoShape type, then either applies the stored colors,
' outline, effects and font, or copies formatting from the legend shape. For "w/bar" styles it
' adds left and right end caps and groups them with the bar. When _legendShape is set, it decides
' which of these two paths every helper takes, and Dispose releases it.
Imports System.Runtime.InteropServices
Imports Office = Microsoft.Office.Core
Imports PowerPoint = Microsoft.Office.Interop.PowerPoint

Public Class ShapeStyles : Implements IDisposable

    ''' <summary>
    ''' Style name. SetShapeStyles, ShapeStyleIsMilestoneShape and GetMilestoneMSOShapeType compare
    ''' it without regard to case, and a "w/bar" substring turns on the end-cap path.
    ''' </summary>
    Private _shapeStyle As String
    Private _gradient As Boolean
    Private _leftShapeFillColor As Integer
    Private _rightShapeFillColor As Integer
    Private _fillColor As Integer
    Private _outline As Boolean
    Private _outlineColor As Integer
    Private _outlineWeight As Double
    Private _bevel As Boolean
    Private _shadow As Boolean
    Private _fontColor As Integer
    Private _fontSize As Double
    Private _textAlignment As String
    Private _foldBold As Boolean
    Private _fontItalic As Boolean
    Private _fontUnderline As Boolean
    ''' <summary>
    ''' Ratio of center height to side height, not a percentage: a center 10 high beside sides 20
    ''' high gives 0.5. Only the legend constructor or the property sets it, and SizeCenterShape
    ''' does nothing while it is 0.
    ''' </summary>
    Private _centerShapeHeightPct As Double
    Private _leftShapeRotation As Integer
    Private _rightShapeRotation As Integer
    ''' <summary>
    ''' When set, the class copies formatting from this shape instead of using the stored values.
    ''' Only the legend constructor assigns it, and Dispose releases it.
    ''' </summary>
    Private _legendShape As PowerPoint.Shape = Nothing
    Public Property FillColorRGB As Integer
        Get
            Return _fillColor
        End Get
        Set(value As Integer)
            _fillColor = value
        End Set
    End Property
    Public Property LeftShapeFillColorRGB As Integer
        Get
            Return _leftShapeFillColor
        End Get
        Set(value As Integer)
            _leftShapeFillColor = value
        End Set
    End Property
    Public Property RightShapeFillColorRGB As Integer
        Get
            Return _rightShapeFillColor
        End Get
        Set(value As Integer)
            _rightShapeFillColor = value
        End Set
    End Property

    Public Property CenterShapeRelativeSize As Double
        Get
            Return _centerShapeHeightPct
        End Get
        Set(value As Double)
            _centerShapeHeightPct = value
        End Set
    End Property
    Public Property LeftShapeRotation As Integer
        Get
            Return _leftShapeRotation
        End Get
        Set(value As Integer)
            _leftShapeRotation = value
        End Set
    End Property
    Public Property RightShapeRotation As Integer
        Get
            Return _rightShapeRotation
        End Get
        Set(value As Integer)
            _rightShapeRotation = value
        End Set
    End Property
    Public Property HasGradient As Boolean
        Get
            Return _gradient
        End Get
        Set(value As Boolean)
            _gradient = value
        End Set
    End Property
    Public Property HasOutline As Boolean
        Get
            Return _outline
        End Get
        Set(value As Boolean)
            _outline = value
        End Set
    End Property
    Public Property OutlineColorRGB As Integer
        Get
            Return _outlineColor
        End Get
        Set(value As Integer)
            _outlineColor = value
        End Set
    End Property
    Public Property ShapeOutlineWeight As Double
        Get
            Return _outlineWeight
        End Get
        Set(value As Double)
            _outlineWeight = value
        End Set
    End Property
    Public Property ShapeStyle As String
        Get
            Return _shapeStyle
        End Get
        Set(value As String)
            _shapeStyle = value
        End Set
    End Property
    Public Property TopBevel As Boolean
        Get
            Return _bevel
        End Get
        Set(value As Boolean)
            _bevel = value
        End Set
    End Property
    Public Property Shadow As Boolean
        Get
            Return _shadow
        End Get
        Set(value As Boolean)
            _shadow = value
        End Set
    End Property
    Public Property FontColorRGB As Integer
        Get
            Return _fontColor
        End Get
        Set(value As Integer)
            _fontColor = value
        End Set
    End Property
    Public Property FontSize As Double
        Get
            Return _fontSize
        End Get
        Set(value As Double)
            _fontSize = value
        End Set
    End Property
    Public Property FontBold As Boolean
        Get
            Return _foldBold
        End Get
        Set(value As Boolean)
            _foldBold = value
        End Set
    End Property
    Public Property FontItalic As Boolean
        Get
            Return _fontItalic
        End Get
        Set(value As Boolean)
            _fontItalic = value
        End Set
    End Property
    Public Property FontUnderline As Boolean
        Get
            Return _fontUnderline
        End Get
        Set(value As Boolean)
            _fontUnderline = value
        End Set
    End Property
    Public Property TextAlignment As String
        Get
            Return _textAlignment
        End Get
        Set(value As String)
            _textAlignment = value
        End Set
    End Property
    ''' <summary>
    ''' Reads the style from a legend shape. If the legend is a group, items 1, 2 and 3 are read as
    ''' the center, left and right parts. _gradient and _textAlignment are not set here, because the
    ''' legend branches of SetShapeStyles and SetTextAlignment never read them.
    ''' </summary>
    Public Sub New(legendShape As PowerPoint.Shape)
        ' The text box is looked up before the try block. If it is Nothing, the lookup falls back
        ' to the group's main shape just before the font is read.
        Dim grdTaskTextBox As PowerPoint.Shape = Task.GetGanttTaskTextBox(legendShape)
        _shapeStyle = Legend.GetLegendShapeStyle(legendShape)
        _legendShape = legendShape
        Try
            ' A non-grouped legend skips this block, leaving the ratio and rotations at 0 and
            ' every fill color at 0, so SizeCenterShape later does nothing.
            If _legendShape.HasGroupedItems Then
                _centerShapeHeightPct = GetCenterShapeHeightPct(legendShape)
                _leftShapeRotation = CInt(legendShape.GroupItems(2).Rotation)
                _rightShapeRotation = CInt(legendShape.GroupItems(3).Rotation)
                ' A part with a hidden fill takes the group's fill color, so every part still has
                ' a usable color for FollowLegendStyle to restore.
                If legendShape.GroupItems(1).Fill.Visible Then
                    _fillColor = legendShape.GroupItems(1).Fill.ForeColor.RGB
                Else
                    _fillColor = legendShape.Fill.ForeColor.RGB
                End If

                If legendShape.GroupItems(2).Fill.Visible Then
                    _leftShapeFillColor = legendShape.GroupItems(2).Fill.ForeColor.RGB
                Else
                    _leftShapeFillColor = legendShape.Fill.ForeColor.RGB
                End If
                If legendShape.GroupItems(3).Fill.Visible Then
                    _rightShapeFillColor = legendShape.GroupItems(3).Fill.ForeColor.RGB
                Else
                    _rightShapeFillColor = legendShape.Fill.ForeColor.RGB
                End If
            End If
        Catch ex As Exception
            _fillColor = legendShape.Fill.ForeColor.RGB
        End Try
        If legendShape.Line.Visible = Office.MsoTriState.msoTrue Then
            _outline = True
            _outlineWeight = legendShape.Line.Weight
            _outlineColor = legendShape.Line.ForeColor.RGB
        End If
        If legendShape.ThreeD.Visible Then
            _bevel = True
        End If
        If legendShape.Shadow.Visible = Office.MsoTriState.msoTrue Then
            _shadow = True
        End If
        If grdTaskTextBox Is Nothing Then
            grdTaskTextBox = Task.GetGroupedTaskMainShape(legendShape)
        End If
        ' All five font values come from the text box's whole text range, so mixed formatting
        ' inside the text is reduced to whatever that range reports.
        _fontColor = grdTaskTextBox.TextFrame.TextRange.Font.Color.RGB
        _fontSize = grdTaskTextBox.TextFrame.TextRange.Font.Size
        _foldBold = grdTaskTextBox.TextFrame.TextRange.Font.Bold
        _fontItalic = grdTaskTextBox.TextFrame.TextRange.Font.Italic
        _fontUnderline = grdTaskTextBox.TextFrame.TextRange.Font.Underline
    End Sub
    ''' <summary>
    ''' Builds a style with no legend shape, so SetShapeStyles uses the explicit path. The center
    ''' ratio and the rotations stay 0 unless their properties are set, so end caps keep their full
    ''' size and no rotation.
    ''' </summary>
    Public Sub New(
        shapeStyle As String,
        gradient As Boolean,
        leftShapeFillRGB As Integer,
        FillRGB As Integer,
        rightShapeFillRGB As Integer,
        outline As Boolean,
        outLineRGB As Integer,
        outlineWeight As Double,
        bevel As Boolean,
        shadow As Boolean,
        fontColor As Integer,
        fontSize As Double,
        textAlignment As String,
        fontBold As Boolean,
        fontItalic As Boolean,
        fontUnderlined As Boolean)
        _shapeStyle = shapeStyle
        _gradient = gradient
        _leftShapeFillColor = leftShapeFillRGB
        _rightShapeFillColor = rightShapeFillRGB
        _fillColor = FillRGB
        _outline = outline
        _outlineColor = outLineRGB
        _outlineWeight = outlineWeight
        _bevel = bevel
        _shadow = shadow
        _fontColor = fontColor
        _fontSize = fontSize
        _textAlignment = textAlignment
        _foldBold = fontBold
        _fontItalic = fontItalic
        _fontUnderline = fontUnderlined
    End Sub
    ''' <summary>
    ''' Empty style. ShapeStyle and TextAlignment must be assigned before SetShapeStyles, because
    ''' both are lowercased there.
    ''' </summary>
    Public Sub New()
    End Sub
    ''' <summary>
    ''' Divides the first group item's height by the second's. For example, 12 / 24 gives 0.5, which
    ''' SizeCenterShape later reapplies to new caps.
    ''' </summary>
    Private Function GetCenterShapeHeightPct(groupedShp As PowerPoint.Shape) As Double
        Dim CenterHeight As Single = groupedShp.GroupItems(1).Height
        Dim SideHeight As Single = groupedShp.GroupItems(2).Height
        Return CenterHeight / SideHeight
    End Function
    ''' <summary>
    ''' Returns the styled shape, which for "w/bar" styles is a new group containing the original.
    ''' Callers must keep the return value rather than the argument.
    ''' </summary>
    Public Function SetShapeStyles(ByVal shp As PowerPoint.Shape) As PowerPoint.Shape
        Dim ShapeType As Office.MsoAutoShapeType
        ' Styles that are not listed, including every "w/bar" style, fall to Case Else and give
        ' the bar a plain rectangle before any caps are added.
        Select Case _shapeStyle.ToLower
            Case "rounded rectangle"
                ShapeType = Office.MsoAutoShapeType.msoShapeRoundedRectangle
            Case "diamond"
                ShapeType = Office.MsoAutoShapeType.msoShapeDiamond
            Case "star"
                ShapeType = Office.MsoAutoShapeType.msoShape5pointStar
            Case "up triangle"
                ShapeType = Office.MsoAutoShapeType.msoShapeIsoscelesTriangle
            Case "down triangle"
                ShapeType = Office.MsoAutoShapeType.msoShapeFlowchartMerge
            Case "circle/oval"
                ShapeType = Office.MsoAutoShapeType.msoShapeOval
            Case "up arrow"
                ShapeType = Office.MsoAutoShapeType.msoShapeUpArrow
            Case "down arrow"
                ShapeType = Office.MsoAutoShapeType.msoShapeDownArrow
            Case Else
                ShapeType = Office.MsoAutoShapeType.msoShapeRectangle
        End Select
        shp.AutoShapeType = ShapeType

        If _legendShape Is Nothing Then
            Me.SetShapeFillColor(shp, _fillColor)
            Me.SetShapeOutline(shp)
            Me.SetEffects(shp)
            Me.SetTextStyles(shp)
            Me.SetTextAlignment(shp)
        Else
            Try
                ' On the legend path, a task shape keeps the type mapped from the style name only
                ' if its name carries the task marker, its task style is a milestone style, and
                ' its start equals its finish. Any other shape takes the legend's own type. And
                ' evaluates all three tests, and any failure leaves the type set by the earlier
                ' assignment.
                If shp.Name.ToLower.Contains("brasatec task shape") And
                        ShapeStyleIsMilestoneShape(Task.GetTaskShapeStyle(shp)) And
                        Task.GetTaskShapeStart(shp) = Task.GetTaskShapeFinish(shp) Then
                    shp.AutoShapeType = ShapeType
                Else
                    shp.AutoShapeType = _legendShape.AutoShapeType
                End If
            Catch ex As Exception
                'this should always succeed otherwise do nothing
            End Try
            ' The legend's formatting is copied after the type is set, so the copied adjustments
            ' match the final shape type.
            Me.FollowLegendStyle(shp)
            Me.SetTextAlignment(shp)
        End If
        ' End caps are added after the bar is fully styled, because CreateOuterShapes reads the
        ' bar's size and position. The first matching keyword wins, and if no keyword matches, the
        ' bar is returned unchanged.
        If _shapeStyle.ToLower.Contains("w/bar") Then
            Select Case True
                Case _shapeStyle.ToLower.Contains("circles")
                    shp = Me.CreateOuterShapes(shp, Office.MsoAutoShapeType.msoShapeOval)
                Case _shapeStyle.ToLower.Contains("diamonds")
                    shp = Me.CreateOuterShapes(shp, Office.MsoAutoShapeType.msoShapeDiamond)
                Case _shapeStyle.ToLower.Contains("up triangles")
                    shp = Me.CreateOuterShapes(shp, Office.MsoAutoShapeType.msoShapeIsoscelesTriangle)
                Case _shapeStyle.ToLower.Contains("down triangles")
                    shp = Me.CreateOuterShapes(shp, Office.MsoAutoShapeType.msoShapeFlowchartMerge)
                Case _shapeStyle.ToLower.Contains("up arrows")
                    shp = Me.CreateOuterShapes(shp, Office.MsoAutoShapeType.msoShapeUpArrow)
                Case _shapeStyle.ToLower.Contains("down arrows")
                    shp = Me.CreateOuterShapes(shp, Office.MsoAutoShapeType.msoShapeDownArrow)
                Case _shapeStyle.ToLower.Contains("stars")
                    shp = Me.CreateOuterShapes(shp, Office.MsoAutoShapeType.msoShape5pointStar)
            End Select
        End If
        Return shp
    End Function
    ''' <summary>
    ''' Adds two square caps whose side equals the bar's height, renames and styles them, groups
    ''' them with the bar, and returns the group. The bar's name must hold at least three
    ''' comma-separated parts, and six when part 0 contains "task".
    ''' </summary>
    Private Function CreateOuterShapes(ByVal centerShape As PowerPoint.Shape, ByVal outerShapeType As Office.MsoAutoShapeType) As PowerPoint.Shape

        Dim pres As PowerPoint.Presentation = ShapeUtilities.GetShapePresentation(centerShape)
        Dim slideID As Integer = ShapeUtilities.GetShapeSlideID(centerShape)
        Dim taskHeight As Integer = Globals.PresentationPro.Defaults.TaskDefaults.TaskHeight
        ' Each cap is centered on one end of the bar. For a bar at Left 100, Width 200 and Height
        ' 20, the left cap spans 90–110 and the right cap spans 290–310.
        Dim xLoc As Double = centerShape.Left - centerShape.Height / 2
        Dim leftShape As PowerPoint.Shape = pres.Slides.FindBySlideID(slideID).Shapes.AddShape(outerShapeType, xLoc, centerShape.Top, centerShape.Height, centerShape.Height)
        xLoc = centerShape.Left + centerShape.Width - centerShape.Height / 2
        Dim rightShape As PowerPoint.Shape = pres.Slides.FindBySlideID(slideID).Shapes.AddShape(outerShapeType, xLoc, centerShape.Top, centerShape.Height, centerShape.Height)
        Dim nameParts As String() = Split(centerShape.Name, ",")
        ' The caps keep name parts 0 and 2 of the bar and embed the bar's Id, so Shapes.Range can
        ' tell the three shapes apart by name.
        leftShape.Name = nameParts(0) & "," & centerShape.Id & "," & nameParts(2) & "," & leftShape.AutoShapeType.ToString & " - Left"
        rightShape.Name = nameParts(0) & "," & centerShape.Id & "," & nameParts(2) & "," & leftShape.AutoShapeType.ToString & " - Right"
        ' The bar is resized after both caps exist, because the ratio is measured against the left
        ' cap's height.
        Me.SizeCenterShape(centerShape, leftShape, rightShape)
        If _legendShape Is Nothing Then
            SetShapeFillColor(leftShape, _leftShapeFillColor)
            SetShapeOutline(leftShape)
            SetShapeFillColor(rightShape, _rightShapeFillColor)
            SetShapeOutline(rightShape)
            leftShape.Rotation = _leftShapeRotation
            rightShape.Rotation = RightShapeRotation
        Else
            FollowLegendStyle(leftShape)
            FollowLegendStyle(rightShape)
        End If

        ' Grouping looks the shapes up by their current names, so the bar must not be renamed
        ' before this line. The non-task branch renames it only afterwards.
        Dim newMilestoneShape As PowerPoint.Shape = pres.Slides.FindBySlideID(slideID).Shapes.Range(New String() {centerShape.Name, leftShape.Name, rightShape.Name}).Group
        If nameParts(0).ToLower.Contains("task") Then
            ' Task groups keep name parts 4 and 5 and take their display dates from the bar. Other
            ' groups get a four-part name, and the bar itself is renamed with a "- Center" suffix.
            newMilestoneShape.Name = nameParts(0) & "," & centerShape.Id & "," & nameParts(2) & "," & _shapeStyle & "," & nameParts(4) & "," & nameParts(5)
            Task.SetDisplayDatesInShapeName(newMilestoneShape, centerShape)
            newMilestoneShape.AlternativeText = centerShape.AlternativeText
        Else
            newMilestoneShape.Name = nameParts(0) & "," & centerShape.Id & "," & nameParts(2) & "," & _shapeStyle
            centerShape.Name = nameParts(0) & "," & centerShape.Id & "," & centerShape.AutoShapeType.ToString & "- Center"
            newMilestoneShape.AlternativeText = centerShape.AlternativeText
        End If

        Task.SetPlaneNumberInShapeName(centerShape, newMilestoneShape)
        ' Text and effects are applied to the group as a whole, not to each part. On the legend
        ' path, only the legend's shadow and glow are copied.
        If _legendShape Is Nothing Then
            SetTextStyles(newMilestoneShape)
            SetEffects(newMilestoneShape)
        Else
            SetGroupedShapeEffects(newMilestoneShape)
        End If
        Me.SetTextAlignment(newMilestoneShape)

        Return newMilestoneShape
    End Function
    ''' <summary>
    ''' The cap starts with the bar's own height, so the ratio is 1 on entry. With a ratio of 0.5
    ''' and a cap 20 high, the bar becomes 10 high. Align then centers all three shapes vertically
    ''' against each other rather than against the slide.
    ''' </summary>
    Private Sub SizeCenterShape(ByVal centerShape As PowerPoint.Shape, ByVal leftShape As PowerPoint.Shape, ByVal rightShape As PowerPoint.Shape)
        If _centerShapeHeightPct > 0 Then
            Dim pres As PowerPoint.Presentation = ShapeUtilities.GetShapePresentation(centerShape)
            Dim slideID As Integer = ShapeUtilities.GetShapeSlideID(centerShape)
            ' Rounding both ratios to two decimals skips a resize when they already agree, for
            ' example 0.499 and 0.5.
            If Math.Round((centerShape.Height / leftShape.Height), 2) <> Math.Round(_centerShapeHeightPct, 2) Then
                centerShape.Height = leftShape.Height * _centerShapeHeightPct
            End If
            pres.Slides.FindBySlideID(slideID).Shapes.Range(New String() {centerShape.Name, leftShape.Name, rightShape.Name}).Align(Office.MsoAlignCmd.msoAlignMiddles, Office.MsoTriState.msoFalse)
        End If
    End Sub
    Private Sub SetGroupedShapeEffects(ByVal groupedShape As PowerPoint.Shape)
        Me.SetGroupedshadow(groupedShape)
        Me.SetGroupedGlow(groupedShape)
    End Sub
    ''' <summary>
    ''' Copies only the visibility and type of the legend's shadow. Any failure leaves the group as
    ''' it was.
    ''' </summary>
    Private Sub SetGroupedshadow(ByVal groupedShape As PowerPoint.Shape)
        Try
            If _legendShape.Shadow.Visible = Office.MsoTriState.msoTrue Then
                groupedShape.Shadow.Visible = Office.MsoTriState.msoTrue
                groupedShape.Shadow.Type = _legendShape.Shadow.Type
            End If
        Catch ex As Exception

            ' Do nothing
        End Try
    End Sub
    Private Sub SetGroupedGlow(ByVal groupedShape As PowerPoint.Shape)
        Try
            ' A zero glow radius means the legend has no glow, so the group's glow is left as it
            ' is.
            If _legendShape.Glow.Radius > 0 Then
                groupedShape.Glow.Color.RGB = _legendShape.Glow.Color.RGB
                groupedShape.Glow.Radius = _legendShape.Glow.Radius
                groupedShape.Glow.Transparency = _legendShape.Glow.Transparency
            End If
        Catch ex As Exception

            ' Do nothing
        End Try
    End Sub
    Private Sub SetGroupedReflection(ByVal groupedShape As PowerPoint.Shape)
        Try
            groupedShape.Reflection.Size = _legendShape.Reflection.Size
            groupedShape.Reflection.Transparency = _legendShape.Reflection.Transparency
            groupedShape.Reflection.Blur = _legendShape.Reflection.Blur
            groupedShape.Reflection.Offset = _legendShape.Reflection.Offset
        Catch ex As Exception

            ' Do nothing
        End Try
    End Sub
    ''' <summary>
    ''' With a gradient, the fill gets three stops: stop 1 takes ShadeRGB of the base color at 0.77,
    ''' stop 2 takes the base itself, and stop 3 takes TintRGB at 0.4, at an angle of 270. Without a
    ''' gradient, Solid() drops any earlier gradient.
    ''' </summary>
    Private Sub SetShapeFillColor(ByVal shp As PowerPoint.Shape, ByVal fillRGB As Integer)
        With shp
            .Fill.ForeColor.RGB = fillRGB
            If _gradient Then
                ' The stops can only be indexed after TwoColorGradient, which creates the gradient
                ' that GradientStops(1) to (3) read.
                .Fill.TwoColorGradient(Office.MsoGradientStyle.msoGradientHorizontal, 3)
                .Fill.GradientStops(1).Color.RGB = ColorUtilities.ShadeRGB(fillRGB, 0.77)
                .Fill.GradientStops(2).Color.RGB = fillRGB
                .Fill.GradientStops(3).Color.RGB = ColorUtilities.TintRGB(fillRGB, 0.4)
                .Fill.GradientAngle = 270
            Else
                .Fill.Solid()
            End If

        End With
    End Sub
    Private Sub SetShapeOutline(ByVal shp As PowerPoint.Shape)
        With shp
            If _outline = True Then
                .Line.Visible = Office.MsoTriState.msoTrue
                .Line.ForeColor.RGB = _outlineColor
                .Line.Weight = _outlineWeight
            Else
                .Line.ForeColor.RGB = _fillColor
                .Line.Weight = 0
                .Line.Visible = Office.MsoTriState.msoFalse
            End If
        End With
    End Sub
    Private Sub SetEffects(ByVal shp As PowerPoint.Shape)
        With shp
            If _bevel Then
                .ThreeD.Visible = Office.MsoTriState.msoTrue
                ' A visible bevel always uses the circle top bevel, and a visible shadow always
                ' uses shadow type 21. No other types are stored.
                .ThreeD.BevelTopType = Office.MsoBevelType.msoBevelCircle
            Else
                .ThreeD.Visible = Office.MsoTriState.msoFalse
            End If
            If _shadow Then
                .Shadow.Visible = Office.MsoTriState.msoTrue
                .Shadow.Type = Office.MsoShadowType.msoShadow21
            Else
                .Shadow.Visible = Office.MsoTriState.msoFalse
            End If
        End With
    End Sub
    Private Sub SetTextStyles(ByVal shp As PowerPoint.Shape)
        With shp
            .TextFrame.TextRange.Font.Color.RGB = _fontColor
            ' The size is rounded to one decimal, so 10.96 becomes 11.0.
            .TextFrame.TextRange.Font.Size = Math.Round(_fontSize, 1)
            If _foldBold Then
                .TextFrame.TextRange.Font.Bold = Office.MsoTriState.msoTrue
            Else
                .TextFrame.TextRange.Font.Bold = Office.MsoTriState.msoFalse
            End If
            If _fontItalic Then
                .TextFrame.TextRange.Font.Italic = Office.MsoTriState.msoTrue
            Else
                .TextFrame.TextRange.Font.Italic = Office.MsoTriState.msoFalse
            End If
            If _fontUnderline Then
                .TextFrame.TextRange.Font.Underline = Office.MsoTriState.msoTrue
            Else
                .TextFrame.TextRange.Font.Underline = Office.MsoTriState.msoFalse
            End If
        End With
    End Sub
    ''' <summary>
    ''' With a legend, the alignment is inferred from its text margins rather than from
    ''' _textAlignment. For a legend 50 wide, a right margin of 57.2 means "left". When no margin
    ''' matches, the result is "center".
    ''' </summary>
    Private Sub SetTextAlignment(shp As PowerPoint.Shape)
        If _legendShape IsNot Nothing Then
            Select Case True
                Case _legendShape.TextFrame.MarginRight = CSng(_legendShape.Width + 7.2)
                    TextTools.SetTextAlignment("left", shp)
                Case _legendShape.TextFrame.MarginLeft = CSng(_legendShape.Width + 7.2)
                    TextTools.SetTextAlignment("right", shp)
                Case _legendShape.TextFrame.MarginBottom = CSng(_legendShape.Height + 14.4)
                    TextTools.SetTextAlignment("top", shp)
                Case _legendShape.TextFrame.MarginTop = CSng(_legendShape.Height + 14.4)
                    TextTools.SetTextAlignment("bottom", shp)
                Case Else
                    TextTools.SetTextAlignment("center", shp)
            End Select

        Else

            ' An unlisted value matches no case and leaves the alignment unchanged. The value must
            ' not be Nothing, because ToLower is called on it.
            Select Case _textAlignment.ToLower
                Case "center"
                    TextTools.SetTextAlignment("center", shp)
                Case "left"
                    TextTools.SetTextAlignment("left", shp)
                Case "right"
                    TextTools.SetTextAlignment("right", shp)
                Case "top"
                    TextTools.SetTextAlignment("top", shp)
                Case "bottom"
                    TextTools.SetTextAlignment("bottom", shp)
                Case "auto"
                    TextTools.SetTextAlignment("auto", shp)
            End Select
        End If
    End Sub
    ''' <summary>
    ''' Copies formatting from the legend, or from one legend part for "w/bar" styles, using PickUp
    ''' and Apply. It then copies the shape adjustments and restores the fill color if the copied
    ''' fill is hidden. With no legend it does nothing.
    ''' </summary>
    Private Sub FollowLegendStyle(shp As PowerPoint.Shape)
        Dim legendShp As PowerPoint.Shape = Nothing
        If _legendShape IsNot Nothing Then
            If _shapeStyle.ToLower.Contains("w/bar") Then
                ' The end-cap part is chosen from the task style stored in the target's name. If
                ' nothing matches, the target is the center bar and takes the center part.
                Select Case True
                    Case Task.GetTaskShapeStyle(shp).ToLower.Contains("center")
                        legendShp = Legend.GetGroupedLegendPart(_legendShape, "center")
                    Case Task.GetTaskShapeStyle(shp).ToLower.Contains("left")
                        legendShp = Legend.GetGroupedLegendPart(_legendShape, "left")
                    Case Task.GetTaskShapeStyle(shp).ToLower.Contains("right")
                        legendShp = Legend.GetGroupedLegendPart(_legendShape, "right")
                    Case Else
                        legendShp = Legend.GetGroupedLegendPart(_legendShape, "center")
                End Select
                Try
                    ' The part's rotation is copied explicitly after PickUp, so caps such as
                    ' arrows keep the legend's orientation.
                    legendShp.PickUp()
                    shp.Rotation = legendShp.Rotation
                Catch ex As Exception
                    ' Do nothing
                End Try
            Else
                Try
                    ' If the legend as a whole cannot be picked up and it is a group, its center
                    ' part is picked up instead.
                    _legendShape.PickUp()
                Catch ex As Exception
                    If _legendShape.HasGroupedItems Then
                        Legend.GetGroupedLegendPart(_legendShape, "center").PickUp()
                    End If
                End Try
            End If
            shp.Apply()
            Try
                ' Adjustments are copied by index. If the target has fewer adjustments, the loop
                ' stops at the first failure, and the values already copied stay.
                For i As Integer = 1 To _legendShape.Adjustments.Count
                    shp.Adjustments(i) = _legendShape.Adjustments(i)
                Next
            Catch ex As Exception

                ' Do nothing
            End Try

            ' A hidden fill after Apply takes the color stored for the matching part. Milestone
            ' shapes also take the stored outline color, and shapes that match none of the cases
            ' keep the hidden fill.
            If shp.Fill.Visible = False Then
                Select Case True
                    Case Task.GetTaskShapeStyle(shp).ToLower.Contains("center")
                        shp.Fill.ForeColor.RGB = _fillColor
                    Case Task.GetTaskShapeStyle(shp).ToLower.Contains("left")
                        shp.Fill.ForeColor.RGB = _leftShapeFillColor
                    Case Task.GetTaskShapeStyle(shp).ToLower.Contains("right")
                        shp.Fill.ForeColor.RGB = _rightShapeFillColor
                    Case Task.GetTaskShapeType(shp).ToLower.Contains("milestone")
                        shp.Fill.ForeColor.RGB = _fillColor
                        shp.Line.ForeColor.RGB = _outlineColor
                End Select
            End If
        End If
    End Sub
    ''' <summary>
    ''' True only for the seven names listed. "Rectangle", "rounded rectangle" and every "w/bar"
    ''' style give False.
    ''' </summary>
    Public Shared Function ShapeStyleIsMilestoneShape(ByVal ShapeStyle As String) As Boolean
        Dim isMilestoneShape As Boolean
        Select Case ShapeStyle.ToLower
            Case "diamond", "star", "up triangle", "down triangle", "circle/oval", "up arrow", "down arrow"
                isMilestoneShape = True
            Case Else
                isMilestoneShape = False
        End Select
        Return isMilestoneShape
    End Function
    ''' <summary>
    ''' Checks the same seven AutoShape types that GetMilestoneMSOShapeType can produce, so a shape
    ''' built from a milestone name is recognised here.
    ''' </summary>
    Public Shared Function ShapeStyleIsMilestoneShape(ByVal shp As PowerPoint.Shape) As Boolean
        Dim isMilestoneShape As Boolean
        Select Case shp.AutoShapeType
            Case Office.MsoAutoShapeType.msoShapeDiamond,
                 Office.MsoAutoShapeType.msoShapeIsoscelesTriangle,
                 Office.MsoAutoShapeType.msoShapeOval,
                 Office.MsoAutoShapeType.msoShapeUpArrow,
                 Office.MsoAutoShapeType.msoShapeDownArrow,
                 Office.MsoAutoShapeType.msoShapeFlowchartMerge,
                 Office.MsoAutoShapeType.msoShape5pointStar
                isMilestoneShape = True
            Case Else
                isMilestoneShape = False
        End Select
        Return isMilestoneShape
    End Function
    ''' <summary>
    ''' Turns a shape, or the first item of a group, into a milestone shape and returns the shape
    ''' that remains.
    ''' </summary>
    Public Shared Function ConvertShapeToMilestoneShape(ByVal shp As PowerPoint.Shape, Optional ByVal ShapeTypeString As String = "") As PowerPoint.Shape
        Dim shpType As Office.MsoAutoShapeType = Office.MsoAutoShapeType.msoShapeDiamond
        Dim s As PowerPoint.Shape = shp
        ' For a group, the first item takes the group's height and top, every later entry of the
        ' item list is deleted and released, and the kept item is squared by setting its width to
        ' its height.
        If shp.HasGroupedItems Then
            s = shp.GroupItems(1)
            s.Height = shp.Height
            s.Top = shp.Top
            Dim shapes As List(Of PowerPoint.Shape) = shp.GroupItems.ToList
            For i As Integer = 1 To shapes.Count - 1
                shapes(i).Delete()
                ReleaseComObject(shapes(i))
            Next
            s.Width = s.Height
        End If
        ' An empty type string uses the Milestone default's LegendShapeStyle. A name that is not
        ' recognised becomes a diamond.
        If ShapeTypeString = String.Empty Then
            shpType = GetMilestoneMSOShapeType(Globals.PresentationPro.Defaults("Milestone").LegendShapeStyle)
        Else
            shpType = GetMilestoneMSOShapeType(ShapeTypeString)
        End If
        s.AutoShapeType = shpType
        Return s
    End Function
    ''' <summary>
    ''' Shapes that are not milestones are returned unchanged. Otherwise the shape is restyled from
    ''' the slide's legend for the given type, if one exists.
    ''' </summary>
    Public Shared Function ConvertMilestoneShapeToTaskOrSummaryShape(ByVal shp As PowerPoint.Shape, ByVal TaskShapeType As String) As PowerPoint.Shape
        If ShapeStyleIsMilestoneShape(shp) Then
            Dim shpStyles As New ShapeStyles(shp)
            Dim lgndShp As PowerPoint.Shape = Legend.ReturnLegendShape(shp.Presentation, shp.SlideID, TaskShapeType)
            If lgndShp IsNot Nothing Then
                ' If no legend exists, the styles read from the shape itself are kept and only the
                ' style name is replaced. SetShapeStyles then copies the shape's own formatting
                ' back onto it.
                shpStyles = New ShapeStyles(lgndShp)
            Else
                With Globals.PresentationPro.Defaults(TaskShapeType)
                    shpStyles.ShapeStyle = .LegendShapeStyle
                End With
            End If
            ' The return value replaces shp, because a "w/bar" style wraps the shape in a new
            ' group. The task style is then updated on that group.
            shp = shpStyles.SetShapeStyles(shp)
            Task.UpdateTaskShapeStyle(shp, shpStyles.ShapeStyle)
        End If

        Return shp
    End Function
    ''' <summary>
    ''' Unknown names, including rectangles, give a diamond, so a milestone shape always results.
    ''' </summary>
    Private Shared Function GetMilestoneMSOShapeType(ByVal shpTypeString As String) As Office.MsoAutoShapeType
        Dim shptype As Office.MsoAutoShapeType
        Select Case shpTypeString.ToLower
            Case "diamond"
                shptype = Office.MsoAutoShapeType.msoShapeDiamond
            Case "star"
                shptype = Office.MsoAutoShapeType.msoShape5pointStar
            Case "up triangle"
                shptype = Office.MsoAutoShapeType.msoShapeIsoscelesTriangle
            Case "down triangle"
                shptype = Office.MsoAutoShapeType.msoShapeFlowchartMerge
            Case "circle/oval"
                shptype = Office.MsoAutoShapeType.msoShapeOval
            Case "up arrow"
                shptype = Office.MsoAutoShapeType.msoShapeUpArrow
            Case "down arrow"
                shptype = Office.MsoAutoShapeType.msoShapeDownArrow
            Case Else
                shptype = Office.MsoAutoShapeType.msoShapeDiamond
        End Select
        Return shptype
    End Function
    ''' <summary>
    ''' Reverses the style-name mapping for single shapes. Any other AutoShape type gives an empty
    ''' string.
    ''' </summary>
    Public Shared Function GetShapeType(ByVal shp As PowerPoint.Shape) As String
        Dim shpTypeString As String = ""
        Select Case shp.AutoShapeType
            Case Office.MsoAutoShapeType.msoShapeRectangle
                shpTypeString = "Rectangle"
            Case Office.MsoAutoShapeType.msoShapeRoundedRectangle
                shpTypeString = "Rounded Rectangle"
            Case Office.MsoAutoShapeType.msoShapeDiamond
                shpTypeString = "Diamond"
            Case Office.MsoAutoShapeType.msoShape5pointStar
                shpTypeString = "Star"
            Case Office.MsoAutoShapeType.msoShapeIsoscelesTriangle
                shpTypeString = "Up Triangle"
            Case Office.MsoAutoShapeType.msoShapeFlowchartMerge
                shpTypeString = "Down Triangle"
            Case Office.MsoAutoShapeType.msoShapeOval
                shpTypeString = "Circle/Oval"
            Case Office.MsoAutoShapeType.msoShapeUpArrow
                shpTypeString = "Up Arrow"
            Case Office.MsoAutoShapeType.msoShapeDownArrow
                shpTypeString = "Down Arrow"

        End Select
        Return shpTypeString
    End Function
    ''' <summary>
    ''' Only the legend shape is released. Instances made by the other constructors hold no COM
    ''' reference here.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If _legendShape IsNot Nothing Then
            ReleaseComObject(_legendShape)
        End If
    End Sub
End Class

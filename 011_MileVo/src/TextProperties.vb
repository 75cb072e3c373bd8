' Records a shape's text-frame margins, paragraph alignment, font size, color, bold, italic,
' underline and fill visibility, together with its width and height, and later writes them onto
' another shape. The instance must be created from the source shape before that shape is replaced.
' SetTextProperties is then called on the replacement, and it shifts the margins by how much the
' new shape's size differs from the recorded size.
Imports Office = Microsoft.Office.Core
Imports PowerPoint = Microsoft.Office.Interop.PowerPoint

Public Class TextProperties
    Dim _topMargin As Double
    Dim _bottomMargin As Double
    Dim _rightMargin As Double
    Dim _leftMargin As Double

    Dim _alignment As PowerPoint.PpParagraphAlignment

    Dim _fontSize As Double
    Dim _fontColorRGB As Integer

    Dim _fontBold As Office.MsoTriState
    Dim _fontItalic As Office.MsoTriState
    Dim _fontUnderline As Office.MsoTriState

    Dim _shapeWidth As Double
    Dim _shapeHeight As Double

    Dim _fontVisible As Office.MsoTriState
    Public Property FontColorRGB As Integer
        Get
            Return _fontColorRGB
        End Get
        Set(value As Integer)
            _fontColorRGB = value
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

    ''' <summary>
    ''' AdditionalWidth is added to the recorded width, which lowers the width difference applied
    ''' later. For example, width 50 plus 10 against a new width of 80 gives a difference of 20, not
    ''' 30.
    ''' </summary>
    Public Sub New(Shp As PowerPoint.Shape, Optional AdditionalWidth As Double = 0)
        With Shp
            Me._topMargin = .TextFrame.MarginTop
            Me._bottomMargin = .TextFrame.MarginBottom
            Me._rightMargin = .TextFrame.MarginRight
            Me._leftMargin = .TextFrame.MarginLeft

            Me._alignment = .TextFrame.TextRange.ParagraphFormat.Alignment

            Me._fontSize = .TextFrame.TextRange.Font.Size

            ' Fill visibility is read through TextFrame2, whose font exposes Fill.
            Me._fontVisible = Shp.TextFrame2.TextRange.Font.Fill.Visible
            Me._fontColorRGB = .TextFrame.TextRange.Font.Color.RGB

            Me._fontBold = .TextFrame.TextRange.Font.Bold
            Me._fontItalic = .TextFrame.TextRange.Font.Italic

            Me._fontUnderline = .TextFrame.TextRange.Font.Underline

            Me._shapeWidth = .Width + AdditionalWidth
            Me._shapeHeight = .Height
        End With
    End Sub

    Public Sub SetTextProperties(Shp As PowerPoint.Shape)
        If Shp Is Nothing Then Exit Sub

        ' Differences are rounded to four decimals. A shape 20 taller with a recorded top margin
        ' of 3.6 gets 23.6.
        Dim WidthDiff As Double = Math.Round(Shp.Width - Me._shapeWidth, 4)
        Dim HeightDiff As Double = Math.Round(Shp.Height - Me._shapeHeight, 4)

        Try
            ' If the assignment throws, the margin falls back to 0.
            Shp.TextFrame.MarginTop = Me._topMargin + HeightDiff
        Catch ex As Exception
            Shp.TextFrame.MarginTop = 0
        End Try

        Try
            Shp.TextFrame.MarginBottom = Me._bottomMargin + HeightDiff
        Catch ex As Exception
            Shp.TextFrame.MarginBottom = 0
        End Try

        Try
            ' Only a positive recorded margin is shifted by the width difference, and zero stays
            ' zero. A negative recorded margin matches neither branch and leaves the target's
            ' margin as it is.
            If Me._rightMargin > 0 Then
                Shp.TextFrame.MarginRight = Me._rightMargin + WidthDiff
            ElseIf Me._rightMargin = 0 Then
                Shp.TextFrame.MarginRight = Me._rightMargin
            End If
        Catch ex As Exception
            Shp.TextFrame.MarginRight = 0
        End Try

        Try
            If Me._leftMargin > 0 Then
                Shp.TextFrame.MarginLeft = Me._leftMargin + WidthDiff
            ElseIf Me._leftMargin = 0 Then
                Shp.TextFrame.MarginLeft = Me._leftMargin
            End If
        Catch ex As Exception
            Shp.TextFrame.MarginLeft = 0
        End Try


        ' On the first failure, the shape is fetched again by its task ID and the whole font group
        ' is retried. There, only alignment has a fallback ("Auto"), so a failure in the other
        ' setters reaches the caller.
        Try
            Shp.TextFrame.TextRange.ParagraphFormat.Alignment = Me._alignment

            Shp.TextFrame.TextRange.Font.Size = Me._fontSize
            Shp.TextFrame.TextRange.Font.Color.RGB = Me._fontColorRGB

            Shp.TextFrame.TextRange.Font.Bold = Me._fontBold
            Shp.TextFrame.TextRange.Font.Italic = Me._fontItalic
            Shp.TextFrame.TextRange.Font.Underline = Me._fontUnderline
            Shp.TextFrame2.TextRange.Font.Fill.Visible = Me._fontVisible


        Catch ex As Exception
            Shp = Task.GetTaskShapeByID(GetShapePresentation(Shp), GetShapeSlideID(Shp), Task.GetTaskShapeID(Shp))
            Try
                Shp.TextFrame.TextRange.ParagraphFormat.Alignment = Me._alignment
            Catch exInner As Exception
                TextTools.SetTextAlignment("Auto", Shp)
            End Try
            Shp.TextFrame.TextRange.Font.Size = Me._fontSize
            Shp.TextFrame.TextRange.Font.Color.RGB = Me._fontColorRGB

            Shp.TextFrame.TextRange.Font.Bold = Me._fontBold
            Shp.TextFrame.TextRange.Font.Italic = Me._fontItalic
            Shp.TextFrame.TextRange.Font.Underline = Me._fontUnderline
            Shp.TextFrame2.TextRange.Font.Fill.Visible = Me._fontVisible
        End Try

    End Sub



End Class

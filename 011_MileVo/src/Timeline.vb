' Draws a timescale of labelled rectangles and vertical gridlines on a PowerPoint slide, and later
' rebuilds a Timeline object from those shapes. The constructor snaps the start date to its
' increment and counts the lowest-level increments. CreateTimeline then draws rows from the top
' margin down, thins gridlines to the chosen frequency and renumbers rows set to count from the
' start or end. Each drawn shape gets a comma-separated name holding a marker, kind, contrast
' state, interval, label format and date. That name is the only persisted state, and the style
' getters, LoadTimelineObject and the row-style helpers all parse it.
Imports System.Globalization
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop.PowerPoint
Imports CyraVik.Common.TextServices
Imports GridlineFrequency = FentaLin.Timeline.GridlineFrequency
Imports DailyGridlineFrequency = FentaLin.Timeline.DailyGridlineFrequency
Imports HourlyGridlineFrequency = FentaLin.Timeline.HourlyGridlineFrequency
Imports MonthlyGridlineFrequency = FentaLin.Timeline.MonthlyGridlineFrequency
Imports QuarterlyGridlineFrequency = FentaLin.Timeline.QuarterlyGridlineFrequency

''' <summary>
''' Instance members describe one timeline on one slide. The presentation and slide ID captured in
''' the constructor are replaced by whatever CreateTimeline receives. Every getter that scans shapes
''' uses the pair held at the moment it is called.
''' </summary>
Public Class Timeline
    Private _slideID As Long
    Private _start As Date
    Private _finish As Date
    ''' <summary>
    ''' Count of lowest-level increments, set by GetTimelineIncrementNumber in the constructor. It
    ''' fixes both the width of each rectangle and the number of passes in CreateTimelineIncrements
    ''' and AddHigherIncrements.
    ''' </summary>
    Private _incrementNum As Integer
    Private _leftMargin As Double
    Private _rightMargin As Double
    Private _topMargin As Double
    ''' <summary>
    ''' Height in points of every row; each row's top is the top margin plus a whole number of these
    ''' heights.
    ''' </summary>
    Private _incrementHeight As Double
    Private _yearLabels As Boolean
    ''' <summary>
    ''' Holds a format name such as "Monthly" or "Daily &amp; Hourly". Most Select Case blocks match
    ''' it case-sensitively, while SmallestDateInterval, TimescaleShapesBottomLocation and the
    ''' row-style helpers lowercase it first. A value with unusual casing can therefore take
    ''' different branches in different members.
    ''' </summary>
    Private _timelineFormat As String
    Private _contrastingShades As Boolean
    ''' <summary>
    ''' Besides choosing quarter labels, this text decides fiscal handling: FormatIsFiscal and
    ''' SetGridlineFrequency search it for fiscal markers, and GetDatePart and
    ''' GetTimelineIncrementString then move October to December into the next year.
    ''' </summary>
    Private _quarterFormat As String
    Private _monthFormat As String
    Private _dayFormat As String
    Private _hourFormat As String
    Private _verticalGrid As Boolean
    ''' <summary>
    ''' A slide y coordinate in points where vertical gridlines stop, not a length. Each gridline
    ''' runs from the bottom of the lowest row down to this value.
    ''' </summary>
    Private _gridHeight As Double
    Private _presentation As Microsoft.Office.Interop.PowerPoint.Presentation
    ''' <summary>
    ''' The value -1 means no brightness adjustment has been worked out yet. SetContrastingColor and
    ''' SetShapeToContrastingColor fill it once from the first shape they read, and every later
    ''' contrasting shape reuses that value.
    ''' </summary>
    Private _contrastAdj As Single = -1
    ''' <summary>
    ''' The weight actually used while drawing. CreateTimeline sets it from the style, or to 0 when
    ''' the style has no outline. It both widens each increment rectangle and becomes the gridline
    ''' weight.
    ''' </summary>
    Private _outlineWeight As Single
    Private _outlineColor As Integer
    ''' <summary>
    ''' FormatGridLine assigns this colour last, so it is the colour every new gridline ends up
    ''' with.
    ''' </summary>
    Private _gridLineColor As Integer
    ''' <summary>
    ''' Derived in the constructor from the chosen grid-height option, as an offset from the
    ''' gridline end point.
    ''' </summary>
    Private _suggestedLegendHeight As Double
    ''' <summary>
    ''' Style waiting to be applied to shapes this instance draws. The style property setters write
    ''' into it and FormatIncrementShape applies it to each new rectangle, while the matching
    ''' getters read the slide instead.
    ''' </summary>
    Private _timelineShapeStyles As ShapeStyles
    ''' <summary>
    ''' Read by SetGridlineFrequency after drawing. Its number is appended to gridline names so
    ''' LoadTimelineObject can restore it.
    ''' </summary>
    Private _gridlineFrequency As GridlineFrequency
    ''' <summary>
    ''' Maps the format to the interval of its bottom row, so "Quarterly &amp; Monthly" reports
    ''' Month. Unknown text, including "Monthly &amp; Weekly", falls back to Month.
    ''' SetGridlineFrequency and GetSmallestIncrementWidth search shape names for this interval's
    ''' name.
    ''' </summary>
    Public ReadOnly Property SmallestDateInterval() As DateInterval
        Get
            Select Case LCase(_timelineFormat)
                Case "yearly"
                    Return DateInterval.Year
                Case "quarterly"
                    Return DateInterval.Quarter
                Case "quarterly & monthly"
                    Return DateInterval.Month
                Case "monthly"
                    Return DateInterval.Month
                Case "monthly & daily"
                    Return DateInterval.Day
                Case "daily"
                    Return DateInterval.Day
                Case "daily & hourly"
                    Return DateInterval.Hour
                Case "hourly"
                    Return DateInterval.Hour
                Case Else
                    Return DateInterval.Month
            End Select
        End Get
    End Property
    ''' <summary>
    ''' Read live from the slide on every call and returns 0 while no matching shape exists.
    ''' </summary>
    Public ReadOnly Property SmallestIncrementWidth() As Double
        Get
            Return GetSmallestIncrementWidth()
        End Get
    End Property
    ''' <summary>
    ''' Bottom edge of the timescale in slide points: one row per level, plus a year row when year
    ''' labels are on. With a top margin of 36 and rows of 18, "Monthly &amp; Daily" with year
    ''' labels gives 36 + 18 × 3 = 90. "Yearly" and unknown formats count one row.
    ''' </summary>
    Public ReadOnly Property TimescaleShapesBottomLocation() As Double
        Get
            Select Case LCase(_timelineFormat)
                Case "quarterly", "monthly", "daily", "hourly"
                    If _yearLabels Then
                        Return _topMargin + (_incrementHeight * 2)
                    Else
                        Return _topMargin + _incrementHeight
                    End If
                Case "quarterly & monthly", "monthly & daily", "daily & hourly"
                    If _yearLabels Then
                        Return _topMargin + (_incrementHeight * 3)
                    Else
                        Return _topMargin + (_incrementHeight * 2)
                    End If
                Case Else
                    Return _topMargin + _incrementHeight
            End Select
        End Get
    End Property
    ''' <summary>
    ''' The getter returns the fill of the first not-contrasting increment on the slide, not the
    ''' pending style. It takes gradient stop 2 when stops exist and falls back to the solid fore
    ''' colour if reading the stops throws. With no such shape it ends without a return and yields
    ''' 0. The setter only changes the style for shapes drawn later.
    ''' </summary>
    Public Property FillColorRGB() As Integer
        Get
            For Each shp As Microsoft.Office.Interop.PowerPoint.Shape In _presentation.Slides.FindBySlideID(_slideID).Shapes
                If shp.Name.ToLower.Contains("ssi timeline shape") And shp.Name.ToLower.Contains("increment") And shp.Name.ToLower.Contains("not contrasting") Then
                    Try
                        If shp.Fill.GradientStops.Count > 0 Then
                            Return shp.Fill.GradientStops.Item(2).Color.RGB
                        Else
                            Return shp.Fill.ForeColor.RGB
                        End If
                    Catch ex As Exception
                        Return shp.Fill.ForeColor.RGB
                    End Try
                End If
            Next
        End Get
        Set(value As Integer)
            _timelineShapeStyles.FillColorRGB = value
        End Set
    End Property
    ''' <summary>
    ''' Returns the line colour of the first increment whose line weight is above 0, skipping shapes
    ''' drawn without an outline, and gives 0 when none has one. The setter updates both the pending
    ''' style and _outlineColor.
    ''' </summary>
    Public Property OutlineColorRGB() As Integer
        Get
            For Each shp As Microsoft.Office.Interop.PowerPoint.Shape In _presentation.Slides.FindBySlideID(_slideID).Shapes
                If shp.Name.ToLower.Contains("ssi timeline shape") And shp.Name.ToLower.Contains("increment") Then
                    If shp.Line.Weight > 0 Then
                        Return shp.Line.ForeColor.RGB
                    End If
                End If
            Next
        End Get
        Set(value As Integer)
            _timelineShapeStyles.OutlineColorRGB = value
            _outlineColor = value
        End Set
    End Property
    ''' <summary>
    ''' Reads the weight of the first outlined increment and gives 0 when none exists. The setter's
    ''' value in _outlineWeight is replaced when CreateTimeline recomputes it from the style, so the
    ''' style's ShapeOutlineWeight is what reaches new shapes.
    ''' </summary>
    Public Property OutlineWeight() As Double
        Get
            For Each shp As Microsoft.Office.Interop.PowerPoint.Shape In _presentation.Slides.FindBySlideID(_slideID).Shapes
                If shp.Name.ToLower.Contains("ssi timeline shape") And shp.Name.ToLower.Contains("increment") Then
                    If shp.Line.Weight > 0 Then
                        Return shp.Line.Weight
                    End If
                End If
            Next
        End Get
        Set(value As Double)
            _timelineShapeStyles.ShapeOutlineWeight = value
            _outlineWeight = value
        End Set
    End Property
    ''' <summary>
    ''' The getter takes the colour of the first gridline found. The setter only changes the field
    ''' FormatGridLine uses, so it affects gridlines drawn afterwards.
    ''' </summary>
    Public Property GridLineColorRGB() As Integer
        Get
            For Each shp As Microsoft.Office.Interop.PowerPoint.Shape In _presentation.Slides.FindBySlideID(_slideID).Shapes
                If shp.Name.ToLower.Contains("ssi timeline shape") And shp.Name.ToLower.Contains("gridline") Then
                    Return shp.Line.ForeColor.RGB
                End If
            Next
        End Get
        Set(value As Integer)
            _gridLineColor = value
        End Set
    End Property
    ''' <summary>
    ''' If reading the first increment's text colour throws, assigning to the property's own name
    ''' inside its getter sets the pending return value to 0. The loop then continues, so a later
    ''' increment that reads cleanly still supplies the result.
    ''' </summary>
    Public Property FontColorRGB() As Integer
        Get
            For Each shp As Microsoft.Office.Interop.PowerPoint.Shape In _presentation.Slides.FindBySlideID(_slideID).Shapes
                If shp.Name.ToLower.Contains("ssi timeline shape") And shp.Name.ToLower.Contains("increment") Then
                    Try
                        Return shp.TextFrame.TextRange.Font.Color.RGB
                    Catch ex As Exception
                        FontColorRGB = 0
                    End Try
                End If
            Next
        End Get
        Set(value As Integer)
            _timelineShapeStyles.FontColorRGB = value
        End Set
    End Property
    ''' <summary>
    ''' Uses the same scan as FontColorRGB. The value 12 is the return value left behind when
    ''' reading the size throws.
    ''' </summary>
    Public Property FontSize() As Double
        Get
            For Each shp As Microsoft.Office.Interop.PowerPoint.Shape In _presentation.Slides.FindBySlideID(_slideID).Shapes
                If shp.Name.ToLower.Contains("ssi timeline shape") And shp.Name.ToLower.Contains("increment") Then
                    Try
                        Return shp.TextFrame.TextRange.Font.Size
                    Catch ex As Exception
                        FontSize = 12
                    End Try
                End If
            Next
        End Get
        Set(value As Double)
            _timelineShapeStyles.FontSize = value
        End Set
    End Property
    ''' <summary>
    ''' True only when the first increment's font reports msoTrue; a false or mixed state gives
    ''' False. A read failure leaves False as the fallback return value while the scan continues.
    ''' </summary>
    Public Property FontBold() As Boolean
        Get
            For Each shp As Microsoft.Office.Interop.PowerPoint.Shape In _presentation.Slides.FindBySlideID(_slideID).Shapes
                If shp.Name.ToLower.Contains("ssi timeline shape") And shp.Name.ToLower.Contains("increment") Then
                    Try
                        If shp.TextFrame.TextRange.Font.Bold = Microsoft.Office.Core.MsoTriState.msoTrue Then
                            Return True
                        Else
                            Return False
                        End If
                    Catch ex As Exception
                        FontBold = False
                    End Try
                End If
            Next
        End Get
        Set(value As Boolean)
            _timelineShapeStyles.FontBold = value
        End Set
    End Property
    ''' <summary>
    ''' Same rule as FontBold, applied to italics.
    ''' </summary>
    Public Property FontItalic() As Boolean
        Get
            For Each shp As Microsoft.Office.Interop.PowerPoint.Shape In _presentation.Slides.FindBySlideID(_slideID).Shapes
                If shp.Name.ToLower.Contains("ssi timeline shape") And shp.Name.ToLower.Contains("increment") Then
                    Try
                        If shp.TextFrame.TextRange.Font.Italic = Microsoft.Office.Core.MsoTriState.msoTrue Then
                            Return True
                        Else
                            Return False
                        End If
                    Catch ex As Exception
                        FontItalic = False
                    End Try
                End If
            Next
        End Get
        Set(value As Boolean)
            _timelineShapeStyles.FontItalic = value
        End Set
    End Property
    ''' <summary>
    ''' Same rule as FontBold, applied to underlining.
    ''' </summary>
    Public Property FontUnderline() As Boolean
        Get
            For Each shp As Microsoft.Office.Interop.PowerPoint.Shape In _presentation.Slides.FindBySlideID(_slideID).Shapes
                If shp.Name.ToLower.Contains("ssi timeline shape") And shp.Name.ToLower.Contains("increment") Then
                    Try
                        If shp.TextFrame.TextRange.Font.Underline = Microsoft.Office.Core.MsoTriState.msoTrue Then
                            Return True
                        Else
                            Return False
                        End If
                    Catch ex As Exception
                        FontUnderline = False
                    End Try
                End If
            Next
        End Get
        Set(value As Boolean)
            _timelineShapeStyles.FontUnderline = value
        End Set
    End Property
    ''' <summary>
    ''' Decided by the first increment alone, from its 3-D visibility. The setter feeds TopBevel,
    ''' which on the next draw also sends increments to the back and shifts the outer gridlines
    ''' left.
    ''' </summary>
    Public Property HasBevel() As Boolean
        Get
            For Each shp As Microsoft.Office.Interop.PowerPoint.Shape In _presentation.Slides.FindBySlideID(_slideID).Shapes
                If shp.Name.ToLower.Contains("ssi timeline shape") And shp.Name.ToLower.Contains("increment") Then
                    If shp.ThreeD.Visible Then
                        Return True
                    Else
                        Return False
                    End If
                End If
            Next
        End Get
        Set(value As Boolean)
            _timelineShapeStyles.TopBevel = value
        End Set
    End Property
    ''' <summary>
    ''' Decided by the first increment's shadow visibility. The setter feeds Shadow, which brings
    ''' each new increment to the front in FormatIncrementShape.
    ''' </summary>
    Public Property HasShadow() As Boolean
        Get
            For Each shp As Microsoft.Office.Interop.PowerPoint.Shape In _presentation.Slides.FindBySlideID(_slideID).Shapes
                If shp.Name.ToLower.Contains("ssi timeline shape") And shp.Name.ToLower.Contains("increment") Then
                    If shp.Shadow.Visible Then
                        Return True
                    Else
                        Return False
                    End If
                End If
            Next
        End Get
        Set(value As Boolean)
            _timelineShapeStyles.Shadow = value
        End Set
    End Property
    ''' <summary>
    ''' True when the first increment has a line weight above 0. In the pending style, HasOutline
    ''' decides whether CreateTimeline draws with the style weight or with 0.
    ''' </summary>
    Public Property HasOutline() As Boolean
        Get
            For Each shp As Microsoft.Office.Interop.PowerPoint.Shape In _presentation.Slides.FindBySlideID(_slideID).Shapes
                If shp.Name.ToLower.Contains("ssi timeline shape") And shp.Name.ToLower.Contains("increment") Then
                    If shp.Line.Weight > 0 Then
                        Return True
                    Else
                        Return False
                    End If
                End If
            Next
        End Get
        Set(value As Boolean)
            _timelineShapeStyles.HasOutline = value
        End Set
    End Property
    ''' <summary>
    ''' True when the first increment has any gradient stops; a failure reading the stops counts as
    ''' no gradient.
    ''' </summary>
    Public Property HasGradient() As Boolean
        Get
            For Each shp As Microsoft.Office.Interop.PowerPoint.Shape In _presentation.Slides.FindBySlideID(_slideID).Shapes
                If shp.Name.ToLower.Contains("ssi timeline shape") And shp.Name.ToLower.Contains("increment") Then
                    Try
                        If shp.Fill.GradientStops.Count > 0 Then
                            Return True
                        Else
                            Return False
                        End If
                    Catch ex As Exception
                        Return False
                    End Try
                End If
            Next
        End Get
        Set(value As Boolean)
            _timelineShapeStyles.HasGradient = value
        End Set
    End Property
    ''' <summary>
    ''' Returns the end of the increment that holds the stored finish, at minute 59, not the stored
    ''' value. A Quarterly finish of 5/10/2012 reports 6/30/2012 23:59, and an Hourly 3/4/2012 14:20
    ''' reports 14:59. Matching is case-sensitive, and a format with no branch, such as "Monthly
    ''' &amp; Weekly", falls off the end and returns the default Date.
    ''' </summary>
    Public Property Finish() As Date
        Get
            Select Case _timelineFormat
                Case "Yearly"
                    ' Each end date is assembled as M/d/yyyy text and parsed with the invariant
                    ' culture, so the result does not depend on the user's regional date order.
                    Return DateTime.ParseExact("12/31/" & _finish.Year & " 23:59", "M/d/yyyy HH:mm", _
                                                                  CultureInfo.InvariantCulture)
                Case "Quarterly"
                    Select Case GetQuarter(_finish.Month)
                        Case 1
                            Return DateTime.ParseExact("3/31/" & _finish.Year & " 23:59", "M/d/yyyy HH:mm", _
                                                                      CultureInfo.InvariantCulture)
                        Case 2
                            Return DateTime.ParseExact("6/30/" & _finish.Year & " 23:59", "M/d/yyyy HH:mm", _
                                                                      CultureInfo.InvariantCulture)
                        Case 3
                            Return DateTime.ParseExact("9/30/" & _finish.Year & " 23:59", "M/d/yyyy HH:mm", _
                                                                      CultureInfo.InvariantCulture)
                        Case 4
                            Return DateTime.ParseExact("12/31/" & _finish.Year & " 23:59", "M/d/yyyy HH:mm", _
                                                                      CultureInfo.InvariantCulture)
                    End Select
                Case "Quarterly & Monthly", "Monthly"
                    Select Case _finish.Month
                        Case 1, 3, 5, 7, 8, 10, 12
                            Return DateTime.ParseExact(_finish.Month & "/31/" & _finish.Year & " 23:59", "M/d/yyyy HH:mm", _
                                                                      CultureInfo.InvariantCulture)
                        Case 4, 6, 9, 11
                            Return DateTime.ParseExact(_finish.Month & "/30/" & _finish.Year & " 23:59", "M/d/yyyy HH:mm", _
                                                                      CultureInfo.InvariantCulture)
                        Case 2
                            ' Every year divisible by 4 gets a 29-day February here.
                            If _finish.Year Mod 4 = 0 Then
                                Return DateTime.ParseExact(_finish.Month & "/29/" & _finish.Year & " 23:59", "M/d/yyyy HH:mm", _
                                                                                      CultureInfo.InvariantCulture)
                            Else
                                Return DateTime.ParseExact(_finish.Month & "/28/" & _finish.Year & " 23:59", "M/d/yyyy HH:mm", _
                                                                                      CultureInfo.InvariantCulture)
                            End If
                    End Select
                Case "Monthly & Daily", "Daily"
                    Return DateTime.ParseExact(_finish.Month & "/" & _finish.Day & "/" & _finish.Year & " 23:59", "M/d/yyyy HH:mm", _
                                                          CultureInfo.InvariantCulture)
                Case "Daily & Hourly", "Hourly"
                    Dim formatstring As String
                    ' ParseExact with "HH" demands two hour digits. Concatenating the hour writes
                    ' single-digit hours without a leading zero, so those switch to "H".
                    If _finish.Hour < 10 Then
                        formatstring = "M/d/yyyy H:mm"
                    Else
                        formatstring = "M/d/yyyy HH:mm"
                    End If
                    Return DateTime.ParseExact(_finish.Month & "/" & _finish.Day & "/" & _finish.Year & " " & _finish.Hour & ":59", formatstring, _
                                                          CultureInfo.InvariantCulture)
            End Select
        End Get
        Set(value As Date)
            ' The raw value is stored unchanged; rounding up to the increment end happens only
            ' when it is read.
            _finish = value
        End Set
    End Property
    ''' <summary>
    ''' The stored ID is a Long and is narrowed to Integer here.
    ''' </summary>
    Public ReadOnly Property SlideID() As Integer
        Get
            Return _slideID
        End Get
    End Property
    Public ReadOnly Property Presentation() As Microsoft.Office.Interop.PowerPoint.Presentation
        Get
            Return _presentation
        End Get
    End Property
    Public Property Start() As Date
        Get
            Return _start
        End Get
        Set(value As Date)
            _start = value
        End Set
    End Property
    Public Property TimelineFormat() As String
        Get
            Return _timelineFormat
        End Get
        Set(value As String)
            _timelineFormat = value
        End Set
    End Property
    Public Property NumberOfSmallestIncrements() As Integer
        Get
            Return _incrementNum
        End Get
        Set(value As Integer)
            _incrementNum = value
        End Set
    End Property
    ''' <summary>
    ''' Falls back to the global timeline default when the stored text is empty. Code inside the
    ''' class reads _quarterFormat directly, so only outside callers see the fallback.
    ''' AskToUpdateExistingTimelineTimescaleAndReturnNewTimeline is one such caller, and it passes
    ''' the default into the rebuilt timeline.
    ''' </summary>
    Public Property QuarterFormat() As String
        Get
            If _quarterFormat <> "" Then
                Return _quarterFormat
            Else
                Return Globals.PresentationPro.Defaults.TimelineDefaults.QuarterFormat
            End If
        End Get
        Set(value As String)
            _quarterFormat = value
        End Set
    End Property
    ''' <summary>
    ''' Same fallback rule as QuarterFormat, for month labels.
    ''' </summary>
    Public Property MonthFormat() As String
        Get
            If _monthFormat <> "" Then
                Return _monthFormat
            Else
                Return Globals.PresentationPro.Defaults.TimelineDefaults.MonthFormat
            End If
        End Get
        Set(value As String)
            _monthFormat = value
        End Set
    End Property
    ''' <summary>
    ''' Same fallback rule as QuarterFormat, for day labels.
    ''' </summary>
    Public Property DayFormat() As String
        Get
            If _dayFormat <> "" Then
                Return _dayFormat
            Else
                Return Globals.PresentationPro.Defaults.TimelineDefaults.DayFormat
            End If
        End Get
        Set(value As String)
            _dayFormat = value
        End Set
    End Property
    ''' <summary>
    ''' Same fallback rule as QuarterFormat, for hour labels.
    ''' </summary>
    Public Property HourFormat() As String
        Get
            If _hourFormat <> "" Then
                Return _hourFormat
            Else
                Return Globals.PresentationPro.Defaults.TimelineDefaults.HourFormat
            End If
        End Get
        Set(value As String)
            _hourFormat = value
        End Set
    End Property
    ''' <summary>
    ''' Rounded to four decimals on read, as LoadTimelineObject also rounds.
    ''' TimelineMovedOrChangedTimescale therefore compares drawn and reloaded margins without tiny
    ''' floating-point differences.
    ''' </summary>
    Public Property LeftMargin() As Double
        Get
            Return Math.Round(_leftMargin, 4)
        End Get
        Set(value As Double)
            _leftMargin = value
        End Set
    End Property
    ''' <summary>
    ''' Rounded like LeftMargin. LoadTimelineObject recovers this value by undoing the outline
    ''' widening of the last increment.
    ''' </summary>
    Public Property RightMargin() As Double
        Get
            Return Math.Round(_rightMargin, 4)
        End Get
        Set(value As Double)
            _rightMargin = value
        End Set
    End Property
    ''' <summary>
    ''' Top of the first row in slide points, whichever row that is.
    ''' </summary>
    Public Property TopMargin() As Double
        Get
            Return _topMargin
        End Get
        Set(value As Double)
            _topMargin = value
        End Set
    End Property
    Public Property IncrementHeight() As Double
        Get
            Return _incrementHeight
        End Get
        Set(value As Double)
            _incrementHeight = value
        End Set
    End Property
    ''' <summary>
    ''' Adds a year row above the others for every format except "Yearly", which already is a year
    ''' row.
    ''' </summary>
    Public Property HasYearLabels() As Boolean
        Get
            Return _yearLabels
        End Get
        Set(value As Boolean)
            _yearLabels = value
        End Set
    End Property
    ''' <summary>
    ''' When on, CreateTimelineIncrements flips the contrast flag after each upper row, so shading
    ''' alternates row by row.
    ''' </summary>
    Public Property HasContrastingShades() As Boolean
        Get
            Return _contrastingShades
        End Get
        Set(value As Boolean)
            _contrastingShades = value
        End Set
    End Property
    Public Property HasVerticalGrid() As Boolean
        Get
            Return _verticalGrid
        End Get
        Set(value As Boolean)
            _verticalGrid = value
        End Set
    End Property
    ''' <summary>
    ''' Returns the absolute end point in points. Callers divide by 72 to pass inches back into the
    ''' constructor's text argument.
    ''' </summary>
    Public Property VerticalGridHeight() As Double
        Get
            Return _gridHeight
        End Get
        Set(value As Double)
            _gridHeight = value
        End Set
    End Property
    Public Property GLFrequency() As GridlineFrequency
        Get
            Return _gridlineFrequency
        End Get
        Set(value As GridlineFrequency)
            _gridlineFrequency = value
        End Set
    End Property
    ''' <summary>
    ''' Total height of all rows, using the same row count as TimescaleShapesBottomLocation but
    ''' without the top margin. Matching is case-sensitive and an unmatched format gives 0.
    ''' "Quarterly" with year labels and 18-point rows gives 36.
    ''' </summary>
    Public ReadOnly Property TimescaleHeight() As Double
        Get
            Dim Height As Double = 0
            Select Case _timelineFormat
                Case "Yearly"
                    Height = _incrementHeight
                Case "Quarterly", "Monthly", "Daily", "Hourly"
                    If _yearLabels Then
                        Height = IncrementHeight * 2
                    Else
                        Height = IncrementHeight
                    End If
                Case "Quarterly & Monthly", "Monthly & Daily", "Daily & Hourly"
                    If _yearLabels Then
                        Height = IncrementHeight * 3
                    Else
                        Height = IncrementHeight * 2
                    End If
            End Select
            Return Height
        End Get
    End Property
    ''' <summary>
    ''' The x coordinate where the usable width ends.
    ''' </summary>
    Public ReadOnly Property TimelineRight() As Double
        Get
            Return Presentation.PageSetup.SlideWidth - RightMargin
        End Get
    End Property
    ''' <summary>
    ''' gridHeight is text: one of three page-height options, or a number of inches when an existing
    ''' timeline is reloaded or rebuilt. Shape styles default from the legend settings when none are
    ''' given.
    ''' </summary>
    Public Sub New(ByVal start As Date, ByVal finish As Date, ByVal leftMargin As Double, ByVal rightMargin As Double, ByVal topMargin As Double, ByVal incrementHeight As Double, ByVal yearLabels As Boolean, _
                       ByVal timelineFormat As String, ByVal contrastingShades As Boolean, ByVal quarterFormat As String, ByVal monthFormat As String, ByVal dayFormat As String, ByVal hourFormat As String, ByVal verticalGrid As Boolean, _
                       ByVal gridHeight As String, ByVal gridFrequency As GridlineFrequency, ByVal gridLineColorRGB As Integer, Optional TimelineShapeStyles As ShapeStyles = Nothing)

        ' Taken from whatever is active now. CreateTimeline replaces both values with the
        ' presentation and slide it is handed.
        Me._presentation = PPTUtilities.GetActivePpt()
        Me._slideID = PPTUtilities.GetActiveSlideID()
        Me._start = start
        Me._finish = finish
        Me._leftMargin = leftMargin
        Me._rightMargin = rightMargin
        Me._topMargin = topMargin
        Me._incrementHeight = incrementHeight
        Me._yearLabels = yearLabels
        ' Must be set before ConvertStartToBeginningOfIncrement and GetTimelineIncrementNumber run
        ' below, because both branch on it.
        Me._timelineFormat = timelineFormat
        Me._contrastingShades = contrastingShades
        Me._quarterFormat = quarterFormat
        Me._monthFormat = monthFormat
        Me._dayFormat = dayFormat
        Me._hourFormat = hourFormat
        Me._verticalGrid = verticalGrid
        Me._gridlineFrequency = gridFrequency
        Me._gridLineColor = gridLineColorRGB
        If TimelineShapeStyles Is Nothing Then
            Me._timelineShapeStyles = Timeline.GetDefaultTimelineShapeStyles
        Else
            Me._timelineShapeStyles = TimelineShapeStyles
        End If
        ' The start is snapped before counting because GetTimelineIncrementNumber reads _start.
        ' The finish is stored as given and rounded up only when read through Finish.
        Me._start = ConvertStartToBeginningOfIncrement(Me._start)
        ' Example: Monthly from 5/23/2012 to 8/15/2012 snaps the start to 5/1/2012. DateDiff then
        ' gives 3 months, and the added one yields 4 increments.
        Me._incrementNum = GetTimelineIncrementNumber()

        ' Each page option sets the absolute y where gridlines stop, at 72 points per inch, plus a
        ' legend height offset from it. On a 540-point slide, "Page height minus 1 inch" gives 468
        ' and 504.
        Select Case gridHeight
            Case "Page height"
                _gridHeight = _presentation.PageSetup.SlideHeight
                _suggestedLegendHeight = _gridHeight + 5

            Case "Page height minus 1 inch"
                _gridHeight = _presentation.PageSetup.SlideHeight - 72
                _suggestedLegendHeight = _gridHeight + 36

            Case "Page height minus 1/2 inch"
                _gridHeight = _presentation.PageSetup.SlideHeight - 36
                _suggestedLegendHeight = _gridHeight + 11
            Case Else
                'gridheight is a string value in inches
                'this happens when editing an existing timeline
                If IsNumeric(gridHeight) Then
                    ' A reloaded 6.5 inches becomes 468 points, which on a 540-point slide equals
                    ' the minus-one-inch option and so gets the same +36 offset. Any other size
                    ' puts the legend 36 points above the grid end. Text that is not numeric
                    ' leaves the grid end at 0.
                    _gridHeight = CDbl(gridHeight) * 72
                    If _gridHeight >= _presentation.PageSetup.SlideHeight Then
                        _suggestedLegendHeight = _gridHeight + 5
                    ElseIf _gridHeight = _presentation.PageSetup.SlideHeight - 72 Then
                        _suggestedLegendHeight = _gridHeight + 36
                    ElseIf _gridHeight = _presentation.PageSetup.SlideHeight - 36 Then
                        _suggestedLegendHeight = _gridHeight + 11
                    Else
                        _suggestedLegendHeight = _gridHeight - 36
                    End If
                End If

        End Select

    End Sub
    ''' <summary>
    ''' Each branch rebuilds the date from _start's parts, which equal startDt at the constructor's
    ''' only call. Quarterly maps 8/14/2012 to 7/1/2012, and daily formats drop the time to
    ''' midnight. Hourly formats keep hour and minute and drop seconds. Weekly formats and unknown
    ''' text return the date unchanged.
    ''' </summary>
    Private Function ConvertStartToBeginningOfIncrement(ByVal startDt As Date) As Date
        'the purpose of this subrutine is to make sure the first increments of all the lines (increment levels) line up. 
        'For instance, this rutine changes a timeline that starts 5/23/2012, monthly, to 5/1/2012 in order to make the increments line up.
        Select Case _timelineFormat
            Case "Yearly"
                startDt = DateTime.ParseExact("01/01/" & _start.Year, "MM/dd/yyyy", CultureInfo.InvariantCulture)
            Case "Quarterly"
                Select Case startDt.Month
                    Case 1 To 3
                        startDt = DateTime.ParseExact("01/01/" & _start.Year, "MM/dd/yyyy", CultureInfo.InvariantCulture)
                    Case 4 To 6
                        startDt = DateTime.ParseExact("04/01/" & _start.Year, "MM/dd/yyyy", CultureInfo.InvariantCulture)
                    Case 7 To 9
                        startDt = DateTime.ParseExact("07/01/" & _start.Year, "MM/dd/yyyy", CultureInfo.InvariantCulture)
                    Case 10 To 12
                        startDt = DateTime.ParseExact("10/01/" & _start.Year, "MM/dd/yyyy", CultureInfo.InvariantCulture)
                End Select
            Case "Quarterly & Monthly", "Monthly"
                startDt = DateTime.ParseExact(_start.Month & "/01/" & _start.Year, "M/dd/yyyy", CultureInfo.InvariantCulture)
            Case "Monthly & Weekly"
            Case "Weekly"
            Case "Monthly & Daily", "Daily"
                startDt = DateTime.ParseExact(_start.Month & "/" & _start.Day & "/" & _start.Year & " 0:00", "M/d/yyyy H:mm", CultureInfo.InvariantCulture)
            Case "Daily & Hourly", "Hourly"
                ' The pattern requires two minute digits, so minutes under 10 are padded. The hour
                ' may have one or two digits because "H" accepts both.
                Dim mins As String
                If _start.Minute < 10 Then
                    mins = "0" & _start.Minute
                Else
                    mins = _start.Minute
                End If
                startDt = DateTime.ParseExact(_start.Month & "/" & _start.Day & "/" & _start.Year & " " & _start.Hour & ":" & mins, "M/d/yyyy H:mm", CultureInfo.InvariantCulture)

        End Select

        Return startDt
    End Function
    ''' <summary>
    ''' Counts the interval boundaries between start and finish with DateDiff and adds one, so a
    ''' start and finish in the same month give 1 increment. Unrecognized format text yields 10. The
    ''' returned Object is stored as an Integer by the constructor.
    ''' </summary>
    Private Function GetTimelineIncrementNumber()
        Dim incrementNumber As Integer
        Select Case _timelineFormat
            Case "Yearly"
                incrementNumber = DateDiff(DateInterval.Year, _start, _finish)
            Case "Quarterly"
                incrementNumber = DateDiff(DateInterval.Quarter, _start, _finish)
            Case "Quarterly & Monthly"
                incrementNumber = DateDiff(DateInterval.Month, _start, _finish)
            Case "Monthly"
                incrementNumber = DateDiff(DateInterval.Month, _start, _finish)
            Case "Monthly & Weekly"
                incrementNumber = DateDiff(DateInterval.WeekOfYear, _start, _finish)
            Case "Weekly"
                incrementNumber = DateDiff(DateInterval.WeekOfYear, _start, _finish)
            Case "Monthly & Daily"
                'might be faulty- what about leap year?
                incrementNumber = DateDiff(DateInterval.Day, _start, _finish)
            Case "Daily"
                incrementNumber = DateDiff(DateInterval.Day, _start, _finish)
            Case "Daily & Hourly"
                'might be faulty- what about leap year?
                incrementNumber = DateDiff(DateInterval.Hour, _start, _finish)
            Case "Hourly"
                incrementNumber = DateDiff(DateInterval.Hour, _start, _finish)
            Case Else
                incrementNumber = 9
        End Select
        Return incrementNumber + 1
    End Function
    ''' <summary>
    ''' Draws the timeline on the given slide, and the order matters. Rows and gridlines come first.
    ''' SetGridlineFrequency then finds them by name and deletes surplus gridlines.
    ''' NumberIncrementsFromStartOrEnd runs last, so sequence numbers replace the date labels
    ''' already written.
    ''' </summary>
    Public Sub CreateTimeline(ByVal Pres As Microsoft.Office.Interop.PowerPoint.Presentation, ByVal slideID As Integer)
        Me._presentation = Pres
        Me._slideID = slideID
        'need to set the outline weight at 0 since the lines will be overlapping
        If _timelineShapeStyles.HasOutline Then
            ' The chosen weight both widens each increment in CreateTimelineIncrements and decides
            ' whether gridlines sit on the edge or 1 point to its left.
            _outlineWeight = _timelineShapeStyles.ShapeOutlineWeight
        Else
            _outlineWeight = 0
        End If
        Select Case _timelineFormat
            Case "Yearly"
                CreateTimelineIncrements(DateInterval.Year)
            Case "Quarterly"
                CreateTimelineIncrements(DateInterval.Quarter)
            Case "Quarterly & Monthly"
                CreateTimelineIncrements(DateInterval.Month)
            Case "Monthly"
                CreateTimelineIncrements(DateInterval.Month)
            Case "Monthly & Weekly"
                CreateTimelineIncrements(DateInterval.WeekOfYear)
            Case "Weekly"
                CreateTimelineIncrements(DateInterval.WeekOfYear)
            Case "Monthly & Daily"
                CreateTimelineIncrements(DateInterval.Day)
            Case "Daily"
                CreateTimelineIncrements(DateInterval.Day)
            Case "Daily & Hourly"
                CreateTimelineIncrements(DateInterval.Hour)
            Case "Hourly"
                CreateTimelineIncrements(DateInterval.Hour)
        End Select
        SetGridlineFrequency()
        NumberIncrementsFromStartOrEnd()
    End Sub
    ''' <summary>
    ''' Each label format is checked on its own. A format containing "From" replaces that row's
    ''' labels with sequence numbers, counting left to right when it also contains "start" and right
    ''' to left otherwise. Both checks are case-sensitive, and year rows are never renumbered.
    ''' </summary>
    Private Sub NumberIncrementsFromStartOrEnd()
        If _quarterFormat.Contains("From") Then
            If _quarterFormat.Contains("start") Then
                NumberTimelineIncrementsFromStartOrEnd(DateInterval.Quarter, True)

            Else
                NumberTimelineIncrementsFromStartOrEnd(DateInterval.Quarter, False)

            End If

        End If

        If _monthFormat.Contains("From") Then
            If _monthFormat.Contains("start") Then
                NumberTimelineIncrementsFromStartOrEnd(DateInterval.Month, True)

            Else
                NumberTimelineIncrementsFromStartOrEnd(DateInterval.Month, False)

            End If

        End If

        If _dayFormat.Contains("From") Then
            If _dayFormat.Contains("start") Then
                NumberTimelineIncrementsFromStartOrEnd(DateInterval.Day, True)

            Else
                NumberTimelineIncrementsFromStartOrEnd(DateInterval.Day, False)

            End If

        End If

        If _hourFormat.Contains("From") Then
            If _hourFormat.Contains("start") Then
                NumberTimelineIncrementsFromStartOrEnd(DateInterval.Hour, True)

            Else
                NumberTimelineIncrementsFromStartOrEnd(DateInterval.Hour, False)

            End If

        End If


    End Sub
    ''' <summary>
    ''' Works out _contrastAdj once, from the first non-null shape, without changing that shape. A
    ''' negative brightness gives 0, exactly 0 gives 0.35, and anything else gives brightness minus
    ''' 0.4, so 0.6 becomes 0.2. Errors reading the colour are swallowed and leave -1 in place. The
    ''' null check covers calls made before AddHigherIncrements has drawn anything.
    ''' </summary>
    Private Sub SetContrastingColor(ByVal incrementShape As Microsoft.Office.Interop.PowerPoint.Shape)
        If Not incrementShape Is Nothing Then
            Try
                If _contrastAdj = -1 Then
                    Select Case incrementShape.Fill.ForeColor.Brightness
                        Case Is < 0
                            _contrastAdj = 0
                        Case 0
                            _contrastAdj = 0.35
                        Case Is < 1, Is >= 0
                            _contrastAdj = incrementShape.Fill.ForeColor.Brightness - 0.4
                    End Select
                End If
            Catch ex As Exception

            End Try
        End If
    End Sub
    ''' <summary>
    ''' Uses the same one-time derivation as SetContrastingColor, then applies _contrastAdj to this
    ''' shape's fill brightness. On a freshly loaded Timeline, the first contrasting shape passed in
    ''' decides the adjustment for all later ones. If the derivation throws, -1 is what gets
    ''' applied.
    ''' </summary>
    Public Sub SetShapeToContrastingColor(ByVal shp As Microsoft.Office.Interop.PowerPoint.Shape)
        Try
            If _contrastAdj = -1 Then
                Select Case shp.Fill.ForeColor.Brightness
                    Case Is < 0
                        _contrastAdj = 0
                    Case 0
                        _contrastAdj = 0.35
                    Case Is < 1, Is >= 0
                        _contrastAdj = shp.Fill.ForeColor.Brightness - 0.4
                End Select
            End If
        Catch ex As Exception

        End Try

        shp.Fill.ForeColor.Brightness = _contrastAdj
    End Sub
    ''' <summary>
    ''' Builds the comma-separated name the rest of the class parses. For increments the fields are
    ''' the marker with shape Id, type, contrast state, interval name (Year, Quarter, Month, Day,
    ''' Hour), label format and date text. After Split, index 3 is the interval and index 5 the
    ''' date. Other shapes get only marker, Id and type; the Id keeps names distinct for name
    ''' lookups such as Shapes.Range.
    ''' </summary>
    Private Sub SetTimelineShapeName(ByVal shp As Microsoft.Office.Interop.PowerPoint.Shape, ByVal type As String, Optional ByVal contrasting As String = "not contrasting", _
                                  Optional ByVal increment As DateInterval = DateInterval.Month, Optional ByVal dt As String = "")
        'This subrutine sets the ALT title of a timeline shape so that when a shape is later selected by the user, 
        'The software can identify the shape as a timeline shape and what exactly do to with it (i.e. move it, send to back, etc.)
        'The following schema  will help define and identify each type timeline shape

        'ALT Title Schema:
        'first section: Objects is a timeline shape: "SSI Timeline Shape"
        'second section: Shape type: "Increment", "Quarter", "Timescale Shape", "legend"
        'third section if gradient: "Contrasting" or "not contrasting"
        'fourth section- For quarterly/Monthly, Monthly/daily and daily/hourly time line formats, etc.
        ' the shape type of the 1st increment level (e. g. "Quarterly", "Monthly", "Daily", or "Hourly" intervals)
        'fourth section - shape type of increment level this shape is in ("Yearly", "Quarterly", "Monthly", "Daily", "Hourly")
        'fifth section - the date of the increment
        Dim inc As String

        If LCase(type) = "increment" Then
            Select Case increment
                Case DateInterval.Year
                    inc = "yyyy"
                Case DateInterval.Quarter
                    inc = Me._quarterFormat
                Case DateInterval.Month
                    inc = Me._monthFormat
                Case DateInterval.Day
                    inc = Me._dayFormat
                Case DateInterval.Hour
                    inc = Me._hourFormat
                Case Else
                    inc = "0"

            End Select
            ' The date and format are plain fields between commas. LoadTimelineObject's fixed
            ' indexes assume the label format itself contains no comma.
            shp.Name = "SSI Timeline Shape - " & shp.Id & "," & type & "," & contrasting & "," & increment.ToString & "," & inc & "," & dt
        Else
            shp.Name = "SSI Timeline Shape - " & shp.Id & "," & type
        End If


    End Sub
    ''' <summary>
    ''' Places rows from the top margin downward: the year row first when year labels are on (never
    ''' for Yearly), then a combined format's middle row, then the lowest row. Each row sits one
    ''' increment height below the previous one. The contrast flag becomes True only after an upper
    ''' row exists, by which time SetContrastingColor has set _contrastAdj.
    ''' </summary>
    Private Sub CreateTimelineIncrements(ByVal lowestIncrementDuration As DateInterval)
        '**************************************************************************
        'Subrutine: CreateTimelineIncrements
        'Parameters - DateInterval - type of time (interval) of increments (i. e. monthly- months would increment by every month, quarters by quarters, etc.)
        'Returns - nothing
        'Description - This subrutine creates all the increments and timescale of the timeline by calling other subrutines and giving them values.
        '               The subrutine starts from the bottom of the timline (lowest increment) and works its way up
        '***************************************************************************
        Dim incWidth As Double
        Dim remainingSlideWidth As Double
        Dim remainingSlideHeight As Double
        Dim rowLeft As Double
        Dim tempDate As Date
        Dim tempShape As Microsoft.Office.Interop.PowerPoint.Shape
        Dim contrast As Boolean = False
        remainingSlideWidth = _presentation.PageSetup.SlideWidth - (_leftMargin + _rightMargin)
        remainingSlideHeight = _topMargin
        rowLeft = _leftMargin
        tempDate = _start
        If Me._incrementNum > 1 Then
            ' Each width is enlarged by outlineWeight / n, so n rectangles cover the usable width
            ' plus one outline. With a 720-point slide, 36-point margins, 12 months and a 1.5
            ' outline, each is 648 / 12 + 1.5 / 12 = 54.125, spanning 649.5 points.
            incWidth = remainingSlideWidth / (Me._incrementNum) + (_outlineWeight / Me._incrementNum)
        Else
            incWidth = remainingSlideWidth / (Me._incrementNum)
        End If

        If _yearLabels And _timelineFormat <> "Yearly" Then
            ' Upper rows receive the lowest increment width, so each upper shape is a whole
            ' multiple of it and lines up with the row below.
            AddHigherIncrements(lowestIncrementDuration, incWidth, DateInterval.Year, remainingSlideHeight, contrast)
            remainingSlideHeight = remainingSlideHeight + _incrementHeight
            If _contrastingShades Then contrast = Not contrast
        End If

        Select Case _timelineFormat
            Case "Quarterly & Monthly"
                AddHigherIncrements(lowestIncrementDuration, incWidth, DateInterval.Quarter, remainingSlideHeight, contrast)
                remainingSlideHeight = remainingSlideHeight + _incrementHeight
                If _contrastingShades Then contrast = Not contrast
            Case "Monthly & Weekly"
                AddHigherIncrements(lowestIncrementDuration, incWidth, DateInterval.Month, remainingSlideHeight, contrast)
                remainingSlideHeight = remainingSlideHeight + _incrementHeight
                If _contrastingShades Then contrast = Not contrast
            Case "Monthly & Daily"
                AddHigherIncrements(lowestIncrementDuration, incWidth, DateInterval.Month, remainingSlideHeight, contrast)
                remainingSlideHeight = remainingSlideHeight + _incrementHeight
                If _contrastingShades Then contrast = Not contrast
            Case "Daily & Hourly"
                AddHigherIncrements(lowestIncrementDuration, incWidth, DateInterval.Day, remainingSlideHeight, contrast)
                remainingSlideHeight = remainingSlideHeight + _incrementHeight
                If _contrastingShades Then contrast = Not contrast
        End Select
        ' Reset because FormatIncrementShape advances the left position by reference for every
        ' shape drawn.
        rowLeft = _leftMargin
        For counter As Integer = 1 To Me._incrementNum
            ' Each lowest-row rectangle starts where the previous one ended, at the height reached
            ' after the upper rows.
            tempShape = _presentation.Slides.FindBySlideID(_slideID).Shapes.AddShape(MsoAutoShapeType.msoShapeRectangle, rowLeft, remainingSlideHeight, incWidth, _incrementHeight)
            FormatIncrementShape(tempShape, lowestIncrementDuration, tempDate, contrast, rowLeft)

            'move date to next increment
            tempDate = DateAdd(lowestIncrementDuration, 1, tempDate)

            'check if vertical grid is being used
            If _verticalGrid Then
                'add gridline
                If _outlineWeight > 0 Then
                    ' The left position was already advanced by FormatIncrementShape, so each
                    ' gridline sits on the right edge of the increment just drawn. It runs from
                    ' the bottom of the lowest row to _gridHeight.
                    tempShape = _presentation.Slides.FindBySlideID(_slideID).Shapes.AddLine(rowLeft, remainingSlideHeight + _incrementHeight, rowLeft, _gridHeight)
                    FormatGridLine(tempShape)
                Else
                    ' Without an outline the line is drawn 1 point left of the edge.
                    ' IsGridlineMatchedUpWithIncrement's tolerance still pairs it with the
                    ' neighbouring increment.
                    tempShape = _presentation.Slides.FindBySlideID(_slideID).Shapes.AddLine(rowLeft - 1, remainingSlideHeight + _incrementHeight, rowLeft - 1, _gridHeight)
                    FormatGridLine(tempShape)
                End If
                ' With a top bevel, the final right-edge line moves a further 0.25 points left.
                If counter = _incrementNum And _timelineShapeStyles.TopBevel Then
                    tempShape.Left = tempShape.Left - 0.25
                End If
            End If


        Next
        'add one more gridline to make the rightside of the timeline pop
        If _verticalGrid Then
            ' The loop puts lines only on right edges, so this adds the one at the left margin,
            ' 0.5 points further left when bevelled. Sorted by Left, it becomes the first
            ' gridline, which the removal helpers always keep.
            If _timelineShapeStyles.TopBevel Then
                rowLeft = _leftMargin - 0.5
            Else
                rowLeft = _leftMargin
            End If
            tempShape = _presentation.Slides.FindBySlideID(_slideID).Shapes.AddLine(rowLeft, remainingSlideHeight + _incrementHeight, rowLeft, _gridHeight)
            FormatGridLine(tempShape)
        End If
    End Sub
    ''' <summary>
    ''' Draws one upper row by walking the lowest increments and merging neighbours whose date part
    ''' at the upper interval matches. On pass k it compares the part of start + k increments with
    ''' the open group's part. A mismatch closes the group with a shape as wide as its increments,
    ''' and the last pass closes whatever is open. Quarterly &amp; Monthly from 2/1/2012 over five
    ''' months gives a two-month Q1 shape and a three-month Q2 shape.
    ''' </summary>
    Private Sub AddHigherIncrements(ByVal lowestIncrementDuration As DateInterval, ByVal incrementWidth As Double, ByVal higherIncrement As DateInterval, ByVal top As Double, ByVal contrast As Boolean)
        Dim lastIncrementDate As Integer
        Dim shapeIncrementDate As Integer
        Dim tempWidth As Double
        Dim tempDate As Date
        Dim tempLeft As Double
        Dim tempShape As Microsoft.Office.Interop.PowerPoint.Shape = Nothing
        Dim counter As Integer
        Dim tempEndDate As Date

        tempWidth = incrementWidth
        tempDate = _start
        tempLeft = _leftMargin
        'get the date of the fist increment(in months, quarters, etc.)
        lastIncrementDate = GetDatePart(_start, higherIncrement)

        'get increment date (for months, quarters, etc.) of second increment (lowest increment)
        tempDate = DateAdd(lowestIncrementDuration, 1, tempDate)
        ' Looks one increment ahead, so the loop can tell whether increment k is the last member
        ' of its group.
        shapeIncrementDate = GetDatePart(tempDate, higherIncrement)
        For counter = 1 To _incrementNum
            'check if date matches that of previous date
            If shapeIncrementDate = lastIncrementDate Then
                'If a match, increase width of current shape to fit the next increment in
                If counter <> _incrementNum Then
                    tempWidth = tempWidth + incrementWidth
                Else
                    'this is the last shape in the timeline which should take up the remainder of the slide width
                    tempShape = _presentation.Slides.FindBySlideID(_slideID).Shapes.AddShape(MsoAutoShapeType.msoShapeRectangle, tempLeft, top, tempWidth, _incrementHeight)
                    ' The final shape is dated by the last lowest increment, one step back from
                    ' the look-ahead date.
                    FormatIncrementShape(tempShape, higherIncrement, DateAdd(lowestIncrementDuration, -1, tempDate), contrast, tempLeft)

                End If
            Else
                'else create a new shape 

                tempShape = _presentation.Slides.FindBySlideID(_slideID).Shapes.AddShape(MsoAutoShapeType.msoShapeRectangle, tempLeft, top, tempWidth, _incrementHeight)
                ' The closed group is dated by its last increment. For a year or quarter label any
                ' date inside the group gives the same text, and LoadTimelineObject reads these
                ' dates when finding the range.
                tempEndDate = DateAdd(lowestIncrementDuration, -1, tempDate)

                'the beginning date of the next shape = the ending date of the previous shape
                'give a temp date to the next unfinished shape so that the value can be used as a way to identify and name the shape

                'this is for when we need to match up contrasting shade of higher incrment shapes to lower increment shapes
                FormatIncrementShape(tempShape, higherIncrement, tempEndDate, contrast, tempLeft)
                ' The next group starts with the mismatching increment, one width wide.
                lastIncrementDate = shapeIncrementDate
                tempWidth = incrementWidth
            End If
            'go to the next lowest increment shape (i. e. next week, next day, etc.)
            tempDate = DateAdd(lowestIncrementDuration, 1, tempDate)
            shapeIncrementDate = GetDatePart(tempDate, higherIncrement)
            ' Called after every pass, but only the first successful call changes _contrastAdj.
            ' The shape is Nothing until the first group has closed.
            If _contrastingShades Then SetContrastingColor(tempShape)
        Next

    End Sub
    ''' <summary>
    ''' Sets the label, applies the pending style, adjusts z-order, names the shape, and darkens it
    ''' when the row is contrasting. It then advances the caller's left position by the shape's real
    ''' width, which is how both row builders step along. With bevel and shadow both on, the shape
    ''' ends in front because the shadow step runs last.
    ''' </summary>
    Private Sub FormatIncrementShape(ByVal incShape As Microsoft.Office.Interop.PowerPoint.Shape, ByVal incDuration As DateInterval, ByVal dt As Date, ByVal contrast As Boolean, ByRef tempLeft As Double)
        'set an ALT-title to the current shape
        'first section: ID shape as a timeline shape (contrasting or not contrasting)
        'second section: increment type of shape
        'third section: the date of the increment
        incShape.TextFrame.TextRange.Text = GetTimelineIncrementString(incDuration, dt)
        ' The style goes on before the contrasting brightness, so the brightness is applied on top
        ' of the style's fill.
        _timelineShapeStyles.SetShapeStyles(incShape)

        If _timelineShapeStyles.TopBevel Then
            incShape.ZOrder(MsoZOrderCmd.msoSendToBack)
        End If
        If _timelineShapeStyles.Shadow Then
            incShape.ZOrder(MsoZOrderCmd.msoBringToFront)
        End If

        If contrast Then
            SetTimelineShapeName(incShape, "increment", "contrasting", incDuration, dt)
            ' Every shape in a contrasting row gets the same absolute brightness, so shading
            ' differs between rows, not within one.
            incShape.Fill.ForeColor.Brightness = _contrastAdj
        Else
            SetTimelineShapeName(incShape, "increment", "not contrasting", incDuration, dt)

        End If

        tempLeft = incShape.Width + tempLeft

    End Sub
    ''' <summary>
    ''' Names the line as a gridline, sets weight and solid dashing, and sends it behind everything.
    ''' Two colour assignments are made, and the second, _gridLineColor, is the one left on the
    ''' line.
    ''' </summary>
    Private Sub FormatGridLine(ByVal gridLine As Microsoft.Office.Interop.PowerPoint.Shape)
        SetTimelineShapeName(gridLine, "gridline")
        If _timelineShapeStyles.HasOutline Then
            gridLine.Line.ForeColor.RGB = _timelineShapeStyles.OutlineColorRGB
        Else
            gridLine.Line.ForeColor.RGB = _timelineShapeStyles.FillColorRGB
        End If
        gridLine.Line.Weight = _outlineWeight
        gridLine.Line.DashStyle = MsoLineDashStyle.msoLineSolid
        gridLine.Line.ForeColor.RGB = _gridLineColor
        gridLine.ZOrder(MsoZOrderCmd.msoSendToBack)
    End Sub
    ''' <summary>
    ''' Collects the bottom-row increments and all gridlines, then thins the gridlines. Quarterly
    ''' and coarser choices keep lines by the month of the increment they start. Day and hour
    ''' choices keep every nth line. EveryDay and values with no branch keep all lines untagged, so
    ''' a reload falls back to the format's default frequency.
    ''' </summary>
    Private Sub SetGridlineFrequency()

        Dim shapeArray = GetTimelineShapeArray(_presentation, _slideID)
        ' Contains is case-sensitive, so this matches the interval name as SetTimelineShapeName
        ' wrote it, for example "Month" or "Day".
        Dim incrementrows As List(Of Microsoft.Office.Interop.PowerPoint.Shape) = shapeArray.Where(Function(s) s.Name.Contains(Me.SmallestDateInterval.ToString)).ToList
        Dim gridlines As List(Of Microsoft.Office.Interop.PowerPoint.Shape) = shapeArray.Where(Function(s) s.Name.Contains("gridline")).ToList
        ' Sorting by Left makes the first and last list entries the outermost gridlines, which
        ' both removal helpers protect.
        incrementrows = incrementrows.OrderBy(Function(s) s.Left).ToList
        gridlines = gridlines.OrderBy(Function(s) s.Left).ToList

        Select Case _gridlineFrequency

            Case GridlineFrequency.EveryQuarter
                'remove all grid lines not in those months
                RemoveGridlines(incrementrows, gridlines, New List(Of Integer) From {1, 4, 7, 10})

            Case GridlineFrequency.EveryHalfYear
                ' Any "f" in the lowercased quarter format counts as fiscal here, a broader test
                ' than FormatIsFiscal. Half years then keep April and October lines.
                If Me._quarterFormat.ToLower.Contains("f") Then
                    'fiscal quarters need to start in October
                    RemoveGridlines(incrementrows, gridlines, New List(Of Integer) From {4, 10})
                Else
                    'no fiscal weirdness
                    RemoveGridlines(incrementrows, gridlines, New List(Of Integer) From {1, 7})

                End If
            Case GridlineFrequency.EveryYear
                If Me._quarterFormat.ToLower.Contains("f") Then
                    'fiscal quarters need to start in October
                    RemoveGridlines(incrementrows, gridlines, New List(Of Integer) From {10})
                Else
                    'no fiscal weirdness
                    RemoveGridlines(incrementrows, gridlines, New List(Of Integer) From {1})

                End If
            ' These branches ignore dates and keep every nth gridline in left-to-right order;
            ' EveryMonth passes 12.
            Case GridlineFrequency.Every5Days
                RemoveGridlinesLessThanMonthly(gridlines, 5)
            Case GridlineFrequency.Every7Days
                RemoveGridlinesLessThanMonthly(gridlines, 7)

            Case GridlineFrequency.Every3Hours
                RemoveGridlinesLessThanMonthly(gridlines, 3)
            Case GridlineFrequency.Every6Hours
                RemoveGridlinesLessThanMonthly(gridlines, 6)
            Case GridlineFrequency.EveryMonth
                RemoveGridlinesLessThanMonthly(gridlines, 12)

        End Select

    End Sub
    ''' <summary>
    ''' Tags the first and last gridlines and always keeps them. Each bottom-row increment finds the
    ''' gridline within 2 points of its left edge, tags it, and deletes it unless its month is in
    ''' keepMonths. For EveryQuarter on months starting in January, lines before Feb, Mar, May and
    ''' Jun go and those before Apr and Jul stay. The rightmost line starts no increment and is kept
    ''' as the last one.
    ''' </summary>
    Private Sub RemoveGridlines(ByVal bottomRow As List(Of Microsoft.Office.Interop.PowerPoint.Shape), ByVal gridlines As List(Of Microsoft.Office.Interop.PowerPoint.Shape), ByVal keepMonths As List(Of Integer))
        Dim firstGridLine As Microsoft.Office.Interop.PowerPoint.Shape = gridlines.FirstOrDefault
        Dim lastGridLine As Microsoft.Office.Interop.PowerPoint.Shape = gridlines.LastOrDefault
        If firstGridLine Is Nothing Then Return
        ' The appended number is the integer value of the enum. LoadTimelineObject reads it back
        ' as the last name field.
        firstGridLine.Name = String.Format("{0},{1}", firstGridLine.Name, CInt(_gridlineFrequency))
        lastGridLine.Name = String.Format("{0},{1}", lastGridLine.Name, CInt(_gridlineFrequency))
        For Each toMatch As Microsoft.Office.Interop.PowerPoint.Shape In bottomRow
            ' The last name field is the date text FormatIncrementShape wrote through the current
            ' culture, and Date.Parse reads it with the same culture.
            Dim matchDate As Date = Date.Parse(toMatch.Name.Split(","c).LastOrDefault)
            Dim matchShape As Microsoft.Office.Interop.PowerPoint.Shape = gridlines.Where(Function(gl) IsGridlineMatchedUpWithIncrement(gl, toMatch)).FirstOrDefault

            If matchShape IsNot Nothing Then
                ' A line can be tagged more than once, for example the first line. Only the final
                ' field is read back, so the repeat is harmless.
                matchShape.Name = String.Format("{0},{1}", matchShape.Name, CInt(_gridlineFrequency))

                If Not keepMonths.Contains(matchDate.Month) Then
                    If Not matchShape Is firstGridLine And Not matchShape Is lastGridLine Then
                        ' Removed from the list before deletion, so later increments cannot match
                        ' a deleted shape. Its COM reference is then released.
                        gridlines.Remove(matchShape)
                        matchShape.Delete()
                        ReleaseComObject(matchShape)
                    End If
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' A ±2-point window absorbs the 1-point shift used without an outline and the 0.25- and
    ''' 0.5-point bevel shifts. A line at 89 accepts increments whose Left lies from 87 to 91, such
    ''' as 90.125.
    ''' </summary>
    Private Function IsGridlineMatchedUpWithIncrement(ByVal gl As Microsoft.Office.Interop.PowerPoint.Shape, ByVal increment As Microsoft.Office.Interop.PowerPoint.Shape) As Boolean
        Dim leftMax As Single = gl.Left + 2
        Dim leftMin As Single = gl.Left - 2
        If increment.Left >= leftMin And increment.Left <= leftMax Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Walks gridlines left to right with a counter starting at 0. A line survives only when the
    ''' counter equals increment, which then resets the counter. With 5, lines at positions 5, 10,
    ''' 15 and so on survive, plus the always-kept first and last. Every line is tagged before the
    ''' check, including those about to be deleted.
    ''' </summary>
    Private Sub RemoveGridlinesLessThanMonthly(ByVal gridlines As List(Of Microsoft.Office.Interop.PowerPoint.Shape), ByVal increment As Integer)
        Dim firstGridLine As Microsoft.Office.Interop.PowerPoint.Shape = gridlines.FirstOrDefault
        Dim lastGridLine As Microsoft.Office.Interop.PowerPoint.Shape = gridlines.LastOrDefault
        Dim counter As Integer = 0
        For Each gl As Microsoft.Office.Interop.PowerPoint.Shape In gridlines
            gl.Name = String.Format("{0},{1}", gl.Name, CInt(_gridlineFrequency))
            If counter <> increment Then
                If Not gl Is firstGridLine And Not gl Is lastGridLine Then
                    gl.Delete()
                    ReleaseComObject(gl)
                End If
            Else
                counter = 0
            End If
            counter += 1
        Next
    End Sub
    ''' <summary>
    ''' Returns the width of the first marked shape whose lowercased name holds the smallest
    ''' interval's name, such as "month", and 0 when there is none. Every rectangle in the lowest
    ''' row is drawn with one computed width.
    ''' </summary>
    Private Function GetSmallestIncrementWidth() As Double
        Dim shp As Microsoft.Office.Interop.PowerPoint.Shape
        Dim smallestIncrementWidth As Double = 0
        For Each shp In _presentation.Slides.FindBySlideID(_slideID).Shapes
            If shp.Name.ToLower.Contains("ssi timeline shape") And shp.Name.ToLower.Contains(Me.SmallestDateInterval.ToString.ToLower) Then
                smallestIncrementWidth = shp.Width
                Exit For
            End If
        Next
        Return smallestIncrementWidth
    End Function
    ''' <summary>
    ''' Returns the number that decides whether neighbouring increments share an upper-row shape.
    ''' With a fiscal quarter format on a quarterly-based timeline, October to December count toward
    ''' the next year, so 11/15/2012 gives 2013 and the year row breaks at October 1. Intervals
    ''' without a branch return 1, which makes every increment compare equal.
    ''' </summary>
    Private Function GetDatePart(ByVal dt As Date, ByVal timeIncrement As DateInterval) As Integer
        'gets part of date from a date
        'Parameters - date, increment (example the year part of a date '4/23/2012', is '2012')
        'Returns - integer of date part
        Dim isFiscal As Boolean
        If _timelineFormat.ToLower.Contains("quarterly") And FormatIsFiscal() Then
            isFiscal = True
        Else
            isFiscal = False
        End If
        Select Case timeIncrement
            Case DateInterval.Year
                If isFiscal Then
                    Select Case dt.Month
                        Case 10, 11, 12
                            Return dt.Year + 1
                        Case Else
                            Return dt.Year
                    End Select

                Else
                    Return dt.Year
                End If


            Case DateInterval.Quarter
                Return GetQuarter(dt.Month)
            Case DateInterval.Month
                Return dt.Month
            Case DateInterval.Day
                Return dt.Day

            Case Else
                Return 1
        End Select
    End Function
    Private Function FormatIsFiscal() As Boolean
        ' "Q#-FYyy", "GFQ#" and "Q# (Fiscal)" qualify; "Q#-yy" does not.
        If _quarterFormat.ToLower.Contains("(fiscal)") Or _quarterFormat.ToLower.Contains("fy") Or _quarterFormat.ToLower.Contains("gfq") Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' LCase turns the interval into its number as text, so the cases are DateInterval's values: 0
    ''' Year, 1 Quarter, 2 Month, 4 Day, 7 Hour. Any other interval returns "0".
    ''' </summary>
    Private Function GetTimelineIncrementString(ByVal incrementDuration As DateInterval, ByVal dt As Date) As String
        'Parameters - incrementDuration: DateInterval- the type of the incement (month, quarter, year, etc.); dt: Date- the date of the increment
        'Retruns - The string value of the increment
        Dim quarter As Integer
        Dim gfq As Integer
        Dim yearValue As Integer
        Select Case LCase(incrementDuration)
            Case 0
                'return just the year
                If _timelineFormat.ToLower.Contains("quarterly") And FormatIsFiscal() Then
                    ' A date of 12/1/2012 on a fiscal quarterly timeline reads "FY 2013", while
                    ' 9/1/2012 reads "FY 2012".
                    If (dt.Month >= 10 And dt.Month <= 12) Then
                        Return "FY " & (dt.Year + 1).ToString
                    Else
                        Return "FY " & dt.ToString("yyyy")
                    End If

                Else
                    Return dt.ToString("yyyy")
                End If
            Case 1
                ' The GFQ and fiscal variants number from the next quarter: Q4 becomes 1 and moves
                ' to the following year. November 2012 gives quarter 4, gfq 1 and year 2013, so
                ' "Q#-FYyy" yields "Q1-FY13" while "Q#-yy" yields "Q4-12".
                quarter = GetQuarter(dt.Month)
                If quarter = 4 Then
                    gfq = 1
                    yearValue = dt.Year + 1
                Else
                    gfq = quarter + 1
                    yearValue = dt.Year
                End If
                Select Case _quarterFormat
                    Case "Q#"

                        Return "Q" & quarter
                    Case "Q#-yy"
                        Return "Q" & quarter & "-" & Right(dt.Year, 2)
                    Case "Q#-yyyy"
                        Return "Q" & quarter & "-" & dt.Year
                    Case "GFQ#"
                        Return "GFQ" & gfq
                    Case "GFQ#-yy"
                        'do the year of the smallest increment (the GFQ)
                        Return "GFQ" & gfq & "-" & Right(yearValue, 2)
                    Case "GFQ#-yyyy"
                        'do the year of the smallest increment (the GFQ)
                        Return "GFQ" & gfq & "-" & yearValue

                    Case "Q#-FYyy"
                        'do the year of the smallest increment (the GFQ)
                        Return "Q" & gfq & "-FY" & Right(yearValue, 2)
                    Case "Q#-FYyyyy"
                        'do the year of the smallest increment (the GFQ)
                        Return "Q" & gfq & "-FY" & yearValue

                    Case "Q# (Fiscal)"
                        If Me._yearLabels Then
                            'fiscal year label takes care of showing the fiscal years
                            Return "Q" & gfq
                        Else
                            Return "FQ" & gfq
                        End If

                    Case "Q#-yy (Fiscal)"
                        If _yearLabels Then
                            Return "Q" & gfq & "-" & Right(yearValue, 2)
                        Else
                            Return "FQ" & gfq & "-" & Right(yearValue, 2)
                        End If

                    Case "Q#-yyyy (Fiscal)"
                        If Me._yearLabels Then
                            Return "Q" & gfq & "-" & yearValue
                        Else
                            Return "FQ" & gfq & "-" & yearValue
                        End If

                    Case Else
                        ' An unlisted quarter format produces the label "0".
                        Return 0
                End Select
            Case 2
                Select Case _monthFormat
                    Case "M - number"
                        Return dt.Month
                    Case "MM - number"
                        Return dt.ToString("MM")
                    ' Takes the first letter of the culture's abbreviated month name; "MM - alpha"
                    ' below takes the first and third, so January in English gives "J" and "Jn".
                    Case "M - alpha"
                        Dim tempS As String
                        tempS = dt.ToString("MMM")
                        tempS = Mid(tempS, 1, 1)
                        Return tempS
                    Case "MM - alpha"
                        Dim tempS As String
                        tempS = dt.ToString("MMM")
                        tempS = Mid(tempS, 1, 1) & Mid(tempS, 3, 1)
                        Return tempS
                    Case Else
                        ' Any other month text is used as a custom .NET date format.
                        Return dt.ToString(_monthFormat)
                End Select
            Case 4
                ' A lone "d" would be read by ToString as the standard short-date pattern. The
                ' leading space makes it a custom day-of-month format, and the space stays in the
                ' label.
                If _dayFormat = "d" Then
                    Return dt.ToString(" " & _dayFormat)
                Else
                    Return dt.ToString(_dayFormat)
                End If
            Case 7
                Select Case _hourFormat
                    ' As with days, a lone "h" or "H" would be treated as a standard specifier, so
                    ' a leading space makes it custom.
                    Case "h"
                        Return dt.ToString(" " & _hourFormat)
                    Case "H"
                        Return dt.ToString(" " & _hourFormat)
                    ' The AM/PM wording in these options maps to the .NET "tt" designator.
                    Case "h AM/PM"
                        Return dt.ToString("h tt")
                    Case "hh AM/PM"
                        Return dt.ToString("hh tt")
                    Case "h:00 AM/PM"
                        Return dt.ToString("h:00 tt")
                    Case "hh:00 AM/PM"
                        Return dt.ToString("hh:00 tt")

                    Case "M/d - h AM/PM"
                        Return dt.ToString("M/d - h tt")
                    Case "M/d - hh AM/PM"
                        Return dt.ToString("M/d - hh tt")
                    Case "M/d - h:00 AM/PM"
                        Return dt.ToString("M/d - h:00 tt")
                    Case "M/d - hh:00 AM/PM"
                        Return dt.ToString("M/d - hh:00 tt")

                    Case "MM/dd - h AM/PM"
                        Return dt.ToString("MM/dd - h tt")
                    Case "MM/dd - hh AM/PM"
                        Return dt.ToString("MM/dd - hh tt")
                    Case "MM/dd - h:00 AM/PM"
                        Return dt.ToString("MM/dd - h:00 tt")
                    Case "MM/dd - hh:00 AM/PM"
                        Return dt.ToString("MM/dd - hh:00 tt")

                    Case Else
                        ' Any other hour text is used as a custom .NET date format.
                        Return dt.ToString(_hourFormat)
                End Select
            Case Else
                Return 0
        End Select
    End Function
    ''' <summary>
    ''' Returns the quarter associated with the month
    ''' </summary>
    ''' <param name="mon"></param>
    ''' <returns></returns>
    Public Shared Function GetQuarter(ByVal mon As Integer) As Integer
        ' Months outside 1 to 12 give 0, which no caller here treats as a quarter.
        Select Case mon
            Case 1 To 3
                Return 1
            Case 4 To 6
                Return 2
            Case 7 To 9
                Return 3
            Case 10 To 12
                Return 4
            Case Else
                Return 0
        End Select
    End Function
    ''' <summary>
    ''' Collects the names of marked increments and sends them behind other shapes as one range.
    ''' Names carry the shape Id, so each collected name picks out a single shape.
    ''' </summary>
    Public Sub SendTimelineIncrementShapesBack()
        Dim strArr() As String = Nothing
        Dim index As Integer = 0
        For Each shp As Microsoft.Office.Interop.PowerPoint.Shape In _presentation.Slides.FindBySlideID(_slideID).Shapes
            If shp.Name.ToLower.Contains("ssi timeline shape") And shp.Name.ToLower.Contains("increment") Then
                ReDim Preserve strArr(index)
                strArr(index) = shp.Name
                index = index + 1
            End If
        Next
        _presentation.Slides.FindBySlideID(_slideID).Shapes.Range(strArr).ZOrder(Microsoft.Office.Core.MsoZOrderCmd.msoSendToBack)
    End Sub
    ''' <summary>
    ''' Shared form of the same operation, for any presentation and slide, without needing a
    ''' Timeline instance.
    ''' </summary>
    Public Shared Sub SendTimelineIncrementShapesBack(ByVal Pres As Microsoft.Office.Interop.PowerPoint.Presentation, ByVal SlideID As Integer)
        Dim strArr() As String = Nothing
        Dim index As Integer = 0
        For Each shp As Microsoft.Office.Interop.PowerPoint.Shape In Pres.Slides.FindBySlideID(SlideID).Shapes
            If shp.Name.ToLower.Contains("ssi timeline shape") And shp.Name.ToLower.Contains("increment") Then
                ReDim Preserve strArr(index)
                strArr(index) = shp.Name
                index = index + 1
            End If
        Next
        Pres.Slides.FindBySlideID(SlideID).Shapes.Range(strArr).ZOrder(Microsoft.Office.Core.MsoZOrderCmd.msoSendToBack)
    End Sub
    ''' <summary>
    ''' Sends every marked gridline behind other shapes as one range, collected by name like the
    ''' increment version.
    ''' </summary>
    Public Sub SendTimelineGridlineShapesBack()
        Dim strArr() As String = Nothing
        Dim index As Integer = 0
        For Each shp As Microsoft.Office.Interop.PowerPoint.Shape In _presentation.Slides.FindBySlideID(_slideID).Shapes
            If shp.Name.ToLower.Contains("ssi timeline shape") And shp.Name.ToLower.Contains("gridline") Then
                ReDim Preserve strArr(index)
                strArr(index) = shp.Name
                index = index + 1
            End If
        Next
        _presentation.Slides.FindBySlideID(_slideID).Shapes.Range(strArr).ZOrder(Microsoft.Office.Core.MsoZOrderCmd.msoSendToBack)
    End Sub
    ''' <summary>
    ''' Shared form of the gridline version, for any presentation and slide.
    ''' </summary>
    Public Shared Sub SendTimelineGridlineShapesBack(ByVal Pres As Microsoft.Office.Interop.PowerPoint.Presentation, ByVal SlideID As Integer)
        Dim strArr() As String = Nothing
        Dim index As Integer = 0
        For Each shp As Microsoft.Office.Interop.PowerPoint.Shape In Pres.Slides.FindBySlideID(SlideID).Shapes
            If shp.Name.ToLower.Contains("ssi timeline shape") And shp.Name.ToLower.Contains("gridline") Then
                ReDim Preserve strArr(index)
                strArr(index) = shp.Name
                index = index + 1
            End If
        Next
        Pres.Slides.FindBySlideID(SlideID).Shapes.Range(strArr).ZOrder(Microsoft.Office.Core.MsoZOrderCmd.msoSendToBack)
    End Sub
    ''' <summary>
    ''' Deletes every marked shape. With none on the slide the array is Nothing and UBound throws,
    ''' which the empty Catch turns into doing nothing. A failed delete also ends the loop there.
    ''' </summary>
    Public Shared Sub DestroyTimeline(ByVal Pres As Microsoft.Office.Interop.PowerPoint.Presentation, ByVal SlideID As Integer)
        'This subrutine deletes all of the timeline shapes
        'this is mainly used when the timeline is changed or reformated
        Dim tlShapes() As Microsoft.Office.Interop.PowerPoint.Shape = GetTimelineShapeArray(Pres, SlideID)
        Try
            For counter As Integer = 0 To UBound(tlShapes)
                tlShapes(counter).Delete()
            Next
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Iterates shapes as Object, so the name checks are late-bound. The array grows by one per
    ''' match and is Nothing, not empty, when no shape carries the marker.
    ''' </summary>
    Public Shared Function GetTimelineShapeArray(ByVal Pres As Microsoft.Office.Interop.PowerPoint.Presentation, ByVal SlideID As Integer) As Microsoft.Office.Interop.PowerPoint.Shape()
        Dim tlShapes() As Microsoft.Office.Interop.PowerPoint.Shape = Nothing
        Dim counter As Integer = 0
        For Each shp As Object In Pres.Slides.FindBySlideID(SlideID).Shapes
            If shp.name.tolower.contains("ssi timeline shape") Then
                ReDim Preserve tlShapes(counter)
                tlShapes(counter) = shp
                counter = counter + 1
            End If
        Next
        Return tlShapes
    End Function
    ''' <summary>
    ''' Returns one range holding every marked shape, or Nothing when there is none.
    ''' </summary>
    Public Shared Function GetTimelineShapeRange(ByVal Pres As Microsoft.Office.Interop.PowerPoint.Presentation, ByVal SlideID As Integer) As Microsoft.Office.Interop.PowerPoint.ShapeRange
        Dim shp As Microsoft.Office.Interop.PowerPoint.Shape
        Dim arr() As String = Nothing
        Dim x As Integer = 0
        For Each shp In Pres.Slides.FindBySlideID(SlideID).Shapes
            If shp.Name.ToLower.Contains("ssi timeline shape") Then
                ReDim Preserve arr(x)
                arr(x) = shp.Name
                x = x + 1
            End If
        Next
        If Not arr Is Nothing Then
            Return Pres.Slides.FindBySlideID(SlideID).Shapes.Range(arr)
        Else
            Return Nothing
        End If

    End Function
    ''' <summary>
    ''' Returns the marked increments only, gridlines excluded, or Nothing when there are none.
    ''' </summary>
    Public Shared Function GetTimelineIncrementShapeRange(ByVal Pres As Microsoft.Office.Interop.PowerPoint.Presentation, ByVal SlideID As Integer) As Microsoft.Office.Interop.PowerPoint.ShapeRange
        Dim shp As Microsoft.Office.Interop.PowerPoint.Shape
        Dim arr() As String = Nothing
        Dim x As Integer = 0
        For Each shp In Pres.Slides.FindBySlideID(SlideID).Shapes
            If shp.Name.ToLower.Contains("ssi timeline shape") AndAlso shp.Name.ToLower.Contains("increment") Then

                ReDim Preserve arr(x)
                arr(x) = shp.Name
                x = x + 1
            End If
        Next
        If Not arr Is Nothing Then
            Return Pres.Slides.FindBySlideID(SlideID).Shapes.Range(arr)
        Else
            Return Nothing
        End If

    End Function
    ''' <summary>
    ''' Rebuilds a Timeline only when at least one marked shape exists, and returns Nothing
    ''' otherwise. The rebuild runs once, whichever shape triggered it.
    ''' </summary>
    Public Shared Function ReturnTimelineObject(ByVal Pres As Microsoft.Office.Interop.PowerPoint.Presentation, ByVal SlideID As Integer) As Timeline
        Dim shp As Microsoft.Office.Interop.PowerPoint.Shape
        Dim tlObj As Timeline = Nothing
        For Each shp In Pres.Slides.FindBySlideID(SlideID).Shapes
            If InStr(LCase(shp.Name), "ssi timeline shape") > 0 Then
                tlObj = LoadTimelineObject(Pres, SlideID)
                Exit For

            End If
        Next

        Return tlObj
    End Function
    ''' <summary>
    ''' Rebuilds a Timeline from the shapes alone. Each increment's interval field maps to a level
    ''' from Year 5 down to Hour 1. GetIncrementData keeps the lowest level seen and the extremes of
    ''' position, size and date, and row flags tell combined formats from single ones. Gridlines
    ''' supply grid length, colour and frequency tag. Everything then passes through the normal
    ''' constructor, which re-snaps the start and recounts increments.
    ''' </summary>
    Private Shared Function LoadTimelineObject(ByVal Pres As Microsoft.Office.Interop.PowerPoint.Presentation, ByVal SlideID As Integer) As Timeline
        Dim shp As Microsoft.Office.Interop.PowerPoint.Shape
        Dim minDate, maxDate As Date
        Dim timelineFormat As String = ""
        Dim formatOfQuarter As String = ""
        Dim formatOfMonth As String = ""
        Dim formatOfDay As String = ""
        Dim formatOfHour As String = ""
        Dim leftMargin As Double
        Dim rightMargin As Double = 0
        Dim bottomMargin As Double = 0
        Dim incrementHeight As Double = 0
        Dim contrastingShading As Boolean = False
        Dim verticalGridLine As Boolean = False
        Dim incrementLevels() As String
        ' Starts above every real level, so the first increment always lowers it and records its
        ' width.
        Dim incrementLevel As Integer = 6
        Dim smallestIncrementWidth As Double = 0
        Dim topCutoff As Double
        Dim hasYearLabels As Boolean = False
        Dim hasQuarterRow As Boolean = False
        Dim hasMonthRow As Boolean = False
        Dim hasDayRow As Boolean = False
        Dim incrementColor As Integer = 0
        Dim outlineWeight As Single = 0
        Dim outlineColor As Integer = 0
        Dim frequency As GridlineFrequency?

        ' Top and left start at the slide's far edges and the dates at the extremes of Date, so
        ' the first shape replaces each of them.
        topCutoff = Pres.PageSetup.SlideHeight
        leftMargin = Pres.PageSetup.SlideWidth
        minDate = Date.MaxValue
        maxDate = Date.MinValue

        For Each shp In Pres.Slides.FindBySlideID(SlideID).Shapes
            If shp.Name.ToLower.Contains("ssi timeline shape") And shp.Name.ToLower.Contains("increment") Then
                'increment row
                outlineWeight = shp.Line.Weight
                'the incrementColor is used in the event that at least one shape has a not contrasting fill.
                'if the incremnetColor = 0, then a shape is either contrasting or not contrasting. 
                'thus incrementColor is used to compare each shapes fill color to see if it is different from the first increment shape's fill.
                'thus, if a shape is different and the shapes in the CreateTimelneIncrements sub is "not contrasting", 
                'then contrastingshading= true and questions will be asked to update the timeline later.
                If incrementColor = 0 Then incrementColor = shp.Fill.ForeColor.RGB
                ' Index 3 is the interval name and index 5 the date text written by
                ' SetTimelineShapeName; index 4 holds the row's label format.
                incrementLevels = Split(shp.Name, ",")
                Select Case incrementLevels(3).ToLower
                    Case "year"
                        hasYearLabels = True
                        ' Any year row sets year labels, including on a Yearly timeline. There
                        ' level 5 is also the lowest, and the Yearly branch below ignores the
                        ' flag.
                        GetIncrementData(shp, 5, incrementLevel, topCutoff, leftMargin, _
                                         rightMargin, incrementHeight, minDate, maxDate, incrementLevels(5), incrementColor, contrastingShading, smallestIncrementWidth)

                    Case "quarter"
                        formatOfQuarter = incrementLevels(4)
                        hasQuarterRow = True

                        GetIncrementData(shp, 4, incrementLevel, topCutoff, leftMargin, _
                                        rightMargin, incrementHeight, minDate, maxDate, incrementLevels(5), incrementColor, contrastingShading, smallestIncrementWidth)

                    Case "month"
                        formatOfMonth = incrementLevels(4)
                        ' At level 2 this tells a month row above the days apart from days alone.
                        ' hasQuarterRow and hasDayRow play the same part for levels 3 and 1.
                        hasMonthRow = True

                        GetIncrementData(shp, 3, incrementLevel, topCutoff, leftMargin, _
                                        rightMargin, incrementHeight, minDate, maxDate, incrementLevels(5), incrementColor, contrastingShading, smallestIncrementWidth)
                    Case "day"
                        formatOfDay = incrementLevels(4)
                        hasDayRow = True
                        GetIncrementData(shp, 2, incrementLevel, topCutoff, leftMargin, _
                                        rightMargin, incrementHeight, minDate, maxDate, incrementLevels(5), incrementColor, contrastingShading, smallestIncrementWidth)
                    Case "hour"
                        formatOfHour = incrementLevels(4)
                        GetIncrementData(shp, 1, incrementLevel, topCutoff, leftMargin, _
                                        rightMargin, incrementHeight, minDate, maxDate, incrementLevels(5), incrementColor, contrastingShading, smallestIncrementWidth)
                End Select


            ElseIf shp.Name.ToLower.Contains("ssi timeline shape") And shp.Name.ToLower.Contains("gridline") Then
                ' vertical grid line
                outlineWeight = shp.Line.Weight
                verticalGridLine = True
                ' The gridline's height is its length from the bottom of the lowest row. The
                ' branches below add back the top margin and upper rows to get the absolute end
                ' point.
                bottomMargin = shp.Height
                outlineColor = shp.Line.ForeColor.RGB
                ' Only the two gridline-removal helpers append a number. An untagged line leaves
                ' frequency empty, and when several lines are tagged the last one read decides.
                Dim freqString As String = shp.Name.Split(","c).LastOrDefault

                If IsNumeric(freqString) Then
                    frequency = CInt(freqString)
                End If

            End If

        Next
        ' The lowest level picks the format, and a flag for the row above separates combined
        ' formats from single ones.
        Select Case incrementLevel

            Case 5
                ' A Yearly grid starts one row below the top margin, so one row height and the
                ' margin are added to the length.
                bottomMargin = bottomMargin + topCutoff + incrementHeight
                timelineFormat = "Yearly"
            Case 4

                timelineFormat = "Quarterly"
                bottomMargin = GetFullGridHeight(bottomMargin, topCutoff, hasYearLabels, incrementHeight, 2)
            Case 3
                If hasQuarterRow Then
                    timelineFormat = "Quarterly & Monthly"
                    bottomMargin = GetFullGridHeight(bottomMargin, topCutoff, hasYearLabels, incrementHeight, 3)
                Else
                    timelineFormat = "Monthly"
                    bottomMargin = GetFullGridHeight(bottomMargin, topCutoff, hasYearLabels, incrementHeight, 2)
                End If
            Case 2
                If hasMonthRow Then
                    timelineFormat = "Monthly & Daily"
                    bottomMargin = GetFullGridHeight(bottomMargin, topCutoff, hasYearLabels, incrementHeight, 3)
                Else
                    timelineFormat = "Daily"
                    bottomMargin = GetFullGridHeight(bottomMargin, topCutoff, hasYearLabels, incrementHeight, 2)
                End If
            Case 1
                If hasDayRow Then
                    timelineFormat = "Daily & Hourly"
                    bottomMargin = GetFullGridHeight(bottomMargin, topCutoff, hasYearLabels, incrementHeight, 3)
                Else
                    timelineFormat = "Hourly"
                    bottomMargin = GetFullGridHeight(bottomMargin, topCutoff, hasYearLabels, incrementHeight, 2)
                End If
        End Select
        ' Rounded to a tenth of a point before it is turned into inches.
        bottomMargin = Math.Round(bottomMargin, 1)
        ' A negative weight is treated as no outline for the margin arithmetic below.
        If outlineWeight < 0 Then outlineWeight = 0

        ' The largest Left belongs to the last lowest increment, and adding its width less one
        ' outline undoes the widening from CreateTimelineIncrements. With the 54.125-point
        ' example, 36 + 11 × 54.125 = 631.375, plus 52.625 gives 684, and 720 − 684 recovers the
        ' 36-point margin.
        rightMargin = Pres.PageSetup.SlideWidth - (rightMargin + (smallestIncrementWidth - outlineWeight))
        leftMargin = Math.Round(leftMargin, 4)
        rightMargin = Math.Round(rightMargin, 4)
        ' Without a numeric tag on any gridline, the frequency comes from the per-format default.
        If Not frequency.HasValue Then
            frequency = GetDefaultGridlineFrequency(GetTimelineFormatFromString(timelineFormat))
        End If
        ' Grid height goes in as inches rounded to 0.1, for the constructor's numeric branch, so
        ' 468 points becomes "6.5". Styles are Nothing, so the constructor uses the legend
        ' defaults.
        Return New Timeline(minDate, maxDate, leftMargin, rightMargin, topCutoff, incrementHeight, hasYearLabels, _
                            timelineFormat, contrastingShading, formatOfQuarter, formatOfMonth, formatOfDay, formatOfHour, _
                            verticalGridLine, CStr(Math.Round(bottomMargin / 72, 1)), frequency.Value, outlineColor, Nothing)

    End Function
    ''' <summary>
    ''' Adds the top margin and the rows above the gridlines to a gridline length. multiplier counts
    ''' rows including a year row, and one fewer is used without year labels. A Quarterly timeline
    ''' with year labels, top 36, rows 18 and 396-point gridlines gives 396 + 36 + 36 = 468.
    ''' </summary>
    Private Shared Function GetFullGridHeight(ByVal currentGridHeight As Double, ByVal topMargin As Double, ByVal hasYearLabels As Boolean, ByVal incrementHeight As Double, ByVal multiplier As Integer) As Double
        If hasYearLabels Then
            Return currentGridHeight + topMargin + (incrementHeight * multiplier)
        Else
            Return currentGridHeight + topMargin + (incrementHeight * (multiplier - 1))
        End If
    End Function
    ''' <summary>
    ''' Updates running extremes by reference: the lowest level and that level's first shape width,
    ''' the smallest Top and Left, and the largest Left and Height. It also tracks the earliest and
    ''' latest dates, and sets contrastingShades once any fill differs from the reference colour.
    ''' The date arrives as name text and is converted by the Date parameter.
    ''' </summary>
    Private Shared Sub GetIncrementData(ByVal shp As Microsoft.Office.Interop.PowerPoint.Shape, ByVal durationNum As Integer, ByRef tempLowestInt As Integer, ByRef topMargin As Double, ByRef leftMargin As Double, _
                                   ByRef rightMargin As Double, ByRef incrementHeight As Double, ByRef start As Date, ByRef finish As Date, ByVal shapeDate As Date, ByRef color As Integer, ByRef contrastingShades As Boolean, ByRef lowestIncWidth As Double)
        If durationNum < tempLowestInt Then
            tempLowestInt = durationNum
            lowestIncWidth = shp.Width
        End If
        If shp.Top < topMargin Then topMargin = shp.Top
        If shp.Left < leftMargin Then leftMargin = shp.Left
        If shp.Left > rightMargin Then rightMargin = shp.Left
        If shp.Height > incrementHeight Then incrementHeight = shp.Height
        If shapeDate < start Then start = shapeDate
        If shapeDate > finish Then finish = shapeDate
        If shp.Fill.ForeColor.RGB <> color Then contrastingShades = True
    End Sub
    Public Shared Function GetDefaultTimelineShapeStyles() As ShapeStyles
        Dim TL As LegendDefaultSettings = Globals.PresentationPro.Defaults.LegendDefaults("Timeline")
        TL.GetRegistryKeyValues()
        ' Each stored ARGB colour is converted to RGB, the form PowerPoint's RGB colour properties
        ' take.
        Dim shapeStyles As ShapeStyles = New ShapeStyles("Timeline", TL.GradientFill, ColorUtilities.ARGBToRGB(TL.LeftShapeARGB), _
                                                         ColorUtilities.ARGBToRGB(TL.MainShapeARGB), ColorUtilities.ARGBToRGB(TL.RightShapeARGB), TL.IncludeOutline, _
                                                         ColorUtilities.ARGBToRGB(TL.OutlineColorARGB), TL.OutlineWidth, TL.TopBevel, TL.shadow, ColorUtilities.ARGBToRGB(TL.FontColorARGB), _
                                                         TL.FontSize, TL.TextAlignment, TL.FontBold, TL.FontItalic, TL.FontUnderline)
        TL = Nothing
        Return shapeStyles
    End Function
    ''' <summary>
    ''' Picks a format from the span, testing finest first. Up to 72 hours gives Daily &amp; Hourly
    ''' and up to 20 days Monthly &amp; Daily. Up to 24 months uses the saved default when it
    ''' mentions quarterly, else Monthly. Up to 60 months uses the default when it is exactly
    ''' Quarterly, else Quarterly &amp; Monthly. Longer spans get Yearly, so 10 days gives Monthly
    ''' &amp; Daily and 48 months Quarterly &amp; Monthly. Default margins and heights are inches,
    ''' multiplied by 72 for points.
    ''' </summary>
    Public Shared Function ReturnSuggestedTimeline(ByVal Pres As Microsoft.Office.Interop.PowerPoint.Presentation, ByVal SlideID As Integer, _
                                                    ByVal Start As Date, ByVal Finish As Date) As Timeline
        Dim def As TimelineDefaultSettings = Globals.PresentationPro.Defaults.TimelineDefaults
        Dim newTimeline As Timeline
        Select Case True

            Case DateDiff(DateInterval.Hour, Start, Finish) <= 72 And DateDiff(DateInterval.Hour, Start, Finish) <= 72
                newTimeline = New Timeline(Start, Finish, def.LeftMargin * 72, def.RightMargin * 72, def.TopMargin * 72, _
                                           def.IncrementHeight * 72, def.AddYearLabels, "Daily & Hourly", def.ContrastingShades, _
                                           def.QuarterFormat, def.MonthFormat, def.DayFormat, def.HourFormat, _
                                           def.AddVerticalGrid, def.VerticalGridHeight, GetRecommendedGridlineFrequency(FentaLin.Timeline.TimelineFormat.DailyAndHourly), _
                                           ColorUtilities.ARGBToRGB(def.GridColorARGB), GetExistingTimelineLegendShapeStyles())


            Case DateDiff(DateInterval.Day, Start, Finish) <= 20 And DateDiff(DateInterval.Day, Start, Finish) <= 31

                newTimeline = New Timeline(Start, Finish, def.LeftMargin * 72, def.RightMargin * 72, def.TopMargin * 72, _
                                           def.IncrementHeight * 72, def.AddYearLabels, "Monthly & Daily", def.ContrastingShades, _
                                           def.QuarterFormat, def.MonthFormat, def.DayFormat, def.HourFormat, def.AddVerticalGrid, _
                                           def.VerticalGridHeight, GetRecommendedGridlineFrequency(FentaLin.Timeline.TimelineFormat.MonthlyAndDaily), ColorUtilities.ARGBToRGB(def.GridColorARGB), GetExistingTimelineLegendShapeStyles())


            Case DateDiff(DateInterval.Month, Start, Finish) <= 24 And DateDiff(DateInterval.Month, Start, Finish) <= 24
                Dim tempTL As String
                ' Contains accepts both "Quarterly" and "Quarterly & Monthly" as the saved default
                ' for spans up to 24 months.
                If Globals.PresentationPro.Defaults.TimelineDefaults.TimelineFormat.ToLower.Contains("quarterly") Then
                    tempTL = Globals.PresentationPro.Defaults.TimelineDefaults.TimelineFormat
                Else
                    tempTL = "Monthly"
                End If
                newTimeline = New Timeline(Start, Finish, def.LeftMargin * 72, def.RightMargin * 72, def.TopMargin * 72, _
                                           def.IncrementHeight * 72, def.AddYearLabels, tempTL, def.ContrastingShades, _
                                           def.QuarterFormat, def.MonthFormat, def.DayFormat, def.HourFormat, _
                                           def.AddVerticalGrid, def.VerticalGridHeight, GetRecommendedGridlineFrequency(FentaLin.Timeline.TimelineFormat.Monthly), _
                                           ColorUtilities.ARGBToRGB(def.GridColorARGB), GetExistingTimelineLegendShapeStyles())

            Case DateDiff(DateInterval.Month, Start, Finish) <= 60 And DateDiff(DateInterval.Month, Start, Finish) <= 60
                Dim tempTL As String
                ' This test is an exact, case-insensitive match, so only a plain Quarterly default
                ' survives; anything else becomes Quarterly & Monthly.
                If Globals.PresentationPro.Defaults.TimelineDefaults.TimelineFormat.Equals("quarterly", StringComparison.InvariantCultureIgnoreCase) Then
                    tempTL = Globals.PresentationPro.Defaults.TimelineDefaults.TimelineFormat
                Else
                    tempTL = "Quarterly & Monthly"
                End If
                newTimeline = New Timeline(Start, Finish, def.LeftMargin * 72, def.RightMargin * 72, def.TopMargin * 72, _
                                           def.IncrementHeight * 72, def.AddYearLabels, tempTL, def.ContrastingShades, _
                                           def.QuarterFormat, def.MonthFormat, def.DayFormat, def.HourFormat, _
                                           def.AddVerticalGrid, def.VerticalGridHeight, GetRecommendedGridlineFrequency(FentaLin.Timeline.TimelineFormat.QuarterlyAndMonthly), _
                                           ColorUtilities.ARGBToRGB(def.GridColorARGB), GetExistingTimelineLegendShapeStyles())


            Case Else
                newTimeline = New Timeline(Start, Finish, def.LeftMargin * 72, def.RightMargin * 72, def.TopMargin * 72, _
                                           def.IncrementHeight * 72, def.AddYearLabels, "Yearly", def.ContrastingShades, _
                                           def.QuarterFormat, def.MonthFormat, def.DayFormat, def.HourFormat, _
                                           def.AddVerticalGrid, def.VerticalGridHeight, GetRecommendedGridlineFrequency(FentaLin.Timeline.TimelineFormat.Yearly), _
                                           ColorUtilities.ARGBToRGB(def.GridColorARGB),
                                           GetExistingTimelineLegendShapeStyles())

        End Select
        def = Nothing
        Return newTimeline
    End Function
    ''' <summary>
    ''' Reads the styles of the active slide's "Timeline" legend shape. It returns Nothing when
    ''' there is none, which sends the constructor to GetDefaultTimelineShapeStyles.
    ''' </summary>
    Public Shared Function GetExistingTimelineLegendShapeStyles() As ShapeStyles
        Dim shp As Microsoft.Office.Interop.PowerPoint.Shape = Legend.ReturnLegendShape(PPTUtilities.GetActivePpt(), PPTUtilities.GetActiveSlideID(), "Timeline")
        Dim s As ShapeStyles = Nothing
        If shp IsNot Nothing Then
            s = New ShapeStyles(shp)

        End If
        Return s

    End Function

    ''' <summary>
    ''' Restyles the existing timeline to its legend without redrawing. Nothing changes when the
    ''' slide has no marked shapes or no legend shape.
    ''' </summary>
    Public Shared Sub MatchTimelineLegend(ByVal Pres As Microsoft.Office.Interop.PowerPoint.Presentation, ByVal SlideID As Integer)
        PPTUtilities.CollectGarbage()
        Dim TL As Timeline = ReturnTimelineObject(Pres, SlideID)
        Dim shp As Microsoft.Office.Interop.PowerPoint.Shape = Nothing

        If Not TL Is Nothing Then
            shp = Legend.ReturnLegendShape(Pres, SlideID, "Timeline")
            If Not shp Is Nothing Then
                Dim legendStyles As New ShapeStyles(shp)
                Dim tempShape As Microsoft.Office.Interop.PowerPoint.Shape
                For Each tempShape In Pres.Slides.FindBySlideID(SlideID).Shapes
                    If tempShape.Name.ToLower.Contains("ssi timeline shape") And tempShape.Name.ToLower.Contains("increment") Then
                        'match the incrment text and the timeline background color to the the legend

                        Dim txtprop As New TextProperties(tempShape, 0)
                        ' The text settings are captured before SetShapeStyles and reapplied after
                        ' it, with only the font colour taken from the legend. The increments'
                        ' text therefore ends with its earlier settings apart from that colour.
                        txtprop.FontColorRGB = shp.TextFrame.TextRange.Font.Color.RGB
                        legendStyles.SetShapeStyles(tempShape)

                        'set the increment color to the same variance of shapes as the timeline increments (i.e. don't want all the shapes to be contrasting)
                        If Not tempShape.Name.ToLower.Contains("not contrasting") Then
                            ' Contrasting increments are darkened again after the legend fill
                            ' replaced theirs. The first one handled decides the adjustment for
                            ' the rest.
                            TL.SetShapeToContrastingColor(tempShape)
                        End If
                        txtprop.SetTextProperties(tempShape)

                    End If
                    If tempShape.Name.ToLower.Contains("ssi timeline shape") And tempShape.Name.ToLower.Contains("gridline") Then
                        ' Gridlines take the legend's outline weight; their colour is left as
                        ' drawn.
                        tempShape.Line.Weight = legendStyles.ShapeOutlineWeight
                    End If


                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' Runs the same update but discards the resulting Timeline.
    ''' </summary>
    Public Shared Sub AskToUpdateExistingTimelineTimescale(ByVal existingTimeline As Timeline, ByVal start As Date, ByVal finish As Date)
        AskToUpdateExistingTimelineTimescaleAndReturnNewTimeline(existingTimeline, start, finish)
    End Sub
    ''' <summary>
    ''' Returns the existing timeline unchanged unless the new dates fall outside it and the user
    ''' agrees to rebuild. In that case the old shapes are replaced and a new Timeline is returned.
    ''' </summary>
    Public Shared Function AskToUpdateExistingTimelineTimescaleAndReturnNewTimeline(ByVal existingTimeline As Timeline, ByVal start As Date, ByVal finish As Date) As Timeline
        Dim newTimeline As Timeline = existingTimeline
        Dim ppt As Microsoft.Office.Interop.PowerPoint.Presentation = existingTimeline.Presentation
        Dim slideID As Integer = existingTimeline.SlideID
        Dim row1ShapeStyle As ShapeStyles = Nothing
        Dim row2ShapeStyle As ShapeStyles = Nothing
        Dim row3ShapeStyle As ShapeStyles = Nothing
        ' Finish is the end of the last increment, so dates inside the current last increment do
        ' not prompt. A monthly timeline ending in June accepts a finish of 6/20 silently.
        If start < existingTimeline.Start Or finish > existingTimeline.Finish Then
            Dim result As MsgBoxResult = MsgBox("Would you like to update the existing timeline to fit new dates?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Presentation Professional")
            If result = MsgBoxResult.Yes Then
                With existingTimeline
                    ' The rebuild copies layout, formats and grid settings, but takes contrasting
                    ' shades from the global defaults. The grid end is passed as inches for the
                    ' constructor's numeric branch.
                    newTimeline = New Timeline(start, finish, .LeftMargin, .RightMargin, .TopMargin, _
                                                        .IncrementHeight, .HasYearLabels, .TimelineFormat, _
                                                        Globals.PresentationPro.Defaults.TimelineDefaults.ContrastingShades, .QuarterFormat, .MonthFormat, .DayFormat, .HourFormat, .HasVerticalGrid, .VerticalGridHeight / 72, _
                                                        .GLFrequency, .GridLineColorRGB, Nothing)
                End With

                'only do this for complex timelines (quarterly-monthly, monthly-daily, and daily-hourly, etc.)
                GetTimelineRowShapeStyles(existingTimeline, row1ShapeStyle, row2ShapeStyle, row3ShapeStyle)
                ' Row styles must be copied to temporary shapes before this, because the copies
                ' come from the old increments. The temporary names lack the marker, so
                ' DestroyTimeline leaves them in place.
                DestroyTimeline(ppt, slideID)
                newTimeline.CreateTimeline(ppt, slideID)
                ' Applies the copied row styles to the freshly drawn rows and also deletes the
                ' temporary shapes.
                SetTimelineRowShapeStyles(newTimeline, row1ShapeStyle, row2ShapeStyle, row3ShapeStyle)
                'adjust shape width of tasks to new timeline timescale
                Task.UpdateAllTaskShapesToTimeline(newTimeline)
                ' Swimlanes are pushed behind the newly drawn shapes once tasks have been resized.
                Swimlane.SendSwimlanesToBack(newTimeline.Presentation, newTimeline.SlideID)
            End If
        Else
            'no change to timeline
            newTimeline = existingTimeline
        End If

        Return newTimeline

    End Function
    ''' <summary>
    ''' Fills up to three row styles, one sample per row, from the existing increments. Which row
    ''' number a shape gets depends on the format and on year labels, as the branches show. Yearly
    ''' timelines leave all three Nothing. Samples are pasted copies kept on the slide, so later
    ''' passes reuse them.
    ''' </summary>
    Public Shared Sub GetTimelineRowShapeStyles(existingTimeline As Timeline, ByRef row1ShapeStyle As ShapeStyles, ByRef row2ShapeStyle As ShapeStyles, ByRef row3ShapeStyle As ShapeStyles)
        'this method gets the existing timeline rows shape styles
        'and copies a row to an empty slide for styles to be applied later
        'the copies can also be empty until first time

        'the logic of this method is that each timescale shape has the same fill color and is a group
        'then we copy the group timescale shape and paste to an empty area of the slide
        If Not existingTimeline.TimelineFormat.ToLower = "yearly" Then

            For Each shp As Microsoft.Office.Interop.PowerPoint.Shape In existingTimeline.Presentation.Slides.FindBySlideID(existingTimeline.SlideID).Shapes
                If shp.Name.ToLower.Contains("ssi timeline shape") And shp.Name.ToLower.Contains("increment") Then

                    Select Case existingTimeline.TimelineFormat.ToLower
                        Case "quarterly", "monthly", "daily", "hourly"
                            'this is a timeline of one increment
                            If existingTimeline.HasYearLabels Then
                                'if there are year labels then the 1st increment level shape is the year, and the second is the lowest increment level
                                If shp.Name.ToLower.Contains("year") Then
                                    ' There is no Nothing check here, but SetRowShapeStyle reuses
                                    ' an existing temporary shape. The first matching increment of
                                    ' each row is therefore the one copied.
                                    row1ShapeStyle = SetRowShapeStyle(existingTimeline.Presentation, existingTimeline.SlideID, shp, 1)
                                Else
                                    row2ShapeStyle = SetRowShapeStyle(existingTimeline.Presentation, existingTimeline.SlideID, shp, 2)
                                End If
                            Else
                                'if there are no year labels then the 1st level increment is the lowest increment level
                                row1ShapeStyle = SetRowShapeStyle(existingTimeline.Presentation, existingTimeline.SlideID, shp, 1)
                            End If
                        Case "quarterly & monthly"

                            'this is a timeline of two increments
                            DetermineRowShapeStyles(existingTimeline, shp, row1ShapeStyle, row2ShapeStyle, row3ShapeStyle, "quarter", "month")
                        Case "monthly & daily"
                            'this is a timeline of two increments

                            DetermineRowShapeStyles(existingTimeline, shp, row1ShapeStyle, row2ShapeStyle, row3ShapeStyle, "month", "day")

                        Case Else
                            'this is a timeline of two increments
                            DetermineRowShapeStyles(existingTimeline, shp, row1ShapeStyle, row2ShapeStyle, row3ShapeStyle, "day", "hour")

                    End Select
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Returns styles read from the slide's "Temp Legend Row&lt;n&gt;" shape. When that shape is
    ''' missing, the sample is first copied through the clipboard, replacing its contents, and the
    ''' copy is renamed. The new name keeps it out of every marker-based scan. Looking up a missing
    ''' name throws, and the Try turns that into Nothing.
    ''' </summary>
    Private Shared Function SetRowShapeStyle(ByVal pres As Microsoft.Office.Interop.PowerPoint.Presentation, ByVal slideID As Integer, ByVal shp As Microsoft.Office.Interop.PowerPoint.Shape, ByVal rowNum As Integer) As ShapeStyles
        Dim tempShape As Microsoft.Office.Interop.PowerPoint.Shape = Nothing
        Try
            tempShape = pres.Slides.FindBySlideID(slideID).Shapes("Temp Legend Row" & rowNum)
        Catch ex As Exception
            tempShape = Nothing
        End Try
        If tempShape Is Nothing Then
            shp.Copy()
            tempShape = pres.Slides.FindBySlideID(slideID).Shapes.Paste.Item(1)
            tempShape.Name = "Temp Legend Row" & rowNum
            Return New ShapeStyles(tempShape)
        Else
            Return New ShapeStyles(tempShape)
        End If
    End Function
    ''' <summary>
    ''' Rows are matched by lowercase substrings of the whole name, and each row is sampled only
    ''' while its style is still Nothing. Without year labels, any shape not matching bottomFormat
    ''' goes to row 2.
    ''' </summary>
    Private Shared Sub DetermineRowShapeStyles(ByVal existingTimeline As Timeline, ByVal shp As Microsoft.Office.Interop.PowerPoint.Shape, _
                                              ByRef row1ShapeStyle As ShapeStyles, ByRef row2ShapeStyle As ShapeStyles, _
                                              ByRef row3ShapeStyle As ShapeStyles, ByVal topFormat As String, ByVal bottomFormat As String)

        If existingTimeline.HasYearLabels Then
            'if there are year labels then the 1st increment level shape is the year, 
            'the second is the topFormat, and the third is the lowest increment level (bottomFormat)
            If shp.Name.ToLower.Contains("year") Then
                If row1ShapeStyle Is Nothing Then
                    row1ShapeStyle = SetRowShapeStyle(existingTimeline.Presentation, existingTimeline.SlideID, shp, 1)
                End If
            ElseIf shp.Name.ToLower.Contains(topFormat.ToLower) Then
                If row2ShapeStyle Is Nothing Then
                    row2ShapeStyle = SetRowShapeStyle(existingTimeline.Presentation, existingTimeline.SlideID, shp, 2)
                End If
            Else
                If row3ShapeStyle Is Nothing Then
                    row3ShapeStyle = SetRowShapeStyle(existingTimeline.Presentation, existingTimeline.SlideID, shp, 3)
                End If
            End If
        Else
            'if there are no year labels then the 1st level increment is the bottomFormat (lowest increment level)
            'and the second is the top format
            If shp.Name.ToLower.Contains(bottomFormat.ToLower) Then
                If row1ShapeStyle Is Nothing Then
                    row1ShapeStyle = SetRowShapeStyle(existingTimeline.Presentation, existingTimeline.SlideID, shp, 1)
                End If
            Else
                If row2ShapeStyle Is Nothing Then
                    row2ShapeStyle = SetRowShapeStyle(existingTimeline.Presentation, existingTimeline.SlideID, shp, 2)
                End If
            End If
        End If


    End Sub
    ''' <summary>
    ''' Applies the sampled styles with the same row numbering GetTimelineRowShapeStyles used, then
    ''' removes the temporary shapes.
    ''' </summary>
    Public Shared Sub SetTimelineRowShapeStyles(newTimeline As Timeline, row1ShapeStyle As ShapeStyles, row2ShapeStyle As ShapeStyles, row3ShapeStyle As ShapeStyles)
        For Each shp In newTimeline.Presentation.Slides.FindBySlideID(newTimeline.SlideID).Shapes

            If shp.Name.ToLower.Contains("ssi timeline shape") And shp.Name.ToLower.Contains("increment") Then

                Select Case newTimeline.TimelineFormat.ToLower
                    Case "quarterly", "monthly", "daily", "hourly"
                        'this is a timeline of one increment
                        If newTimeline.HasYearLabels Then
                            'if there are year labels then the 1st increment level shape is the year, and the second is the lowest increment level
                            If shp.Name.ToLower.Contains("year") Then
                                row1ShapeStyle.SetShapeStyles(shp)

                            Else
                                row2ShapeStyle.SetShapeStyles(shp)
                            End If
                        Else
                            'if there are no year labels then the 1st level increment is the lowest increment level
                            row1ShapeStyle.SetShapeStyles(shp)
                        End If
                    Case "quarterly & monthly"
                        'this is a timeline of two increments
                        SetRowShapeStyles(newTimeline, shp, row1ShapeStyle, row2ShapeStyle, row3ShapeStyle, "quarter", "month")
                    Case "monthly & daily"
                        'this is a timeline of two increments
                        SetRowShapeStyles(newTimeline, shp, row1ShapeStyle, row2ShapeStyle, row3ShapeStyle, "month", "day")

                    Case Else
                        'this is a timeline of two increments
                        SetRowShapeStyles(newTimeline, shp, row1ShapeStyle, row2ShapeStyle, row3ShapeStyle, "day", "hour")

                End Select
            End If
        Next
        'delete the temp legend shapes
        Try
            ' The three deletes run in order inside one Try, so the first missing name ends the
            ' cleanup. A two-row timeline has no Row3, and that raises only after Row1 and Row2
            ' are gone.
            newTimeline.Presentation.Slides.FindBySlideID(newTimeline.SlideID).Shapes.Item("Temp Legend Row1").Delete()
            newTimeline.Presentation.Slides.FindBySlideID(newTimeline.SlideID).Shapes.Item("Temp Legend Row2").Delete()
            newTimeline.Presentation.Slides.FindBySlideID(newTimeline.SlideID).Shapes.Item("Temp Legend Row3").Delete()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Applies styles the way DetermineRowShapeStyles samples them. Any row whose sample is Nothing
    ''' keeps the style it was drawn with.
    ''' </summary>
    Private Shared Sub SetRowShapeStyles(ByVal newtimeline As Timeline, shp As Microsoft.Office.Interop.PowerPoint.Shape, _
                                              ByRef row1ShapeStyle As ShapeStyles, ByRef row2ShapeStyle As ShapeStyles, _
                                              ByRef row3ShapeStyle As ShapeStyles, ByVal topFormat As String, ByVal bottomFormat As String)

        If newtimeline.HasYearLabels Then
            'if there are year labels then the 1st increment level shape is the year, 
            'the second is the topFormat, and the third is the lowest increment level (bottomFormat)
            If shp.Name.ToLower.Contains("year") Then
                If Not row1ShapeStyle Is Nothing Then
                    row1ShapeStyle.SetShapeStyles(shp)
                End If
            ElseIf shp.Name.ToLower.Contains(topFormat.ToLower) Then
                If Not row2ShapeStyle Is Nothing Then
                    row2ShapeStyle.SetShapeStyles(shp)
                End If
            Else
                If Not row3ShapeStyle Is Nothing Then
                    row3ShapeStyle.SetShapeStyles(shp)
                End If
            End If
        Else
            'if there are no year labels then the 1st level increment is the bottomFormat (lowest increment level)
            'and the second is the top format

            If shp.Name.ToLower.Contains(bottomFormat.ToLower) Then
                If Not row1ShapeStyle Is Nothing Then
                    row1ShapeStyle.SetShapeStyles(shp)
                End If
            Else
                If Not row2ShapeStyle Is Nothing Then
                    row2ShapeStyle.SetShapeStyles(shp)
                End If
            End If
        End If


    End Sub
    ''' <summary>
    ''' True when either rounded margin, the start or Finish differs. Finish compares increment
    ''' ends, so raw finishes in the same last increment count as unchanged. Format, heights and
    ''' styles are not compared.
    ''' </summary>
    Public Shared Function TimelineMovedOrChangedTimescale(ByVal oldTimeline As Timeline, ByVal newTimeline As Timeline) As Boolean
        Dim result As Boolean = False
        If oldTimeline.LeftMargin <> newTimeline.LeftMargin Or oldTimeline.RightMargin <> newTimeline.RightMargin Or _
            oldTimeline.Start <> newTimeline.Start Or oldTimeline.Finish <> newTimeline.Finish Then

            result = True
        End If
        Return result

    End Function
    ''' <summary>
    ''' False for Nothing. True for every format other than the four day- and hour-based ones,
    ''' including Quarterly, Yearly and unknown text.
    ''' </summary>
    Public Shared Function IsTimelineFormatMonthlyOrGreater(ByVal TL As Timeline) As Boolean
        Dim result As Boolean = False
        If Not TL Is Nothing Then
            If TL.TimelineFormat.ToLower <> "monthly & daily" And TL.TimelineFormat.ToLower <> "daily" _
                And TL.TimelineFormat.ToLower <> "daily & hourly" And TL.TimelineFormat.ToLower <> "hourly" Then
                result = True
            End If
        End If
        Return result
    End Function

    Public Shared Function GetTimelineFormatFromString(ByVal timelineFormatString As String) As FentaLin.Timeline.TimelineFormat

        ' The match ignores case; unknown text, including the weekly formats, maps to Monthly.
        Select Case timelineFormatString.ToLower
            Case "hourly"
                Return FentaLin.Timeline.TimelineFormat.Hourly
            Case "daily & hourly"
                Return FentaLin.Timeline.TimelineFormat.DailyAndHourly
            Case "daily"
                Return FentaLin.Timeline.TimelineFormat.Daily
            Case "monthly & daily"
                Return FentaLin.Timeline.TimelineFormat.MonthlyAndDaily
            Case "monthly"
                Return FentaLin.Timeline.TimelineFormat.Monthly
            Case "quarterly & monthly"
                Return FentaLin.Timeline.TimelineFormat.QuarterlyAndMonthly
            Case "quarterly"
                Return FentaLin.Timeline.TimelineFormat.Quarterly
            Case "yearly"
                Return FentaLin.Timeline.TimelineFormat.Yearly
            Case Else
                Return FentaLin.Timeline.TimelineFormat.Monthly
        End Select
    End Function
    ''' <summary>
    ''' Compares the text against each member's description, ignoring case, and gives EveryMonth
    ''' when nothing matches.
    ''' </summary>
    Public Shared Function GetGridlineFrequencyFromString(ByVal gfString As String) As GridlineFrequency
        For Each freq As GridlineFrequency In [Enum].GetValues(GetType(GridlineFrequency))
            If gfString.ToLower = freq.DescriptionAttr().ToLower() Then
                Return freq
            End If

        Next
        Return GridlineFrequency.EveryMonth
    End Function
    ''' <summary>
    ''' The WinForms and WPF overloads compare description strings because those combo boxes hold
    ''' display text. The list overload compares enum values.
    ''' </summary>
    Public Shared Function IsSavedGridlineFrequencyInList(ByVal box As System.Windows.Forms.ComboBox) As Boolean
        If box.Items.Contains(Globals.PresentationPro.Defaults.TimelineDefaults.GLFrequency.DescriptionAttr) Then
            Return True
        Else
            Return False
        End If
    End Function
    Public Shared Function IsSavedGridlineFrequencyInList(ByVal box As System.Windows.Controls.ComboBox) As Boolean
        If box.Items.Contains(Globals.PresentationPro.Defaults.TimelineDefaults.GLFrequency.DescriptionAttr) Then
            Return True
        Else
            Return False
        End If
    End Function
    Public Shared Function IsSavedGridlineFrequencyInList(ByVal glList As List(Of GridlineFrequency)) As Boolean
        If glList.Contains(Globals.PresentationPro.Defaults.TimelineDefaults.GLFrequency) Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Each narrower enum value is added through its number, so those enums' numbers must coincide
    ''' with the matching GridlineFrequency members. Formats with no branch, such as the weekly
    ''' ones, get an empty list.
    ''' </summary>
    Public Shared Function GetGridlineFrequencyList(ByVal tlFormat As FentaLin.Timeline.TimelineFormat) As List(Of GridlineFrequency)
        Dim glList As New List(Of GridlineFrequency)
        Select Case tlFormat
            Case FentaLin.Timeline.TimelineFormat.MonthlyAndDaily, FentaLin.Timeline.TimelineFormat.Daily
                For Each freq As DailyGridlineFrequency In [Enum].GetValues(GetType(DailyGridlineFrequency))
                    glList.Add(freq)
                Next

            Case FentaLin.Timeline.TimelineFormat.DailyAndHourly, FentaLin.Timeline.TimelineFormat.Hourly
                For Each freq As HourlyGridlineFrequency In [Enum].GetValues(GetType(HourlyGridlineFrequency))

                    glList.Add(freq)

                Next

            Case FentaLin.Timeline.TimelineFormat.QuarterlyAndMonthly, FentaLin.Timeline.TimelineFormat.Monthly
                For Each freq As MonthlyGridlineFrequency In [Enum].GetValues(GetType(MonthlyGridlineFrequency))

                    glList.Add(freq)

                Next
            Case FentaLin.Timeline.TimelineFormat.Quarterly
                For Each freq As QuarterlyGridlineFrequency In [Enum].GetValues(GetType(QuarterlyGridlineFrequency))

                    glList.Add(freq)

                Next
            Case FentaLin.Timeline.TimelineFormat.Yearly
                glList.Add(GridlineFrequency.EveryYear)

        End Select
        Return glList
    End Function
    ''' <summary>
    ''' The saved default is used only when this format's list offers it; otherwise the per-format
    ''' default applies.
    ''' </summary>
    Public Shared Function GetRecommendedGridlineFrequency(ByVal tlFormat As FentaLin.Timeline.TimelineFormat) As GridlineFrequency


        If IsSavedGridlineFrequencyInList(GetGridlineFrequencyList(tlFormat)) Then
            Return (Globals.PresentationPro.Defaults.TimelineDefaults.GLFrequency)
        Else
            Return GetDefaultGridlineFrequency(tlFormat)
        End If
    End Function
    ''' <summary>
    ''' Day- and hour-based formats both default to EveryDay. A format with no branch falls off the
    ''' end and returns the enum's zero value.
    ''' </summary>
    Private Shared Function GetDefaultGridlineFrequency(ByVal tlFormat As FentaLin.Timeline.TimelineFormat) As GridlineFrequency

        Select Case tlFormat
            Case FentaLin.Timeline.TimelineFormat.MonthlyAndDaily, FentaLin.Timeline.TimelineFormat.Daily
                Return GridlineFrequency.EveryDay
            Case FentaLin.Timeline.TimelineFormat.DailyAndHourly, FentaLin.Timeline.TimelineFormat.Hourly
                Return GridlineFrequency.EveryDay
            Case FentaLin.Timeline.TimelineFormat.QuarterlyAndMonthly, FentaLin.Timeline.TimelineFormat.Monthly
                Return GridlineFrequency.EveryMonth
            Case FentaLin.Timeline.TimelineFormat.Quarterly
                Return GridlineFrequency.EveryQuarter
            Case FentaLin.Timeline.TimelineFormat.Yearly
                Return GridlineFrequency.EveryYear
        End Select

    End Function
    ''' <summary>
    ''' Four quarter shapes with a format containing "Q1" and counting from the end get "Q1" on the
    ''' rightmost and "Q4" on the leftmost. Sorting by Left sets the order because collection order
    ''' follows z-order, which FormatIncrementShape changes.
    ''' </summary>
    Private Sub NumberTimelineIncrementsFromStartOrEnd(ByVal timelineIncrement As DateInterval, ByVal start As Boolean)
        Dim incrementRowShapeList As List(Of Microsoft.Office.Interop.PowerPoint.Shape) = GetIncrementShapeList(_presentation, _slideID, timelineIncrement)
        If incrementRowShapeList.Any Then
            If start Then
                incrementRowShapeList = incrementRowShapeList.OrderBy(Function(s) s.Left).ToList
            Else
                incrementRowShapeList = incrementRowShapeList.OrderByDescending(Function(s) s.Left).ToList
            End If
            Dim counter As Integer = 1
            For Each shp As Microsoft.Office.Interop.PowerPoint.Shape In incrementRowShapeList
                shp.TextFrame.TextRange.Text = GetFromStartOrEndPrefix(timelineIncrement) & counter.ToString
                counter = counter + 1

            Next
        End If
    End Sub
    ''' <summary>
    ''' Filters case-sensitively, first on the marker in its drawn casing, then on the interval name
    ''' as DateInterval.ToString writes it, such as "Quarter". An interval without a branch returns
    ''' every marked shape, gridlines included.
    ''' </summary>
    Private Function GetIncrementShapeList(ByVal pres As Microsoft.Office.Interop.PowerPoint.Presentation, ByVal slideID As Integer, ByVal timelineIncrment As DateInterval) As List(Of Microsoft.Office.Interop.PowerPoint.Shape)
        Dim incrementRowShapeList As New List(Of Microsoft.Office.Interop.PowerPoint.Shape)
        incrementRowShapeList = pres.Slides.FindBySlideID(slideID).Shapes.ToList
        If incrementRowShapeList.Any Then
            incrementRowShapeList = incrementRowShapeList.Where(Function(s) s.Name.Contains("SSI Timeline Shape")).ToList
        End If

        If incrementRowShapeList.Any Then
            Select Case timelineIncrment


                Case DateInterval.Year
                    incrementRowShapeList = incrementRowShapeList.Where(Function(s) s.Name.Contains("Year")).ToList
                Case DateInterval.Quarter
                    incrementRowShapeList = incrementRowShapeList.Where(Function(s) s.Name.Contains("Quarter")).ToList
                Case DateInterval.Month
                    incrementRowShapeList = incrementRowShapeList.Where(Function(s) s.Name.Contains("Month")).ToList
                Case DateInterval.Day
                    incrementRowShapeList = incrementRowShapeList.Where(Function(s) s.Name.Contains("Day")).ToList
                Case DateInterval.Hour
                    incrementRowShapeList = incrementRowShapeList.Where(Function(s) s.Name.Contains("Hour")).ToList
            End Select

        End If
        Return incrementRowShapeList

    End Function
    ''' <summary>
    ''' The word check runs second, so "Quarter " wins over "Q" when a format contains both. No
    ''' match leaves an empty prefix and bare numbers.
    ''' </summary>
    Private Function GetFromStartOrEndPrefix(ByVal timelineIncrment As DateInterval) As String
        Dim incrementPrefix As String = String.Empty
        Select Case timelineIncrment
            Case DateInterval.Quarter
                If _quarterFormat.Contains("Q1") Then incrementPrefix = "Q"
                If _quarterFormat.Contains("Quarter") Then incrementPrefix = "Quarter "
            Case DateInterval.Month
                If _monthFormat.Contains("M1") Then incrementPrefix = "M"
                If _monthFormat.Contains("Month") Then incrementPrefix = "Month "
            Case DateInterval.Day
                If _dayFormat.Contains("D1") Then incrementPrefix = "D"
                If _dayFormat.Contains("Day") Then incrementPrefix = "Day "
            Case DateInterval.Hour
                If _hourFormat.Contains("H1") Then incrementPrefix = "H"
                If _hourFormat.Contains("Hour") Then incrementPrefix = "Hour "
        End Select
        Return incrementPrefix
    End Function


End Class

Imports System.Globalization
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop.PowerPoint
''' <summary>
''' Shared helpers for one status line per slide, found by a shape name holding the marker text,
''' then a comma, then the status date.
''' </summary>
Public Class StatusLine
    '******************************************************************************
    'GetStatusLineShape
    'Purpose:   Returns the status line shape.  Will return nothing if no status line shape is found.
    '   
    'Inputs:    slideID - slide ID of the slide to search.
    '           Pres - active presentation
    'Returns:   Shape - 
    '******************************************************************************
    Public Shared Function GetStatusLineShape(ByVal pres As Presentation, ByVal slideID As Integer) As Shape
        Dim shp As Shape
        Dim statuslineshape As Shape = Nothing
        'find the status line shape
        For Each shp In pres.Slides.FindBySlideID(slideID).Shapes
            ' Both sides are lower case, so the match ignores case; the loop does not stop, so
            ' with several matches the last one wins.
            If shp.Name.ToLower.Contains("brasatec status line shape") Then
                statuslineshape = shp
            End If
        Next
        Return statuslineshape

    End Function
    '******************************************************************************
    'AddStatusLine 
    'Purpose:   Adds the status date line to the active slide in PowerPoint.  
    '   
    'Inputs:    StatusDate - Date to be used in the status line
    '           StatusLineStyle - Style of the line to be used.
    '           StatusLineWidth - width of the line to be used
    '           StatusLineColorRGB - color of the line to be used.
    '           
    'Returns:   
    '******************************************************************************
    Public Shared Sub AddStatusLine(ByVal StatusDate As Date, ByVal StatusLineStyle As String, ByVal StatusLineWidth As Double, ByVal StatusLineColorRGB As Integer)
        AddStatusLine(PPTUtilities.GetActivePpt(), PPTUtilities.GetActiveSlideID(), StatusDate, StatusLineStyle, StatusLineWidth, StatusLineColorRGB)
    End Sub
    Private Shared Sub AddStatusLine(ByVal Pres As Presentation, ByVal SlideID As Integer, ByVal StatusDate As Date, ByVal StatusLineStyle As String, ByVal StatusLineWidth As Double, ByVal StatusLineColorRGB As Integer)
        Dim tl As Timeline
        Dim slidebottomlocation As Double
        Dim statuslineshape As Shape
        Dim shp As Shape

        Dim statuslinedashstyle As MsoLineDashStyle = MsoLineDashStyle.msoLineDash
        Dim statusxloc As Double = 0.0
        'get timeline object
        tl = Timeline.ReturnTimelineObject(Pres, SlideID)
        'make sure there is a timeline to work with
        If tl IsNot Nothing Then
            'find the status line shape
            For Each shp In Pres.Slides.FindBySlideID(SlideID).Shapes
                If shp.Name.ToLower.Contains("brasatec status line shape") Then
                    ' Only the first matching shape is removed. Exit For also stops the loop from
                    ' running on after a shape was deleted from it.
                    shp.Delete()
                    Exit For
                End If
            Next
            'set defaults
            'get dash style
            Select Case StatusLineStyle.ToLower
                ' Matching ignores case. Any other text, "Dashed" included, falls through to the
                ' dash style.
                Case "dotted"
                    statuslinedashstyle = MsoLineDashStyle.msoLineRoundDot
                Case "solid"
                    statuslinedashstyle = MsoLineDashStyle.msoLineSolid
                Case Else
                    statuslinedashstyle = MsoLineDashStyle.msoLineDash
            End Select
            'get the x location
            statusxloc = Task.GetTaskLeft(tl, StatusDate)

            'get the slide height
            If tl.HasVerticalGrid = True Then slidebottomlocation = tl.VerticalGridHeight Else slidebottomlocation = Pres.PageSetup.SlideHeight - 36
            ' The old line is already deleted here. The line runs from the bottom of the timescale
            ' down to the grid height, or to 36 points above the slide bottom.
            Try
                'Add status line from the bottom of the timescale down to slidebottomlocation
                statuslineshape = Pres.Slides.FindBySlideID(SlideID).Shapes.AddLine(statusxloc, tl.TimescaleShapesBottomLocation, statusxloc, slidebottomlocation)
                'set line style
                statuslineshape.Line.DashStyle = statuslinedashstyle
                'set line width
                statuslineshape.Line.Weight = StatusLineWidth
                'set line color
                statuslineshape.Line.ForeColor.RGB = StatusLineColorRGB
                'name the line so we can find it later
                statuslineshape.Name = "BRASATEC Status Line Shape," & StatusDate.ToString("s", CultureInfo.InvariantCulture)
                'bring the line to the front
                statuslineshape.ZOrder(MsoZOrderCmd.msoBringToFront)
            Catch ex As Exception
                MsgBox("Something went wrong.", MsgBoxStyle.Critical, "BRASATEC Presentation Professional")
            End Try
        Else
            MsgBox("A timeline must exist on the active slide to add a status date.", MsgBoxStyle.Exclamation, "BRASATEC Presentation Professional")
        End If
    End Sub
    '******************************************************************************
    'GetStatusLineDate
    'Purpose:   Returns the status date of the status line shape.  Will return
    '           a blank date if the shape name if invalid.  
    'Inputs:    StatusLineShape - Shape object to be inspected for date information.
    '           
    'Returns:   Date - Date associated with the name of the status line shape.
    '******************************************************************************
    Public Shared Function GetStatusLineDate(ByVal StatusLineShape As Shape) As Date
        'Created: 06/28/2016
        Dim shpnamearray() As String = Split(StatusLineShape.Name, ",")
        Dim returndate As Date
        ' This check matches case exactly, unlike GetStatusLineShape.
        If StatusLineShape.Name.Contains("BRASATEC Status Line Shape") Then
            Try
                ' The text after the first comma is converted to a Date. A name with no comma
                ' throws here and yields the default Date.
                If Not Date.TryParseExact(shpnamearray(1), "s", CultureInfo.InvariantCulture, DateTimeStyles.None, returndate) Then
                    returndate = shpnamearray(1)
                End If
            Catch ex As Exception
                returndate = Nothing
            End Try
        Else
            returndate = Nothing
        End If
        Return returndate
    End Function
    '******************************************************************************
    'GetStatusLineStyle
    'Purpose:   Returns the line style of a status line shape.  
    'Inputs:    StatusLineShape - shape to inspect for line style.
    'Returns:   Line style as a string.  Default return is "Dashed".
    '******************************************************************************
    Public Shared Function GetStatusLineStyle(ByVal StatusLineShape As Shape) As String
        ' Dash styles not listed below also report "Dashed", which AddStatusLine maps back to a
        ' dash.
        Dim StatusLineStyle As String = "Dashed"
      
        Select Case StatusLineShape.Line.DashStyle
            Case MsoLineDashStyle.msoLineDash
                StatusLineStyle = "Dashed"
            Case MsoLineDashStyle.msoLineRoundDot
                StatusLineStyle = "Dotted"
            Case MsoLineDashStyle.msoLineSolid
                StatusLineStyle = "Solid"
        End Select
        Return StatusLineStyle

    End Function

    Public Shared Sub BringStatusLineFoward(ByVal Pres As Presentation, ByVal SlideID As Integer)
        'Created: 10/26/2016

        'get the shape
        Dim statuslineshape As Shape = StatusLine.GetStatusLineShape(Pres, SlideID)
        ' Does nothing when the slide has no status line.
        If statuslineshape IsNot Nothing Then
            statuslineshape.ZOrder(MsoZOrderCmd.msoBringToFront)
        End If

    End Sub
    Public Shared Sub ReDrawStatusLine(ByVal Pres As Presentation, ByVal SlideID As Integer)
        'Created: 05/01/2017
        Dim statusline As Shape = GetStatusLineShape(Pres, SlideID)

        If statusline IsNot Nothing Then
            ' The arguments are read before AddStatusLine deletes the old shape, so they come from
            ' the existing line. AddStatusLine draws on Pres and SlideID.
            AddStatusLine(Pres, SlideID, GetStatusLineDate(statusline), GetStatusLineStyle(statusline), statusline.Line.Weight, statusline.Line.ForeColor.RGB)
        End If

    End Sub
End Class

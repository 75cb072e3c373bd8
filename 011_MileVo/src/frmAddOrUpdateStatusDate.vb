' Lets the user add a status-date line to the timeline on the active slide. On load it reads that
' slide's timeline, formats the date picker from it, then fills the date, style, width and color
' controls. Values come from the first status line shape found on the slide, or from stored
' defaults when none is found. The add button validates the line style, opens a new undo entry and
' passes the chosen values to StatusLine.AddStatusLine.
Imports Office = Microsoft.Office.Core
Imports PowerPoint = Microsoft.Office.Interop.PowerPoint

Public Class frmAddOrUpdateStatusDate

    Private Sub frmAddOrUpdateStatusDate_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim existingTimeline As Timeline = Timeline.ReturnTimelineObject(PPTUtilities.GetActivePpt, PPTUtilities.GetActiveSlideID)

        WinFormHelper.SetDatePickerControlFormat(existingTimeline, dtStatusDate)
        GetStatusLineProperties(existingTimeline)

        WPFHelper.LoadColorPicker(cpStatusLineColor)
    End Sub

    Private Sub GetStatusLineProperties(existingTimeline As Timeline)
        Dim statusLineFound As Boolean = False
        Try
            ' Scans the active slide's shapes. A shape matches when its lowercased name contains
            ' the status line marker text, and the Exit For below stops at the first match.
            For Each shp As PowerPoint.Shape In PPTUtilities.GetActivePpt.Slides.FindBySlideID(PPTUtilities.GetActiveSlideID).Shapes
                If shp.Name.ToLower.Contains("brasatec status line shape") Then
                    statusLineFound = True
                    dtStatusDate.Value = StatusLine.GetStatusLineDate(shp)

                    ' Only solid and round-dot styles keep their own names; any other dash style,
                    ' such as a long dash, is shown as "Dashed".
                    Select Case shp.Line.DashStyle
                        Case Office.MsoLineDashStyle.msoLineSolid
                            cboStatusLineStyle.Text = "Solid"
                        Case Office.MsoLineDashStyle.msoLineRoundDot
                            cboStatusLineStyle.Text = "Dotted"
                        Case Else
                            cboStatusLineStyle.Text = "Dashed"
                    End Select

                    cpStatusLineColor.CurrentColor = ColorUtilities.RGBtoSSIColor(shp.Line.ForeColor.RGB)
                    numLineWidth.Value = shp.Line.Weight

                    Exit For
                End If
            Next

        Catch ex As Exception
            ' After an error, statusLineFound keeps the value it had reached, so defaults are
            ' applied only if no match was made before the failure.
            MsgBox("Something went wrong.", vbCritical, "BRASATEC Presentation Professional")
        End Try

        If statusLineFound = False Then
            With Globals.PresentationPro.Defaults.StatusLineDefaults
                cboStatusLineStyle.Text = .LineStyle
                numLineWidth.Value = .LineWeight
                cpStatusLineColor.CurrentColor = ColorUtilities.ARGBtoSSIColor(.LineColorARGB)
            End With

            If MSPUtilities.ProjectIsOpen Then
                dtStatusDate.Value = MSPUtilities.GetActiveProjectStatusDate()
            Else
                ' With no project open, the date is one step of the timeline's smallest interval
                ' after its start.
                dtStatusDate.Value = DateAdd(existingTimeline.SmallestDateInterval, 1, existingTimeline.Start)
            End If
        End If
    End Sub

    Private Sub btnAddStatusDateLine_Click(sender As Object, e As EventArgs) Handles btnAddStatusDateLine.Click
        If InputIsOkay() Then
            ' Opening an undo entry first lets the added line be undone as its own step.
            Globals.PresentationPro.PPTApp.StartNewUndoEntry()

            StatusLine.AddStatusLine(dtStatusDate.Value, cboStatusLineStyle.Text, numLineWidth.Value, cpStatusLineColor.CurrentColor.RGB)
        Else
            MsgBox("Invalid input. Please try again.", vbCritical, "Presentation Professional")
        End If
    End Sub

    Private Function InputIsOkay() As Boolean
        Dim result As Boolean = True

        ' Only the style combo is checked; width and color are passed on as they are.
        If Not InputValidation.ComboBoxInputIsValidOption(cboStatusLineStyle, True) Then
            result = False
        End If

        Return result
    End Function

    Private Sub cboStatusLineStyle_TextChanged(sender As Object, e As EventArgs) Handles cboStatusLineStyle.TextChanged
        ' Re-checks the style text on every edit, so an invalid entry is flagged before the add
        ' button is pressed.
        InputValidation.CheckComboBoxIsValidOption(cboStatusLineStyle, True)
    End Sub
End Class

' Sets matching display formats on a start and finish date picker pair for the chosen timeline
' scale. Both time pickers are hidden first and shown again only for the hourly scales. The en-US
' culture gets fixed US patterns, while other cultures use the current culture's short patterns.
Imports CyraVik.WPF.Extended
Imports System.Globalization

Public Class TimelineToolsUtilities

	Public Sub ChangeDateFormat(TimelineFormat As String, dpStart As BRASATECDateTimePicker, dpFinish As BRASATECDateTimePicker)
		dpStart.TimePickerIsVisible = False
		dpFinish.TimePickerIsVisible = False

		Select Case TimelineFormat
			Case "Yearly"
				dpStart.DateFormat = "yyyy"
				dpFinish.DateFormat = "yyyy"
			Case "Quarterly"
				dpStart.DateFormat = "qq-yyyy"
				dpFinish.DateFormat = "qq-yyyy"
			Case "Quarterly & Monthly", "Monthly"
				dpStart.DateFormat = "MM/yyyy"
				dpFinish.DateFormat = "MM/yyyy"
			Case "Daily & Hourly", "Hourly"
				If CultureInfo.CurrentCulture.Name = "en-US" Then
					dpStart.DateFormat = "MM/dd/yyyy hh:mm tt"
					dpFinish.DateFormat = "MM/dd/yyyy hh:mm tt"
				Else
					With CultureInfo.CurrentCulture.DateTimeFormat
						dpStart.DateFormat = .ShortDatePattern & " " & .ShortTimePattern
						dpFinish.DateFormat = .ShortDatePattern & " " & .ShortTimePattern
					End With
				End If

				dpStart.TimePickerIsVisible = True
				dpFinish.TimePickerIsVisible = True
			' Any scale name not listed above gets a date-only format.
			Case Else
				If CultureInfo.CurrentCulture.Name = "en-US" Then
					dpStart.DateFormat = "MM/dd/yyyy"
					dpFinish.DateFormat = "MM/dd/yyyy"
				Else
					dpStart.DateFormat = CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern
					dpFinish.DateFormat = CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern
				End If

		End Select
	End Sub
End Class

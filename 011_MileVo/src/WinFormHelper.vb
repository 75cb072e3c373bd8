' Sets a DateTimePicker's custom format from a timeline's format. Daily and hourly timeline
' formats get a date-and-time pattern, while other formats and a missing timeline get the current
' culture's short date pattern.
Imports System.Globalization

Public Class WinFormHelper
	Public Shared Sub SetDatePickerControlFormat(existingTimeline As Timeline, dp As System.Windows.Forms.DateTimePicker)
		If existingTimeline IsNot Nothing Then
			' The format is lowercased first, so the comparison ignores case.
			Dim timelineFormat = existingTimeline.TimelineFormat.ToLower()
			If timelineFormat = "monthly & daily" OrElse timelineFormat = "daily" OrElse timelineFormat = "daily & hourly" OrElse timelineFormat = "hourly" Then
				Try
					dp.CustomFormat = "M/d/yy h:mm tt"
				Catch ex As Exception
					dp.CustomFormat = CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern & " " & CultureInfo.CurrentCulture.DateTimeFormat.ShortTimePattern
				End Try
			Else
				dp.CustomFormat = CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern
			End If
		Else
			dp.CustomFormat = CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern
		End If
	End Sub
End Class

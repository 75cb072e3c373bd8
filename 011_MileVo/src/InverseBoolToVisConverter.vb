' Maps a Boolean binding value to Visibility in reverse, so True collapses the element and False
' shows it. ConvertBack returns False for any input.
Imports System.Globalization
Imports System.Windows.Data
Imports System.Windows

Public Class InverseBoolToVisConverter
	Implements IValueConverter
	Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
		' A Nothing value converts to False here, which gives Visible.
		If CType(value, Boolean) Then
			Return Visibility.Collapsed
		Else
			Return Visibility.Visible
		End If
	End Function
	Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
		Return False
	End Function
End Class

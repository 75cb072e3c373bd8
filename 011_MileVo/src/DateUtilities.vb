''' <summary>
''' Date helpers that place a date within its calendar quarter: GetDayOfQuarter asks GetQuarter
''' which quarter the month is in, then counts days from that quarter's first day.
''' </summary>
Public Class DateUtilities
    'Determines the day within its quarter that a date falls on
    Shared Function GetDayOfQuarter(ByVal dt As Date) As Integer
        Dim dayOfQuarter As Integer

        dayOfQuarter = 1 'just a default value
        Select Case GetQuarter(dt)
            Case 1
                ' DateDiff counts whole days after the quarter's first day, so that day itself
                ' yields 0; for example Feb 15 gives 31 + 14 = 45.
                dayOfQuarter = DateDiff(DateInterval.Day, DateSerial(dt.Year, 1, 1), dt)
            Case 2
                dayOfQuarter = DateDiff(DateInterval.Day, DateSerial(dt.Year, 4, 1), dt)
            Case 3
                dayOfQuarter = DateDiff(DateInterval.Day, DateSerial(dt.Year, 7, 1), dt)
            Case 4
                dayOfQuarter = DateDiff(DateInterval.Day, DateSerial(dt.Year, 10, 1), dt)
        End Select
        Return dayOfQuarter
    End Function

    Shared Function GetQuarter(ByVal dt As Date) As Integer
        Select Case dt.Month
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

End Class

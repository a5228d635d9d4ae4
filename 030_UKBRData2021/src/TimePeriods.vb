''' <summary>
''' Converts between hours, days, weeks and months of a fixed 365-day year with no leap day. Hours 1
''' to 8760 map to days. Days 1 to 365 map to months through cumulative month lengths. Weeks map to
''' 7-day ranges of days, and week 53 covers only the last day.
''' </summary>
Public Module TimePeriods
    'Converts a day number of the year (1 - 365) to its corresponding month (1 - 12)
    Public Function GetMonthFromDayNo(day As Integer) As Integer
        Dim month As Integer
        ' February is always 28 days, so day 59 is the last day of month 2 and day 60 falls in
        ' month 3.
        Select Case day
            Case 1 To 31 : month = 1
            Case 32 To 59 : month = 2
            Case 60 To 90 : month = 3
            Case 91 To 120 : month = 4
            Case 121 To 151 : month = 5
            Case 152 To 181 : month = 6
            Case 182 To 212 : month = 7
            Case 213 To 243 : month = 8
            Case 244 To 273 : month = 9
            Case 274 To 304 : month = 10
            Case 305 To 334 : month = 11
            Case 335 To 365 : month = 12
            Case Else : Throw New ArgumentException("Day must be an integer between 1 and 365")
        End Select
        Return month
    End Function

    Public Function GetNoOfDaysInMonth(month As Integer) As Integer
        Dim days As Integer
        Select Case month
            Case 1, 3, 5, 7, 8, 10, 12 : days = 31
            Case 2 : days = 28
            Case 4, 6, 9, 11 : days = 30
            Case Else : Throw New ArgumentException("Month must be an integer between 1 and 12")
        End Select
        Return days
    End Function

    Public Function GetDayNoFromHour(hour As Integer) As Integer
        If hour < 1 Or hour > 8760 Then Throw New ArgumentException("hour must be an int between 1 and 8760")
        ' Subtracting 1 keeps each block of 24 hours on one day. Hour 24 gives 23/24, truncated to
        ' 0, so day 1. Hour 25 gives day 2, and hour 8760 gives day 365.
        Return Math.Truncate((hour - 1) / 24) + 1
    End Function

    Public Function GetStartDayAndEndDayForWeek(week) As WeekPeriod
        If week < 1 Or week > 53 Then Throw New ArgumentException("Week must be an integer between 1 and 53")
        Dim period As WeekPeriod = New WeekPeriod
        ' Week n starts on day 7(n−1)+1, so week 52 covers days 358 to 364.
        period.StartDay = ((week - 1) * 7) + 1
        ' Week 53 starts and ends on day 365, so it is a one-day period.
        If week = 53 Then
            period.EndDay = 365
        Else
            period.EndDay = week * 7
        End If
        Return period
    End Function
End Module

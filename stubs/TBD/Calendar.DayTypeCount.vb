' Stand-in for the host's TBD type library: the calendar (day types, 1-based, three to start with; days 1 to 365 each with a day type).
Partial Public Class Calendar
    Public Function GetDayTypeCount() As Integer
        Return dayTypesField.Count
    End Function
End Class

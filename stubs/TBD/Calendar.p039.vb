' Stand-in for the host's TBD type library: the number of day types (for 039).
Partial Public Class Calendar
    Public Function GetDayTypeCount() As Integer
        Return dayTypesField.Count
    End Function
End Class

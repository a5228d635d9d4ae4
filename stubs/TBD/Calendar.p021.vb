' Stand-in for the host's TBD type library: the rest of Calendar as the PCM builders use it.
Partial Public Class Calendar
    Public Function GetDayTypeCount() As Integer
        Return dayTypesField.Count
    End Function
End Class

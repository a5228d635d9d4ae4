' Stand-in for the host's TBD type library: all glazing values of a construction at once (element n is GetGlazingValues(n)).
Partial Public Class Construction
    Public Function GetGlazingValues() As Object
        Dim values(15) As Single
        For i = 0 To values.Length - 1
            values(i) = GetGlazingValues(i)
        Next
        Return values
    End Function
End Class

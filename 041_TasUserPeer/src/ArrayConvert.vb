''' <summary>
''' Turns the host's arrays, which may start at any index, into plain zero-based arrays that keep
''' each value at its index (an array indexed 1 to 8760 gives 8761 elements, element 0 empty).
''' </summary>
Public Class ArrayConvert
    Public Shared Function ConvertToZeroBasedArray(ByVal source As Object) As Single()
        Dim values As Array = CType(source, Array)
        Dim result(values.GetUpperBound(0)) As Single
        For i As Integer = Math.Max(values.GetLowerBound(0), 0) To values.GetUpperBound(0)
            result(i) = CSng(values.GetValue(i))
        Next
        Return result
    End Function
End Class

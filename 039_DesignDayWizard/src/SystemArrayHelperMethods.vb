''' <summary>
''' Returns the largest element of a one-dimensional numeric array, scanning between its bounds; a
''' Nothing or empty array gives Double.MinValue.
''' </summary>
Public Class SystemArrayHelperMethods

    Public Shared Function GetPeakValueFromSystemArrayOfDoubles(ByVal array As System.Array) As Double
        Dim p As Double = Double.MinValue
        If array Is Nothing OrElse array.Length = 0 Then Return p
        Dim l As Integer = array.GetLowerBound(0)
        Dim u As Integer = array.GetUpperBound(0)
        For i As Integer = l To u
            If p < array(i) Then p = CType(array(i), Double)
        Next
        Return p
    End Function
End Class

Option Strict On
Option Explicit On

Imports System.Runtime.CompilerServices

Public Module ArrayHelpers

    ''' <summary>
    ''' Compute monthly array from peak value
    ''' </summary>
    ''' <param name="val">Monthly value</param>
    ''' <returns>12 length array with same value</returns>
    <Extension>
    Public Function Produce12LengthArrayWithSameValue(val As Double) As Double()

        ' One entry per month, all twelve equal to val.
        Return New Double() {val, val, val, val, val, val, val, val, val, val, val, val}
    End Function

    ''' <summary>
    ''' multiplys all values in array
    ''' </summary>
    ''' <param name="array">The array to multiply</param>
    ''' <param name="val">The value to multiply by</param>
    ''' <returns>A new array where each element is multiplied by val</returns>
    ''' <exception cref="T:System.ArgumentNullException"></exception>
    <Extension>
    Public Function MultiplyBy(array As Double(), val As Double) As Double()
        If array Is Nothing Then Throw New ArgumentNullException(NameOf(array))
        ' An empty array is rejected with the same exception type as Nothing.
        If array?.Length = 0 Then Throw New ArgumentNullException(NameOf(array))

        ' A new array is filled, so the input array is left unchanged.
        Dim result As Double() = New Double(array.Length - 1) {}

        For i As Integer = 0 To array.Length - 1
            result(i) = array(i) * val
        Next

        Return result
    End Function
End Module

' Small numeric helpers: straight-line interpolation, used by the fan power curves, and an
' inclusive range test that first orders its bounds with the swap helper.
Option Explicit On
Option Strict On
Option Compare Binary
Imports System.Math

Public Module MathsFunctions
    ''' <summary>
    ''' Linear interpolation of x, x0, y0, x1, y1 are scalars.
    ''' </summary>
    Public Function LinearInterpolation(ByVal x As Double,
                                        ByVal x0 As Double, ByVal y0 As Double,
                                        ByVal x1 As Double, ByVal y1 As Double) As Double

        If x1 = x0 Then Throw New ArgumentException("x0 and x1 cannot be the same value.")

        Dim gradient As Double = (y1 - y0) / (x1 - x0)
        ' Also extrapolates beyond x0..x1. Example: x 0.66 between (0.6, 0.35) and (0.8, 0.65)
        ' gives 0.35 + 1.5 * 0.06 = 0.44.
        LinearInterpolation = y0 + (gradient * (x - x0))

    End Function
    Public Function IsInRange(ByVal no As Double,
                              ByVal lower As Double, ByVal upper As Double) As Boolean

        ' Reversed bounds are accepted, so IsInRange(5, 10, 0) is True.
        FlipValsIfLowerBiggerThanUpper(lower, upper)

        Return ((no >= lower) AndAlso (no <= upper))
    End Function
    Public Sub FlipValsIfLowerBiggerThanUpper(ByRef lower As Double, ByRef upper As Double)
        If upper >= lower Then Exit Sub

        'if strays through then need to flip these values
        Dim temp As Double = upper
        upper = lower
        lower = temp
    End Sub
End Module

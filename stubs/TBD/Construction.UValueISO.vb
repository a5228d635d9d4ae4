' Stand-in for the host's TBD type library: the construction's U-value for a surface tilt.
Partial Public Class Construction
    ''' <summary>U-value with ISO 6946 surface resistances for a surface at this tilt (degrees from horizontal):
    ''' horizontal heat flow (inside 0.13) for surfaces within 30 degrees of vertical, upward flow (0.10) otherwise.</summary>
    Public Function GetUValueISO(tilt As Integer) As Single
        Dim rsiTilt As Double = If(Math.Abs(tilt) >= 60, Rsi, 0.1)
        Return CSng(1 / (rsiTilt + LayersResistance() + Rse))
    End Function
End Class

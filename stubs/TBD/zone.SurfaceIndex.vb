' Stand-in for the host's TBD type library: the rest of zone as 041 uses it.
Partial Public Class zone
    ''' <summary>The number (from 0) of the zone's surface s; -1 when it is not one of them.</summary>
    Friend Function SurfaceIndex(s As zoneSurface) As Integer
        Return surfacesField.IndexOf(s)
    End Function
End Class

' Stand-in for the host's TAS3D 3D model library: one surface polygon of a zone, with its openings (the model's own record).
Friend Class Face
    Public Element As Element
    ''' <summary>The zone on the other side of an internal surface; Nothing for others.</summary>
    Public OtherZone As Zone
    ''' <summary>True for a surface bounded by the zone itself (adiabatic).</summary>
    Public Adiabatic As Boolean
    ''' <summary>True for the second side of an internal surface.</summary>
    Public Reversed As Boolean
    Public Points As New List(Of Double())
    Public ReadOnly Openings As New List(Of KeyValuePair(Of window, List(Of Double())))

    ''' <summary>Points from a (3, n) array of x, y, z rows.</summary>
    Public Shared Function PointsOf(coords As Double(,)) As List(Of Double())
        Dim pts As New List(Of Double())
        For i = 0 To coords.GetUpperBound(1)
            pts.Add(New Double() {coords(0, i), coords(1, i), coords(2, i)})
        Next
        Return pts
    End Function
End Class

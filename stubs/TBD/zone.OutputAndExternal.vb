' Stand-in for the host's TBD type library: a zone of the building (loads, design data).
Partial Public Class zone
    ''' <summary>1 when the zone's results are written by a simulation, 0 when not.</summary>
    <DataMember> Public Property output As Integer = 1
    ''' <summary>1 for an external zone (outside the building), 0 for a room.</summary>
    <DataMember> Public Property external As Integer
End Class

' Stand-in for the host's TBD type library: a zone's number in the building and its output flag (for 024).
Partial Public Class zone
    ''' <summary>The zone's place in the building, counted from 1 in the order of GetZone.</summary>
    <DataMember> Public Property number As Integer
    <DataMember> Public Property output As Boolean = True
End Class

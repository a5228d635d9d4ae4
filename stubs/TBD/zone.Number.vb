' Stand-in for the host's TBD type library: the rest of zone as 025 uses it.
Partial Public Class zone
    <DataMember> Public Property number As Integer
End Class

' Stand-in for the host's TBD type library: the rest of dayType as 030 uses it.
Partial Public Class dayType
    <DataMember> Public Property description As String = ""
End Class

' Stand-in for the host's TBD type library: the description of a day type (as 015 writes it).
Partial Public Class dayType
    <DataMember> Public Property description As String = ""
End Class

' Stand-in for the host's TBD type library: the description of a design day (as 015 writes it).
Partial Public Class DesignDay
    <DataMember> Public Property description As String = ""
End Class

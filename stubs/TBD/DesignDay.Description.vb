' Stand-in for the host's TBD type library: the rest of DesignDay as 030 uses it.
Partial Public Class DesignDay
    <DataMember> Public Property description As String = ""
End Class

' Stand-in for the host's TBD type library: a construction's description (for 024).
Partial Public Class Construction
    <DataMember> Public Property description As String = ""
End Class

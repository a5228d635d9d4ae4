' Stand-in for the host's TBD type library: the rest of zone as the PCM builders use it (external and output flags).
Partial Public Class zone
    <DataMember> Public Property external As Integer
    <DataMember> Public Property output As Integer
End Class

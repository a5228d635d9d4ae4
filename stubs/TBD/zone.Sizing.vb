' Stand-in for the host's TBD type library: whether a zone is sized for heating and cooling (for 039).
Partial Public Class zone
    <DataMember> Public Property sizeHeating As Integer
    <DataMember> Public Property sizeCooling As Integer
End Class

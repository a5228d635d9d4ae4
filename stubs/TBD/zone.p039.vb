' Stand-in for the host's TBD type library: a zone's flags: external (-1) or internal (0), output to the results (non-zero), sized for heating and cooling (for 039).
Partial Public Class zone
    <DataMember> Public Property external As Integer
    <DataMember> Public Property output As Integer = 1
    <DataMember> Public Property sizeHeating As Integer
    <DataMember> Public Property sizeCooling As Integer
End Class

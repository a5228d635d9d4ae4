' Stand-in for the host's TBD type library: the rest of Thermostat as 030 uses it.
Partial Public Class Thermostat
    <DataMember> Public Property radiantProportion As Single
End Class

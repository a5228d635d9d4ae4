' Stand-in for the host's TBD type library: an internal condition (its gains and thermostat).
Partial Public Class InternalCondition
    ''' <summary>1 when solar gains count in the mean radiant temperature.</summary>
    <DataMember> Public Property includeSolarInMRT As Integer
End Class

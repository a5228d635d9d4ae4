' Stand-in for the host's TBD type library: a zone group's design factors (for 039).
Partial Public Class ZoneGroup
    <DataMember> Public Property heatingDesignFactor As Single = 1
    <DataMember> Public Property coolingDesignFactor As Single = 1
End Class

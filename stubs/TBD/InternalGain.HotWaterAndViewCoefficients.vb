' Stand-in for the host's TBD type library: the rest of InternalGain as 027 writes it (hot water, view coefficients).
Partial Public Class InternalGain
    <DataMember> Public Property domesticHotWater As Single
    <DataMember> Public Property lightingViewCoefficient As Single
    <DataMember> Public Property occupantViewCoefficient As Single
    <DataMember> Public Property equipmentViewCoefficient As Single
End Class

' Stand-in for the host's TPD type library: refrigerant group (plant component joining DX coils and units to their outdoor unit).
Partial Public Class RefrigerantGroup
    Public Property Capacity As Double
    Public Property DesignDeltaT As Double
    Public Property DesignPressureDrop As Double
    Public Property DistributionEfficiency As New ProfileData
    Public Property PipeLength As New ProfileData
End Class

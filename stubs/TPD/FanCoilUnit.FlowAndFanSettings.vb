' Stand-in for the host's TPD type library: FanCoilUnit (zone component).
Partial Public Class FanCoilUnit
    Public Property DesignFlowRate As New SizedVariable
    Public Property MinimumFlowRate As New SizedVariable
    Public Property DesignFlowType As tpdFlowRateType
    Public Property MinimumFlowType As tpdFlowRateType
    Public Property ControlMethod As tpdFancoilControlMethod
    Public Property PartLoad As New ProfileData
    Public Property OverallEfficiency As New ProfileData
    Public Property BypassFactor As New ProfileData
    Public Property Pressure As Double
    Public Property HeatGainFactor As Double
    Public Property ZonePosition As tpdZoneComponentPosition
End Class

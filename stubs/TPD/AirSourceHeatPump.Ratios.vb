' Stand-in for the host's TPD type library: AirSourceHeatPump (plant component).
Partial Public Class AirSourceHeatPump
    Public Property HeatCoolDutyRatio As Double
    Public Property CoolCapPowRatio As Double
    Public Property HeatCapPowRatio As Double
    Public Property MaxDemFanRatio As Double
    Public Property HeatSizeFraction As Double
End Class

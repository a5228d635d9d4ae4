' Stand-in for the host's TPD type library: a combined heat and power unit (plant component).
Public Class CHP
    Inherits TPDComponentBase
    Implements PlantComponent

    Public Property Duty As New SizedVariable
    Public Property Efficiency As New ProfileData
    Public Property Setpoint As New ProfileData
    Public Property HeatPowerRatio As New ProfileData
    Public Property DesignDeltaT As Double
    Public Property Capacity As Double
    Public Property DesignPressureDrop As Double
End Class

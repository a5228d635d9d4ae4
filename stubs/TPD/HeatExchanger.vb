' Stand-in for the host's TPD type library: a heat exchanger (plant component).
Public Class HeatExchanger
    Inherits TPDComponentBase
    Implements PlantComponent

    Public Property SetpointPosition As tpdExchangerPosition
    Public Property BypassPosition As tpdExchangerPosition
    Public Property Setpoint As New ProfileData
    Public Property Setpoint2 As New ProfileData
    Public Property Efficiency As New ProfileData
    Public Property DesignPressureDrop1 As Double
    Public Property DesignPressureDrop2 As Double
End Class

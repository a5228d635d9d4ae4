' Stand-in for the host's TPD type library: WaterSourceChiller (plant component).
Partial Public Class WaterSourceChiller
    Public Property DesignPressureDrop1 As Double
    Public Property DesignPressureDrop2 As Double
    Public Property DesignDeltaT1 As Double
    Public Property DesignDeltaT2 As Double
    Public Property Setpoint As New ProfileData
    Public Property MotorEfficiency As New ProfileData
    Public Property ExchangerEfficiency As New ProfileData
    Public Property FreeCoolingType As tpdFreeCoolingType
    Public Property ExchCalcType As tpdExchangerCalcMethod
End Class

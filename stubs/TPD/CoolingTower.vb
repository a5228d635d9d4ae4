' Stand-in for the host's TPD type library: a cooling tower (plant component).
Public Class CoolingTower
    Inherits TPDComponentBase
    Implements PlantComponent

    Public Property MaxAirFlowRate As New SizedVariable
    Public Property HeatTransSurfArea As New SizedVariable
    Public Property DesignPressureDrop As Double
    Public Property AirWaterFlowRatio As Double
    Public Property MinAirFlowRate As Double
    Public Property FanMode2Ratio As Double
    Public Property DesignExternalWetbulb As Double
    Public Property DesignWaterFlowRate As Double
    Public Property MinSetPDeltaT As Double
    Public Property DesignSupplyTemp As Double
    Public Property DesignDeltaT As Double
    Public Property MinApproach As Double
    Public Property DesignApproach As Double
    Public Property DesignRange As Double
    Public Property Setpoint As New ProfileData
    Public Property FanSFP As New ProfileData
    Public Property FixedDesignCondition As Boolean
    Public Property FanSizingType As tpdSizedVariable
    Public Property WaterFlowSizingType As tpdSizedVariable
    Public Property DesignExternalWetbulbSource As tpdSizedVariable
    Public Property VariableFans As LOGICAL
End Class

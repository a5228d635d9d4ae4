' Stand-in for the host's TPD type library: the interface of HeatPump (members as the callers use them).
Public Interface IHeatPump
    Inherits PlantComponent

    ReadOnly Property HeatingCapacity As SizedVariable
    ReadOnly Property CoolingCapacity As SizedVariable
    ReadOnly Property HeatingPower As ProfileData
    ReadOnly Property CoolingPower As ProfileData
    Property Type As tpdHeatPumpType
    Property StandbyPower As Double
    Property HeatCoolDutyRatio As Double
    Property CoolCapPowRatio As Double
    Property HeatCapPowRatio As Double
    Property HeatSizeFraction As Double
    Property DesignDeltaT As Double
End Interface

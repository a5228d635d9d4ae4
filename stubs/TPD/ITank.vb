' Stand-in for the host's TPD type library: the interface of Tank (members as the callers use them).
Public Interface ITank
    Inherits PlantComponent

    ReadOnly Property AmbTemp As ProfileData
    ReadOnly Property Setpoint As ProfileData
    Property Height As Double
    Property InsConductivity As Double
    Property InsThickness As Double
    Property Volume As Double
    Property DesignPressureDrop1 As Double
    Property DesignPressureDrop2 As Double
    Property DesignPressureDrop3 As Double
    Property HeatExEff1 As Double
    Property HeatExEff2 As Double
    Property DefinedHeatLoss As Double
    Property Flags As Integer
End Interface

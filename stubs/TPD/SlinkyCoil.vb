' Stand-in for the host's TPD type library: a slinky ground coil (plant component).
Public Class SlinkyCoil
    Inherits TPDComponentBase
    Implements PlantComponent

    Public Property GroundConductivity As Double
    Public Property GroundDensity As Double
    Public Property GroundHeatCap As Double
    Public Property GroundSolarReflectance As Double
    Public Property LoopPitch As Double
    Public Property LoopWidth As Double
    Public Property PipeConductivity As Double
    Public Property PipeDiamIn As Double
    Public Property PipeDiamOut As Double
    Public Property TrenchDepth As Double
    Public Property TrenchLength As Double
End Class

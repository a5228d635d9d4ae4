' Stand-in for the host's TPD type library: the interface of GroundSource (members as the callers use them).
Public Interface IGroundSource
    Inherits PlantComponent

    Property Bhdiameter As Double
    Property Bhlength As Double
    Property GfunctionReferenceRatio As Double
    Property GroundConductivity As Double
    Property GroundDensity As Double
    Property GroundHeatCapacity As Double
    Property GroutConductivity As Double
    Property NumBoreholes As Integer
    Property PipeConductivity As Double
    Property PipeInDiameter As Double
    Property PipeOutDiameter As Double
    Property GroundTemp As Double
End Interface

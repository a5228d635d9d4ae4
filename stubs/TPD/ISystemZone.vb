' Stand-in for the host's TPD type library: the interface of SystemZone (members as the callers use them).
Public Interface ISystemZone
    Inherits SystemComponent

    Function AddRadiator() As Radiator
    ReadOnly Property FlowRate As SizedVariable
    Property MinimumFlowFraction As Double
End Interface

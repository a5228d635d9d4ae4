' Stand-in for the host's TPD type library: the interface of Damper (members as the callers use them).
Public Interface IDamper
    Inherits SystemComponent

    Property DesignPressureDrop As Double
    Property Capacity As Double
    Property DesignFlowType As tpdFlowRateType
    Property MinimumFlowType As tpdFlowRateType
    ReadOnly Property DesignFlowRate As SizedVariable
    ReadOnly Property MinimumFlowRate As SizedVariable
End Interface

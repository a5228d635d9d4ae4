' Stand-in for the host's TPD type library: the interface of Optimiser (members as the callers use them).
Public Interface IOptimiser
    Inherits SystemComponent

    Property DesignPressureDrop As Double
    Property MinFreshAirType As tpdFlowRateType
    Property DesignFlowType As tpdFlowRateType
End Interface

' Stand-in for the host's TPD type library: the interface of Fan (members as the callers use them).
Public Interface IFan
    Inherits SystemComponent

    Property DesignFlowType As tpdFlowRateType
    Property MinimumFlowType As tpdFlowRateType
    ReadOnly Property DesignFlowRate As SizedVariable
    ReadOnly Property MinimumFlowRate As SizedVariable
End Interface

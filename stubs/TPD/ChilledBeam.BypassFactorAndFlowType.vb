' Stand-in for the host's TPD type library: ChilledBeam (zone component).
Partial Public Class ChilledBeam
    Public Property BypassFactor As New ProfileData
    Public Property DesignFlowType As tpdFlowRateType
End Class

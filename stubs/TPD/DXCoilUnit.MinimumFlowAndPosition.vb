' Stand-in for the host's TPD type library: DX coil unit (zone component on a refrigerant group).
Partial Public Class DXCoilUnit
    Public Property MinimumFlowType As tpdFlowRateType
    Public Property MinimumFlowRate As New SizedVariable
    Public Property ZonePosition As tpdZoneComponentPosition
End Class

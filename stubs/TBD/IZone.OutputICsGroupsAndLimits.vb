' Stand-in for the host's TBD type library: the rest of the zone's interface as 004 calls it.
Partial Public Interface IZone
    ReadOnly Property output As Integer
    Function GetIC(index As Integer) As InternalCondition
    ReadOnly Property fixedConvectionCoefficient As Single
    ReadOnly Property facadeLength As Single
    Function GetUpperLimitForDeltaT() As Single
    Function GetLowerLimitForDeltaT() As Single
    Function GetZoneGroup(index As Integer) As ZoneGroup
End Interface

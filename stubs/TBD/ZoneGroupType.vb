' Stand-in for the host's TBD type library: zone group types, under the names 034 uses.
Public Enum ZoneGroupType
    ZoneGroupType_ZoneGroups = 0
    ZoneGroupType_HVACSystemGroups = 1
    ZoneGroupType_OutputGroups = 2
    ZoneGroupType_ZoneSets = 3
End Enum

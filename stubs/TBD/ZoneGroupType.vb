' Stand-in for the host's TBD type library: zone group types, under the names 034 and 043 use.
Public Enum ZoneGroupType
    ZoneGroupType_ZoneGroups = 0
    ZoneGroupType_HVACSystemGroups = 1
    ZoneGroupType_OutputGroups = 2
    ZoneGroupType_ZoneSets = 3
    HeatingNatural = 0
    HeatingMechanical = 1
    CoolingMechanical = 2
    HeatGain = 3
    ' the names 015 uses
    ZoneGroups = 0
    HVACGroups = 1
    zgHVAC = 1
    Output = 2
    ZoneSets = 3
    ' the names 004's zone group filter uses
    LivingType = 0
    NonLivingType = 1
    SmallZone = 2
    Tower = 3
End Enum

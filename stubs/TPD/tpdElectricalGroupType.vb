' Stand-in for the host's TPD type library: tpdElectricalGroupType (members are the names the callers use).
Public Enum tpdElectricalGroupType
    tpdEGTVentFans
    ET_Unknown
    ET_Fans
    ET_DirectElectric
    ElectricalGroupTypeDirectElectric
    ELEC_GROUP_NONE
    tpdElectricalGroupLighting
    tpdElectricalGroupOther
End Enum

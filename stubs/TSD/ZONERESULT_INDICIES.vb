' Stand-in for the host's TSD type library: zone result types under the names 009 uses (numbers of the series stored in ZoneData;
' lighting gain as tsdZoneArray.lightingGain).
Public Enum ZONERESULT_INDICIES
    ZRI_LIGHTGAINS = 7
    ZRI_GIBGainsOfficeEquip = 30
    ZRI_GIBGainsHallEquip = 31
    ZRI_FanEnergy = 32
End Enum

' Stand-in for the host's TSD type library: zone result types under the callers' names (numbers of the series stored in ZoneData).
Public Enum tsdZoneArray
    solarGain = 3
    heatingLoad = 5
    coolingLoad = 6
    lightingGain = 7
    infVentGain = 9
    airMovementGain = 10
    buildingHeatTransfer = 11
    externalConductionOpaque = 12
    externalConductionGlazing = 13
    occupantSensibleGain = 15
    equipmentSensibleGain = 16
End Enum

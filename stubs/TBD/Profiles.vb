' Stand-in for the host's TBD type library: the kinds of profile of internal gains and thermostats, under the callers' names.
Public Enum Profiles
    ' thermostat: 5 is the humidity upper limit (dehumidification), 6 the lower (humidification)
    ifDehumidSP = 5
    ifHumidSP = 6
    ' internal gains
    ticI = 7
    ifInfiltration = 7
    ticLG = 9
    ifLights = 9
    ticOSG = 10
    ifOccupant = 10
    ticOLG = 11
    ifOccupantRadToNode = 11
    ticESG = 12
    ifEquipSens = 12
    ticELG = 13
    ifEquipLat = 13
    ' upper-limit set point of the thermostat, ventilation of the gains (039's names)
    ticUL = 1
    ticV = 8
    ' the names 028 uses (heating set point the lower limit, cooling the upper)
    ptHeatingSetpoint = 0
    ptCoolingSetpoint = 1
    ptInfiltration = 7
    ptLighting = 9
    ptOccSensible = 10
    ptOccLatent = 11
    ptEquipmentSensible = 12
    ptEquipmentLatent = 13
End Enum

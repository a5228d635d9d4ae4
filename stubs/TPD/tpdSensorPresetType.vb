' Stand-in for the host's TPD type library: the preset a controller senses against (members are the names the callers use).
Public Enum tpdSensorPresetType
    SENSOR_PRESET_CONTROL_Abs_LIMIT_BOTH
    SENSOR_PRESET_CONTROL_Abs_LIMIT_HIGHALARM
    SENSOR_PRESET_CONTROL_Abs_LIMIT_LOWALARM
    spCoolSAT
    spHeatSAT
    spSelectZoneTC
    spSelectZoneTemp
    sptCooling
    sptHeating
    tpdCtrlSetpointOffCoil
    tpdCtrlSetpointSpace
    tpdHumiditySensor
    tpdLowerRef
    tpdMaximum
    tpdMinimum
    tpdOffcoil
    tpdSensorPresetCooling
    tpdSensorPresetCoolingLoad
    tpdSensorPresetCoolingSetpoint
    tpdSensorPresetDamperAirflowProportion
    tpdSensorPresetHeating
    tpdSensorPresetHeatingLoad
    tpdSensorPresetHeatingSetpoint
    tpdSensorPresetMax
    tpdSensorPresetOccupiedZoneOnly
    tpdSensorPresetTypeCooling
    tpdSensorPresetTypeHeating
    tpdSensorPresetTypeRADB
    tpdSensorPresetTypeSpaceDB
    tpdSensorPresetTypeUserDefinedBool
    tpdSensorPresetTypeZoneFlag
    tpdTempSensor
    tpdUseDefaultSensorValue
    tpd_SPR_ExtractionRateProportionalCool
    tpd_SPR_HeatingProportionalCool
End Enum

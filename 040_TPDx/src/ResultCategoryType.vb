'''<summary>Results category enums.</summary>
Public Enum ResultCategoryType
    ''' <summary>
    ''' No member has an explicit value, so members count up from 0 in declaration order, with
    ''' BoilerHeatingConsumption as 0. Inserting or reordering members shifts every later value.
    ''' </summary>
    BoilerHeatingConsumption
    CHPHeatingConsumption
    CHPGeneratedElec
    ChillerCoolingConsumption
    HeatGroupDemand
    CoolGroupDemand
    DHWGroupDemand
    ElecGroupDemand
    PumpDemand
    SHWGenerated
    PVGenerated
    TurbineGenerated
    HeatingDemand
    CoolingDemand
    BoilerDHWConsumption
    CHPDHWConsumption
    TankTemperature
    CHPCoolingConsumption
    FuelGroupDemand
    Fans
    RACEvap_HEATING
    RACEvap_CoolingSYSTEM
    HWGEN_DHWSTORAGE
    PLANTBOILER_GROUP
    SOLARDRY_GROUP
    CVHC_SOURCE
    TankStorageLoss
End Enum

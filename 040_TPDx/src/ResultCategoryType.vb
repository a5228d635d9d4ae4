'''<summary>Results category enums.</summary>
Public Enum ResultCategoryType
    ''' <summary>
    ''' Members take implicit values from 0 in declaration order, so inserting one renumbers every
    ''' later member.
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
End Enum

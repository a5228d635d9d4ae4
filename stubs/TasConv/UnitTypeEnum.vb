' Stand-in for the host's TasConv type library: unit kinds.
Public Enum UnitTypeEnum
    kTemperatureUnitType = 11
End Enum

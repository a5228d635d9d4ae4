' Stand-in for the host's TasConv type library: unit kinds.
Public Enum UnitTypeEnum
    kTemperatureUnitType = 21
End Enum

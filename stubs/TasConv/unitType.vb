' Stand-in for the host's TasConv type library: unit codes under the names 039's weather page uses.
Public Enum unitType
    temperature = 21
    irradiation = 71
    uPower = 101
    uEfficiency = 0
    tdPercentage = 0
End Enum

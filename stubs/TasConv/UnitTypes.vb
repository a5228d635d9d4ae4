' Stand-in for the host's TasConv type library: unit codes under the names 039's report nodes use.
Public Enum UnitTypes
    Temparature = 21
    Temperature_Difference = 22
    Wind_Speed = 31
    Radiation = 71
End Enum

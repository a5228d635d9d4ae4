' Stand-in for the host's TPD type library: tpdFuelSourceType (members are the names the callers use).
Public Enum tpdFuelSourceType
    Electricity = 1
End Enum

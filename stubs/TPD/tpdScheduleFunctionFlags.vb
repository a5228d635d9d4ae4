' Stand-in for the host's TPD type library: tpdScheduleFunctionFlags (members are the names the callers use).
Public Enum tpdScheduleFunctionFlags
    tpdScheduleFunctionOccupancy = 1
    tpdScheduleFunctionSystem = 2
    tpdScheduleFunctionZones = 4
End Enum

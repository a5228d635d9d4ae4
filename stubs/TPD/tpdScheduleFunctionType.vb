' Stand-in for the host's TPD type library: tpdScheduleFunctionType (members are the names the callers use).
Public Enum tpdScheduleFunctionType
    tpdFunctionOccupancy
    SCHF_PERIOD
    SCHF_DAILY
    ssAbsolute
    tpdScheduleController
    tpdScheduleCoil
End Enum

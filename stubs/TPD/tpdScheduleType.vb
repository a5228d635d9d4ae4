' Stand-in for the host's TPD type library: tpdScheduleType (members are the names the callers use).
Public Enum tpdScheduleType
    tpdSchedOccupancy
    SCHT_MULTISTORE
    stYearly
    tpdAHUSchedule
End Enum

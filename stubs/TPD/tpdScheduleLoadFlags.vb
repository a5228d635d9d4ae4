' Stand-in for the host's TPD type library: tpdScheduleLoadFlags (members are the names the callers use).
Public Enum tpdScheduleLoadFlags
    slHeat = 1
End Enum

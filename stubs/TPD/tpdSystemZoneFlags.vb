' Stand-in for the host's TPD type library: tpdSystemZoneFlags (members are the names the callers use).
Public Enum tpdSystemZoneFlags
    tpdSystemZoneFlagLoop = 1
End Enum

' Stand-in for the host's TPD type library: tpdHRCFlags (members are the names the callers use).
Public Enum tpdHRCFlags
    tpdHRCPumpControlType = 1
End Enum

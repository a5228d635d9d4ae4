' Stand-in for the host's TPD type library: tpdMultiBoilerFlags (members are the names the callers use).
Public Enum tpdMultiBoilerFlags
    tpdMultiBoilerFlagNoAutosize = 1
    tpdMultiBoilerFlagDHWBoiler = 2
End Enum

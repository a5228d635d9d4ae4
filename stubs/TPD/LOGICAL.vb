' Stand-in for the host's TPD type library: LOGICAL (members are the names the callers use).
Public Enum LOGICAL
    tpdTrue = -1
End Enum

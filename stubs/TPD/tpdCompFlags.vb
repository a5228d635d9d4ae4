' Stand-in for the host's TPD type library: tpdCompFlags (members are the names the callers use).
Public Enum tpdCompFlags
    tpdFlag_ExcludeFromAEEEBR = 1
End Enum

' Stand-in for the host's TPD type library: tpdResultVectorType, the kind of results a results set lists (names as the callers use them).
Public Enum tpdResultVectorType
    tpdConsumption = 1
End Enum

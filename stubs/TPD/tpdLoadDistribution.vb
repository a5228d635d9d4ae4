' Stand-in for the host's TPD type library: tpdLoadDistribution (members are the names the callers use).
Public Enum tpdLoadDistribution
    LD_Unknown
End Enum

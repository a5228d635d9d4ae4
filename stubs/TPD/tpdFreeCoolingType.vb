' Stand-in for the host's TPD type library: tpdFreeCoolingType (members are the names the callers use).
Public Enum tpdFreeCoolingType
    tpdFC_Economizer
End Enum

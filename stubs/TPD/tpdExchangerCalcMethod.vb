' Stand-in for the host's TPD type library: tpdExchangerCalcMethod (members are the names the callers use).
Public Enum tpdExchangerCalcMethod
    tpdEC_F_NTU_Method
End Enum

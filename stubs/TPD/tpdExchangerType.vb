' Stand-in for the host's TPD type library: tpdExchangerType (members named as the callers name them).
Public Enum tpdExchangerType
    ID_UNITARY_ZONE = 0
End Enum

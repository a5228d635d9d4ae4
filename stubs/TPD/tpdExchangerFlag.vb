' Stand-in for the host's TPD type library: tpdExchangerFlag (members are the names the callers use).
Public Enum tpdExchangerFlag
    exhCondenserUnit = 1
    tpdExchangerFlagDemandExceedCapacity = 2
    tpdExchangerFlagTestZeroFlow = 4
End Enum

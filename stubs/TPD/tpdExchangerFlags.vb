' Stand-in for the host's TPD type library: tpdExchangerFlags (members are the names the callers use).
Public Enum tpdExchangerFlags
    tpdExchangerFlagPerimeter = 1
    tpdExchangerHasBypassDamper = 2
    tpdExchangerTempCtrl = 4
    tpdExchangerHeatCtrl = 8
    tpdTSDNormallyOpen = 16
    tpdTSDNormallyClosed = 32
    bmHasCasing = 64
    tpdExchFrostControl = 128
    tpdExchFrost = 256
End Enum

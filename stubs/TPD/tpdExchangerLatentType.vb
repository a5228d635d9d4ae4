' Stand-in for the host's TPD type library: tpdExchangerLatentType (members named as the callers name them).
Public Enum tpdExchangerLatentType
    ID_LATENT_RECOVERY = 1
    tpdExchLatExchangeEnthalpies = 2
    tpdExchLatConstEfficiency = 3
    SI_ExchLatEnth = 4
    SI_ExchLatNone = 5
End Enum

' Stand-in for the host's TPD type library: tpdExchangerLatentType (members named as the callers name them).
Public Enum tpdExchangerLatentType
    ID_LATENT_RECOVERY = 1
End Enum

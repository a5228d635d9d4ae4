' Stand-in for the host's TPD type library: energy centre option flags, under the names the callers use.
Public Enum tpdEnergyCentreFlags
    tpdECPrTank = 1
End Enum

' Stand-in for the host's TPD type library: tpdPlantFlowFlag (members are the names the callers use).
Public Enum tpdPlantFlowFlag
    flpowExchBypass = 1
End Enum

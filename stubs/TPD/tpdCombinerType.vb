' Stand-in for the host's TPD type library: how hourly values are combined over a period (names as the callers use them).
Public Enum tpdCombinerType
    tpdCombinerNone = 0
    CombinerTypeNone = 0
    tpdCombinerTypeNone = 0
    tpdHOURLYCOMBINER = 0
    tpdUseFirst = 0
    ctSystemComponent = 0
    tpdC_Conditioned = 0
    tpdSum = 1
    dnSum = 1
    tpdAdd = 1
    tpdCombinerTypeSum = 1
    tpdCombinerTypeTotal = 1
    tpdCombinerType_Sum = 1
    tpdResults_Sum_ = 1
    tpdCombinerTypeMax = 2
    tpdCombinerTypeAve = 3
End Enum

' Stand-in for the host's TPD type library: tpdFlowRateType (members named as the callers name them).
Public Enum tpdFlowRateType
    ID_DSN_FLOW_VARIABLE = 0
    tpdFlowRateTypeCoilMaximum = 1
    tpdFlowRateType_FanTotal = 2
End Enum

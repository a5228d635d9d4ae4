' Stand-in for the host's TPD type library: tpdSizeFlowMethod (members are the names the callers use).
Public Enum tpdSizeFlowMethod
    tpdApplyFlowFractionOfFanFlow
    tpdSizeFlowFromFreshAir
    tpdSizeFlowFromDeltaT
    tpdSizeFlowFraction
    tpdSizeMinVentilation
    tpdSizeFromAirChanges
    tpdSizeLitresPerSecPerMetreSq
    tpdSizeFlowMethodPerM2
    tpdSizeFlowSummerBest
    tpdSizeFlow
    tpdSizeFlowSummerBestAreaAverage
    tpdSizeFlowSummerUnitFresh
    tpdFmSystem
    tpdSizeFlowFixedLoadDerived
    tpdSizeFlowVolumetricRate
    tpdSizeFlowPerArea
    tpdSizeFlowFractionOfParentFlow
    tpdSizeFlowMethodUseTotalOA
    tpdSizeFlowManual
    tpdSizeFlowMinFreshAir
    tpdSizeFlowACH
End Enum

' Stand-in for the host's TPD type library: tpdHeatPumpType (members named as the callers name them).
Public Enum tpdHeatPumpType
    ComData = 0
    HeatPump = 1
    HiHeatPump = 2
    MonoSplit = 3
    VRVHeatPump = 4
    tpdHVRFBC = 5
    tpdHeatPumpCentrifugalChiller = 6
    tpdHeatPumpElectric = 7
    tpdHeatPumpSingleSplit = 8
    tpdHeatPumpTypeHVRFBC = 9
    tpdHeatPumpTypeMultiSplit = 10
    tpdHeatPumpTypeSingleSplit = 11
    tpdHeatPumpTypeVRF = 12
    tpdHeatPumpTypeVRFBC = 13
    tpdHeatPumpVSDChiller = 14
    tpdMulitSplit = 15
    tpdSingleSplit = 16
    tpdVRF = 17
    tpdVRFBC = 18
End Enum

' Stand-in for the host's TAS3D 3D model library: daylight calculation accuracy, under the names its callers use (016's C# copy of t3d* stays out of the build).
Public Enum DaylightAccuracyType
    t3dNoBounce = 1
    t3dOneBounce = 2
    t3dPreview = 3
    t3dFactors = 4
    t3dDetailed = 5
    DaylightAccuracyType_NoBounce = t3dNoBounce
    DaylightAccuracyType_OneBounce = t3dOneBounce
    daQuickScan = 6
    daPreview = t3dPreview
    daDaylightFactors = t3dFactors
    daDetailed = t3dDetailed
    DaylightAccuracyType_Free = 7
    DaylightAccuracyType_Standard = 8
    DaylightAccuracyType_Accurate = 9
    DAY_DAYLIGHT_ACCURACY_AVERAGE = 10
    DaylightAccuCalibrationRough = 11
    Wiz_Accuracy = 12
End Enum

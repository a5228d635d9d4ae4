' Stand-in for the host's TAS3D 3D model library: the sky cloudiness of a daylight calculation, under the names its callers use.
Public Enum DaylightSkyCloudiness
    t3dClear = 1
    t3dOvercast = 2
    t3dUniform = 3
    CLEAR = t3dClear
    CLOUDY = t3dOvercast
    UNIFORM = t3dUniform
    TYPICAL = 4
    CIE_CLEAR_SKY = t3dClear
    daylightSkyClear = t3dClear
    daylightSkyOvercast = t3dOvercast
    daylightOvercast = t3dOvercast
    DaylightSkyCloudiness_Clear = t3dClear
    DaylightSkyCloudiness_Overcast = t3dOvercast
    DaylightSkyCloudiness_Uniform = t3dUniform
    DaylightSkyCloudiness_Intermediate = 7
    dlCloud_Dynamic = 5
    CloudinessCalibrationClearDay = 6
End Enum

' Stand-in for the host's TAS3D 3D model library: whether a daylight calculation takes sky, sun or both, under the names its callers use.
Public Enum DaylightSunSky
    t3dSkyOnly = 1
    t3dSunOnly = 2
    t3dSunAndSky = 3
    SKY_AND_SUN = t3dSunAndSky
    daylightWithSun = t3dSunAndSky
    Smooth = 4
    dlSky_Dynamic = 5
    DaylightSunSkyCalibrationSkyOnly = t3dSkyOnly
    DaylightSunSkyCalibrationSkyandSunRadiance = t3dSunAndSky
End Enum

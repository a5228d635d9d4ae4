' Stand-in for the host's TAS3D 3D model library: the sky model of a daylight calculation, under the names its callers use.
Public Enum DaylightSkyType
    t3dCIESky = 1
    psCIE = t3dCIESky
    psIESNA = 2
    DAY_GENERAL_SKY = 3
End Enum

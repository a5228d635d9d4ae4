' Stand-in for the host's TBD type library: zone surface types, under the callers' names (0 exposed, 1 ground, 2 internal link within the zone, 3 link to another zone, 4 adiabatic).
Public Enum SurfaceType
    ltEXTERIOR_WALL = 0
    tbdWall = 0
    ltUNDERGROUND_WALL = 1
    ltINTERIOR_WALL = 2
    ltROOF_CEILING = 3
    ltEXTERIOR_FLOOR = 4
    ' the names 025 uses
    stWall = 0
    stSurfaceLoss = 1
    stLink = 2
    stCircumstance = 3
    stInternal = 4
    stShading = 5
    ' the names 041 uses
    SurfaceType_INTERIOR = 8
    SurfaceType_OPENING = 9
    SurfaceTypeOpaque = 10
    SurfaceTypeSurfaceComposite = 11
    ' the names 028 uses
    stExternal = 0
    stGround = 1
    stPartition = 2
    ' the name 009 uses
    tbdExposed = 0
    ' the names 015 uses
    sTypeExternal = 0
    tbdGround = 1
    tbdSTYPInternal = 2
    tbdLink = 3
    tbdSTYPunlinked = 3
    tbdNullLink = 4
    tbdShade = 5
End Enum

' Stand-in for the host's TBD type library: zone surface types, under the callers' names (0 exposed, 1 ground, 2 internal link within the zone, 3 link to another zone, 4 adiabatic).
Public Enum SurfaceType
    ltEXTERIOR_WALL = 0
    tbdWall = 0
    ltUNDERGROUND_WALL = 1
    ltINTERIOR_WALL = 2
    ltROOF_CEILING = 3
    ltEXTERIOR_FLOOR = 4
    SurfaceType_INTERIOR = 8
    SurfaceType_OPENING = 5
    SurfaceTypeOpaque = 6
    SurfaceTypeSurfaceComposite = 7
End Enum

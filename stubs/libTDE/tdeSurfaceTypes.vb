' Stand-in for the host's libTDE type library: zone surface types as the TBD stand-in numbers them (0 exposed, 1 ground, 2 internal link within the zone, 3 link to another zone, 4 adiabatic).
Public Enum tdeSurfaceTypes
    Exposed = 0
    Ground = 1
    InteriorWall = 2
    InteriorFloor = 3
    Null = 4
End Enum

' Stand-in for the host's TBD type library: the surface-type constants (the values of SurfaceType: 0 exposed, 1 ground, 2 internal, 3 link to another zone, 4 adiabatic).
Namespace Constants
    Public Enum TSurfaceType
        tstExternalWall = 0
        tstUndergroundWall = 1
        tstInteriorWall = 2
        tstLink = 3
        tstAdiabatic = 4
    End Enum
End Namespace

''' <summary>
''' Holds shared enums; implicit ones count from 0, so SurfaceType's default is ExteriorNonRes
''' rather than Unassigned, while WeightedUValueObjType starts at 1, leaving its default 0 unnamed.
''' </summary>
Public Enum regYear
    reg2007
    reg2010
    reg2013
    reg2016
End Enum

Public Enum ZoneCategory

    Residential

    NonResidential

End Enum

Public Enum SurfaceType

    ExteriorNonRes

    ExteriorRes

    SemiExterior

    Internal

    Unassigned

End Enum

Public Enum NPOType
Proposed = 0
Baseline0 = 1
Baseline90 = 2
Baseline180 = 3
Baseline270 = 4
Budget = 5
End Enum

Public Enum WeightedUValueObjType

    Roof = 1

    WallsAboveGrade = 2

    WallsBelowGrade = 3

    SemiHeatedExteriorEnvelope = 4

    Floors = 5

    SlabOnGradeFloors = 6

    OpaqueDoors = 7

    VerticalGlazing = 8

    Skylight = 9

    AllExteriorElements = 10

End Enum

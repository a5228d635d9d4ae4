' Stand-in for the host's TBD type library: construction types (1 opaque, 2 glazing).
Public Enum ConstructionTypes
    ltCONSTR_OPAQUE = 1
    ltCONSTR_GLAZING = 2
    tcdOpaqueConstruction = 1
    tcdTransparentConstruction = 2
    tbdExternalWall = 1
    tbdConstructionTransparent = 2
    tbd_transparent = 2
    ctBasic = 1
    ctOpaque = 1
    ctGlazing = 2
    ConstructionType_Transparent = 2
    tbdTransparentConstruction = 2
    tbdCTYPAdvanced = 3
End Enum

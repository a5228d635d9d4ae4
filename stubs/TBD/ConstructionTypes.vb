' Stand-in for the host's TBD type library: construction types (1 opaque, 2 glazing).
Public Enum ConstructionTypes
    ltCONSTR_OPAQUE = 1
    ltCONSTR_GLAZING = 2
    tcdTransparentConstruction = 2
End Enum

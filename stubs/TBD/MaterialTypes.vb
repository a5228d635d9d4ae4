' Stand-in for the host's TBD type library: material types as the callers name them (1 insulating, 2 non-insulating, 4 gas or air).
Public Enum MaterialTypes
    tbdInsulating = 1
    tbdNonInsulating = 2
    tbdGas = 4
    tbdAir = 4
    ' the names of the newer library: opaque (1, and 2 alike), the transparent solid (3), gas (4), liquid (5)
    MaterialType_Opaque = 1
    MaterialType_Solid = 3
    MaterialType_Gas = 4
    MaterialType_Liquid = 5
End Enum

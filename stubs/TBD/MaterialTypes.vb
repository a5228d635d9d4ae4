' Stand-in for the host's TBD type library: material types as the callers name them (1 insulating, 2 non-insulating, 4 gas or air).
Public Enum MaterialTypes
    tbdInsulating = 1
    tbdNonInsulating = 2
    tbdGas = 4
    tbdAir = 4
End Enum

' Stand-in for the host's TasConv type library: UnitMeasure, unit codes under the names the TPDx parts use (codes of the converter's table where it has the quantity).
Public Enum UnitMeasure
    Velocity = 32
End Enum

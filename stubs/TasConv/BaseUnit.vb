' Stand-in for the host's TasConv type library: BaseUnit, unit codes under the names the TPDx parts use (codes of the converter's table where it has the quantity).
Public Enum BaseUnit
    Irradiance = 71
End Enum

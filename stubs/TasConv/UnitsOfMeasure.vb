' Stand-in for the host's TasConv type library: UnitsOfMeasure, unit codes under the names the TPDx parts use (codes of the converter's table where it has the quantity).
Public Enum UnitsOfMeasure
    utilNone = 0
    utilAngle = 51
    utilArea = 81
    utilSolarCoeffSI = 52
    utilSolarReflectance = 53
    utilThermalTransmittanceSI = 131
End Enum

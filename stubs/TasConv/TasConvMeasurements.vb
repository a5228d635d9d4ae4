' Stand-in for the host's TasConv type library: TasConvMeasurements, unit codes under the names the TPDx parts use (codes of the converter's table where it has the quantity).
Public Enum TasConvMeasurements
    UnitsLength = 41
End Enum

' Stand-in for the host's TasConv type library: MeasurementType, unit codes under the names 002 uses (codes of the converter's table).
Public Enum MeasurementType
    tasAREA = 81
    tasVOLUME = 82
End Enum

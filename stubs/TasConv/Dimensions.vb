' Stand-in for the host's TasConv type library: Dimensions, unit codes under the names the TPDx parts use (codes of the converter's table where it has the quantity).
Public Enum Dimensions
    PercentNoValue = 0
    DryBulbTemp = 21
    Temperature = 22
    Power = 101
End Enum

' Stand-in for the host's TasConv type library: CONV_DI, unit codes under the names the TPDx parts use (codes of the converter's table where it has the quantity).
Public Enum CONV_DI
    TCV_QTY_NONE = 0
    TCV_QTY_RATIO = 1
    TCV_QTY_LOAD = 101
End Enum

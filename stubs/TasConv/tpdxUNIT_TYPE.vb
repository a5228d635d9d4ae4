' Stand-in for the host's TasConv type library: tpdxUNIT_TYPE, unit codes under the names the TPDx parts use (codes of the converter's table where it has the quantity).
Public Enum tpdxUNIT_TYPE
    ILU_UNIT_TYPE_POWER = 101
End Enum

' Stand-in for the host's TasConv type library: tpdUnits, unit codes under the names the TPDx parts use (codes of the converter's table where it has the quantity).
Public Enum tpdUnits
    tpd_default = -1
End Enum

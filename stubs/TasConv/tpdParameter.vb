' Stand-in for the host's TasConv type library: tpdParameter, unit codes under the names the TPDx parts use (codes of the converter's table where it has the quantity).
Public Enum tpdParameter
    tpd_kLengthUser = 41
End Enum

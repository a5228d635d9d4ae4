' Stand-in for the host's TasConv type library: tpdProfileDataType, unit codes under the names the TPDx parts use (codes of the converter's table where it has the quantity).
Public Enum tpdProfileDataType
    tpdProfileDataNdp22 = 22
    tpdProfileDataNdp104 = 104
    tpdProfileDataNdp151 = 151
    tpdProfileDataNdp153 = 153
    tpdProfileDataNdp201 = 201
    tpdProfileDataNdp212 = 212
    tpdProfileDataNdp213 = 213
End Enum

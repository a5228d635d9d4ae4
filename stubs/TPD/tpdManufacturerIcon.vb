' Stand-in for the host's TPD type library: tpdManufacturerIcon (members named as the callers name them).
Public Enum tpdManufacturerIcon
    IDX_MANUFACTURER_MITSUBISHI = 0
    IDX_MANUFACTURER_TAS = 1
    IDX_MANUFACTURER_UNKNOWN = 2
    IDX_MANUFACTURER_ZALMEZO = 3
End Enum

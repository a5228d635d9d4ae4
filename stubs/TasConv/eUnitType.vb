' Stand-in for the host's TasConv type library: eUnitType, unit codes under the names the TPDx parts use (codes of the converter's table where it has the quantity).
Public Enum eUnitType
    ut_Circulation_Pipe_Length = 41
    ut_Power_Heat_Gain_Profile = 101
End Enum

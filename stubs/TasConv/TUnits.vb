' Stand-in for the host's TasConv type library: the unit systems.
Public Enum TUnits
    ut_SI = 0
    ut_IP = 1
End Enum

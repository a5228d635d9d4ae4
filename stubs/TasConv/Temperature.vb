' Stand-in for the host's TasConv type library: temperature unit codes.
Public Enum Temperature
    TC_C = 21
End Enum

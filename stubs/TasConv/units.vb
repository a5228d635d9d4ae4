' Stand-in for the host's TasConv type library: unit codes under the lower-case name 040's optimiser uses.
Public Enum units
    percentage = 0
End Enum

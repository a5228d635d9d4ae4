' Stand-in for the host's TasConv type library: the creatable class of a unit.
Public Class TasUnitClass
    Inherits TasUnit
End Class

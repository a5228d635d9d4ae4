' Stand-in for the host's TPD type library: the interface of HeatingCoil (members as the callers use them).
Public Interface IHeatingCoil
    Inherits SystemComponent

    ReadOnly Property MaximumOffcoil As ProfileData
End Interface

' Stand-in for the host's TPD type library: the interface of CoolingCoil (members as the callers use them).
Public Interface ICoolingCoil
    Inherits SystemComponent

    ReadOnly Property MinimumOffcoil As ProfileData
End Interface

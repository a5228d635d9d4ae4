' Stand-in for the host's TPD type library: the interface of DXCoil (members as the callers use them).
Public Interface IDXCoil
    Inherits SystemComponent

    ReadOnly Property MinimumOffcoil As ProfileData
End Interface

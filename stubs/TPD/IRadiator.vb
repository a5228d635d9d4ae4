' Stand-in for the host's TPD type library: the interface of Radiator (members as the callers use them).
Public Interface IRadiator
    Inherits ZoneComponent

    ReadOnly Property Duty As SizedVariable
End Interface

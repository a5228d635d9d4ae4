' Stand-in for the host's TPD type library: the interface of ZoneLoad (members as the callers use them).
Public Interface IZoneLoad
    Inherits ITPDComponent

    ReadOnly Property FloorArea As Double
End Interface

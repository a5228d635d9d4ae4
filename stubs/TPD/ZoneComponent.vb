' Stand-in for the host's TPD type library: a component inside a system zone.
Public Interface ZoneComponent
    Inherits SystemComponent
End Interface

' Stand-in for the host's TPD type library: a component of an air-side system.
Public Interface SystemComponent
    Inherits ITPDComponent
End Interface

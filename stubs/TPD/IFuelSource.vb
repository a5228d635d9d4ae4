' Stand-in for the host's TPD type library: the interface of FuelSource (members as the callers use them).
Public Interface IFuelSource
    Inherits ITPDComponent
End Interface

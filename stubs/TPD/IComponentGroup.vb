' Stand-in for the host's TPD type library: the interface of ComponentGroup (members as the callers use them).
Public Interface IComponentGroup
    Inherits SystemComponent

    Function GetComponent(index As Integer) As SystemComponent
    Sub SetMultiplicity(count As Integer)
End Interface

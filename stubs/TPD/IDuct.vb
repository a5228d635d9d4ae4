' Stand-in for the host's TPD type library: the interface of Duct (members as the callers use them).
Public Interface IDuct
    Inherits SystemComponent

    Sub AddNode(x As Integer, y As Integer)
End Interface

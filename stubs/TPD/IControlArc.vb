' Stand-in for the host's TPD type library: the interface of ControlArc (members as the callers use them).
Public Interface IControlArc
    Inherits ITPDComponent

    Sub AddNode(x As Integer, y As Integer)
    Property ControlPort As Integer
End Interface

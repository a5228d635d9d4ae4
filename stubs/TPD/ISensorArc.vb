' Stand-in for the host's TPD type library: the interface of SensorArc (members as the callers use them).
Public Interface ISensorArc
    Inherits ITPDComponent

    Sub AddNode(x As Integer, y As Integer)
    Property SensorPort As Integer
End Interface

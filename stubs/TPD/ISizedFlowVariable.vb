' Stand-in for the host's TPD type library: the interface of SizedVariable (members as the callers use them).
Public Interface ISizedFlowVariable
    Inherits ISizedVariable

    Property SizeValue1 As Double
    Property SizeValue2 As Double
End Interface

' Stand-in for the host's TPD type library: the interface of Exchanger (members as the callers use them).
Public Interface IExchanger
    Inherits SystemComponent

    Property Flags As Integer
End Interface

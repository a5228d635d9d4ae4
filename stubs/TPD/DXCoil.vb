' Stand-in for the host's TPD type library: DXCoil (system component).
Public Class DXCoil
    Inherits TPDComponentBase
    Implements SystemComponent
End Class

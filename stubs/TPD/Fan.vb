' Stand-in for the host's TPD type library: Fan (system component).
Public Class Fan
    Inherits TPDComponentBase
    Implements SystemComponent
End Class

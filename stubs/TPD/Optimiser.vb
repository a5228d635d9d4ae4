' Stand-in for the host's TPD type library: Optimiser (system component).
Public Class Optimiser
    Inherits TPDComponentBase
    Implements SystemComponent
End Class

' Stand-in for the host's TPD type library: Exchanger (system component).
Public Class Exchanger
    Inherits TPDComponentBase
    Implements SystemComponent
End Class

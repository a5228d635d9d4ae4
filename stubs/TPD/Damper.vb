' Stand-in for the host's TPD type library: Damper (system component).
Public Class Damper
    Inherits TPDComponentBase
    Implements SystemComponent

    Public Property DesignPressureDrop As Double
End Class

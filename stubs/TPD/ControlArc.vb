' Stand-in for the host's TPD type library: the arc from a controller to what it drives (a component or a chained controller).
Public Class ControlArc
    Inherits TPDConnectionBase
End Class

' Stand-in for the host's TPD type library: the arc from a controller to what it senses.
Public Class SensorArc
    Inherits TPDConnectionBase
End Class

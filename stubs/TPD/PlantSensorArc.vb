' Stand-in for the host's TPD type library: the arc from a plant controller to what it senses.
Public Class PlantSensorArc
    Inherits SensorArc
End Class

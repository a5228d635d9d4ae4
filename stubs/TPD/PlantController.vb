' Stand-in for the host's TPD type library: a controller of a plant room.
Public Class PlantController
    Inherits Controller

    Public Property SetbackBand As Double
    Public Property SetbackGradient As Double
    Public Property SetbackMax As Double
    Public Property SetbackMin As Double
    Public Property SetbackSetpoint As Double
End Class

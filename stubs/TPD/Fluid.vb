' Stand-in for the host's TPD type library: the fluid in a pipe.
Public Class Fluid
    Public Property Name As String = "Water"
    Public Property SpecificHeatCapacity As Double = 4186 ' J/(kg K)
End Class

' Stand-in for the host's TPD type library: a fuel source of the energy centre.
Public Class FuelSource
    Public Property Name As String = ""
End Class

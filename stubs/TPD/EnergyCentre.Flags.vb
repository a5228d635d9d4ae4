' Stand-in for the host's TPD type library: the energy centre (plant rooms and the results sets used).
Partial Public Class EnergyCentre
    Public Property Flags As Integer
End Class

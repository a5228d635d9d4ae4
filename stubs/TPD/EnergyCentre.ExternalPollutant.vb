' Stand-in for the host's TPD type library: the energy centre's external pollutant level (its value is handed to the plant simulation).
Partial Public Class EnergyCentre
    Public Property ExternalPollutant As New ProfileData
End Class

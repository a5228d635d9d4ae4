' Stand-in for the host's TPD type library: the energy centre's external pollutant value, as 043 reads it.
Partial Public Class EnergyCentre
    Public ReadOnly Property ExternalPollutant As New ProfileData()
End Class

' Stand-in for the host's TBD type library: Thermostat as IThermostat (004 reaches it through the interface).
Partial Public Class Thermostat
    Implements IThermostat

    Private Function IThermostat_GetProfile(kind As Integer) As profile Implements IThermostat.GetProfile
        Return GetProfile(kind)
    End Function
End Class

' Stand-in for the host's TBD type library: a thermostat's interface, under the name 004 casts to.
Public Interface IThermostat
    Function GetProfile(kind As Integer) As profile
End Interface

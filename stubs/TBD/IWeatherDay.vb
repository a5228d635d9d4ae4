' Stand-in for the host's TBD type library: the interface of a weather day (hours 1 to 24).
Public Interface IWeatherDay
    ReadOnly Property globalRadiation(hour As Integer) As Single
    ReadOnly Property diffuseRadiation(hour As Integer) As Single
End Interface

' Stand-in for the host's TBD type library: the interface of a weather year (days 1 to 365).
Public Interface IWeatherYear
    Function weatherDays(day As Integer) As IWeatherDay
End Interface

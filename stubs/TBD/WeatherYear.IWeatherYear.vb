' Stand-in for the host's TBD type library: a weather year through its interface (for 024).
Partial Public Class WeatherYear
    Implements IWeatherYear

    Private Function IWeatherYear_weatherDays(day As Integer) As IWeatherDay Implements IWeatherYear.weatherDays
        Return weatherDays(day)
    End Function
End Class

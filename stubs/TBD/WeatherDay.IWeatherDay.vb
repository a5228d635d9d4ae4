' Stand-in for the host's TBD type library: a weather day through its interface (for 024).
Partial Public Class WeatherDay
    Implements IWeatherDay

    Private ReadOnly Property IWeatherDay_globalRadiation(hour As Integer) As Single Implements IWeatherDay.globalRadiation
        Get
            Return globalRadiation(hour)
        End Get
    End Property

    Private ReadOnly Property IWeatherDay_diffuseRadiation(hour As Integer) As Single Implements IWeatherDay.diffuseRadiation
        Get
            Return diffuseRadiation(hour)
        End Get
    End Property
End Class

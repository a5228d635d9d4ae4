' Stand-in for the host's GALDAVIA weather library: one day of a weather year, hours 1 to 24 of its series.
Public Class WeatherDay
    Implements IWeatherDay

    Private ReadOnly yearField As WeatherYear
    Private ReadOnly dayField As Integer

    Friend Sub New(year As WeatherYear, day As Integer)
        yearField = year
        dayField = day
    End Sub

    Private Function Index(hour As Integer) As Integer
        If hour < 1 OrElse hour > 24 Then Throw New ArgumentOutOfRangeException("hour")
        Return (dayField - 1) * 24 + hour - 1
    End Function

    Default Public Property globalRadiation(hour As Integer) As Single Implements IWeatherDay.globalRadiation
        Get
            Return yearField.Series(WeatherYear.GlobalRadiationSeries)(Index(hour))
        End Get
        Set(value As Single)
            yearField.Series(WeatherYear.GlobalRadiationSeries)(Index(hour)) = value
        End Set
    End Property

    Public Property diffuseRadiation(hour As Integer) As Single Implements IWeatherDay.diffuseRadiation
        Get
            Return yearField.Series(WeatherYear.DiffuseRadiationSeries)(Index(hour))
        End Get
        Set(value As Single)
            yearField.Series(WeatherYear.DiffuseRadiationSeries)(Index(hour)) = value
        End Set
    End Property

    Public Property cloudCover(hour As Integer) As Single Implements IWeatherDay.cloudCover
        Get
            Return yearField.Series(WeatherYear.CloudCoverSeries)(Index(hour))
        End Get
        Set(value As Single)
            yearField.Series(WeatherYear.CloudCoverSeries)(Index(hour)) = value
        End Set
    End Property

    Public Property dryBulb(hour As Integer) As Single Implements IWeatherDay.dryBulb
        Get
            Return yearField.Series(WeatherYear.DryBulbSeries)(Index(hour))
        End Get
        Set(value As Single)
            yearField.Series(WeatherYear.DryBulbSeries)(Index(hour)) = value
        End Set
    End Property

    Public Property humidity(hour As Integer) As Single Implements IWeatherDay.humidity
        Get
            Return yearField.Series(WeatherYear.HumiditySeries)(Index(hour))
        End Get
        Set(value As Single)
            yearField.Series(WeatherYear.HumiditySeries)(Index(hour)) = value
        End Set
    End Property

    Public Property windSpeed(hour As Integer) As Single Implements IWeatherDay.windSpeed
        Get
            Return yearField.Series(WeatherYear.WindSpeedSeries)(Index(hour))
        End Get
        Set(value As Single)
            yearField.Series(WeatherYear.WindSpeedSeries)(Index(hour)) = value
        End Set
    End Property

    Public Property windDirection(hour As Integer) As Single Implements IWeatherDay.windDirection
        Get
            Return yearField.Series(WeatherYear.WindDirectionSeries)(Index(hour))
        End Get
        Set(value As Single)
            yearField.Series(WeatherYear.WindDirectionSeries)(Index(hour)) = value
        End Set
    End Property

End Class

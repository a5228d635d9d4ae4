' Stand-in for the host's TBD type library: one day of the weather year, hours 1 to 24 of its series.
Public Class WeatherDay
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

    Default Public Property globalRadiation(hour As Integer) As Single
        Get
            Return yearField.seriesField(WeatherYear.GlobalRadiationSeries)(Index(hour))
        End Get
        Set(value As Single)
            yearField.seriesField(WeatherYear.GlobalRadiationSeries)(Index(hour)) = value
        End Set
    End Property

    Public Property diffuseRadiation(hour As Integer) As Single
        Get
            Return yearField.seriesField(WeatherYear.DiffuseRadiationSeries)(Index(hour))
        End Get
        Set(value As Single)
            yearField.seriesField(WeatherYear.DiffuseRadiationSeries)(Index(hour)) = value
        End Set
    End Property

    Public Property cloudCover(hour As Integer) As Single
        Get
            Return yearField.seriesField(WeatherYear.CloudCoverSeries)(Index(hour))
        End Get
        Set(value As Single)
            yearField.seriesField(WeatherYear.CloudCoverSeries)(Index(hour)) = value
        End Set
    End Property

    Public Property dryBulb(hour As Integer) As Single
        Get
            Return yearField.seriesField(WeatherYear.DryBulbSeries)(Index(hour))
        End Get
        Set(value As Single)
            yearField.seriesField(WeatherYear.DryBulbSeries)(Index(hour)) = value
        End Set
    End Property

    Public Property humidity(hour As Integer) As Single
        Get
            Return yearField.seriesField(WeatherYear.HumiditySeries)(Index(hour))
        End Get
        Set(value As Single)
            yearField.seriesField(WeatherYear.HumiditySeries)(Index(hour)) = value
        End Set
    End Property

    Public Property windSpeed(hour As Integer) As Single
        Get
            Return yearField.seriesField(WeatherYear.WindSpeedSeries)(Index(hour))
        End Get
        Set(value As Single)
            yearField.seriesField(WeatherYear.WindSpeedSeries)(Index(hour)) = value
        End Set
    End Property

    Public Property windDirection(hour As Integer) As Single
        Get
            Return yearField.seriesField(WeatherYear.WindDirectionSeries)(Index(hour))
        End Get
        Set(value As Single)
            yearField.seriesField(WeatherYear.WindDirectionSeries)(Index(hour)) = value
        End Set
    End Property
End Class

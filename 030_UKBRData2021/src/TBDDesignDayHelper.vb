Public Class TBDDesignDayHelper

    ''' <summary>
    ''' Sets hourly dry-bulb temperatures in a TBD weather day object to a specific value.
    ''' For heating design sizing.
    ''' </summary>
    ''' <param name="weatherDay">A TBD weather day object.</param>
    ''' <param name="temp">The hourly temperature.</param>
    Public Shared Sub SetupHeatingDesignSizingWeather(ByRef weatherDay As TBD.WeatherDay, temp As Double)
        If weatherDay Is Nothing Then Throw New ArgumentNullException(NameOf(weatherDay))
        If temp < -50 Or temp > 100 Then Throw New ArgumentException($"{NameOf(temp)} must be a number between -50 and 100.")

        ' Weather hours are indexed 1 to 24. Radiation and cloud are zeroed so that only the fixed
        ' dry-bulb temperature, 100 humidity and a constant wind of 3.0 at direction 0 drive the
        ' day.
        For i As Integer = 1 To 24
            weatherDay.globalRadiation(i) = 0
            weatherDay.diffuseRadiation(i) = 0
            weatherDay.cloudCover(i) = 0
            weatherDay.dryBulb(i) = temp
            weatherDay.humidity(i) = 100
            weatherDay.windSpeed(i) = 3.0
            weatherDay.windDirection(i) = 0
        Next
    End Sub
End Class

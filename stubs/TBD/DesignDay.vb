' Stand-in for the host's TBD type library: one design day: its name, repetitions, day of the year, day type and 24 hours of weather.
<DataContract(IsReference:=True)>
Public Class DesignDay
    <DataMember> Public Property name As String = ""
    <DataMember> Public Property repetitions As Integer = 1
    <DataMember> Public Property yearDay As Integer = 1
    <DataMember> Private dayTypeField As dayType
    ' one day's worth of each weather series
    <DataMember> Private weatherField As New WeatherYear() With {.Series = Enumerable.Range(0, WeatherYear.SeriesCount).Select(Function(i) New Single(23) {}).ToArray()}

    Public Function GetWeatherDay() As WeatherDay
        Return weatherField.weatherDays(1)
    End Function

    Public Sub SetDayType(dt As dayType)
        dayTypeField = dt
    End Sub

    Public Function GetDayType() As dayType
        Return dayTypeField
    End Function
End Class

' Stand-in for the host's GALDAVIA weather library: a weather year of 365 days (8760 hours) with its metadata.
Imports System.Globalization
Imports System.Xml.Linq

Public Class WeatherYear
    Implements IWeatherYear

    Public Const Days As Integer = 365
    Public Const Hours As Integer = Days * 24

    ' Annual parameter numbers (GetAnnualParameter): the hourly series of the year.
    Public Const DryBulbSeries As Integer = 0
    Public Const HumiditySeries As Integer = 1
    Public Const GlobalRadiationSeries As Integer = 2
    Public Const DiffuseRadiationSeries As Integer = 3
    Public Const CloudCoverSeries As Integer = 4
    Public Const WindSpeedSeries As Integer = 5
    Public Const WindDirectionSeries As Integer = 6
    Private Shared ReadOnly SeriesNames As String() = {"dryBulb", "humidity", "globalRadiation", "diffuseRadiation", "cloudCover", "windSpeed", "windDirection"}

    Friend ReadOnly Series As Single()() = New Single(SeriesNames.Length - 1)() {}

    Public Sub New()
        For i = 0 To Series.Length - 1
            Series(i) = New Single(Hours - 1) {}
        Next
    End Sub

    Public Property name As String = "" Implements IWeatherYear.name
    Public Property description As String = "" Implements IWeatherYear.description
    Public Property latitude As Single Implements IWeatherYear.latitude
    Public Property longitude As Single Implements IWeatherYear.longitude
    Public Property timeZone As Single Implements IWeatherYear.timeZone
    Public Property year As Integer Implements IWeatherYear.year
    Public Property groundTemperature As Single Implements IWeatherYear.groundTemperature
    Public Property altitude As Single Implements IWeatherYear.altitude

    ''' <summary>Day 1 to 365; Nothing outside.</summary>
    Public Function weatherDays(day As Integer) As WeatherDay Implements IWeatherYear.weatherDays
        If day < 1 OrElse day > Days Then Return Nothing
        Return New WeatherDay(Me, day)
    End Function

    ''' <summary>The hourly series numbered WID (see the constants) as an array indexed 1 to 8760.</summary>
    Public Function GetAnnualParameter(WID As Integer) As Object
        Dim values = Array.CreateInstance(GetType(Single), {Hours}, {1})
        For h = 0 To Hours - 1
            values.SetValue(Series(WID)(h), h + 1)
        Next
        Return values
    End Function

    ''' <summary>A hex digest of the hourly data, equal for years holding the same values.</summary>
    Public Function CalculateDataChecksum() As String
        Using md5 = System.Security.Cryptography.MD5.Create()
            Dim bytes As New List(Of Byte)
            For Each s In Series
                For Each v In s
                    bytes.AddRange(BitConverter.GetBytes(v))
                Next
            Next
            Return BitConverter.ToString(md5.ComputeHash(bytes.ToArray())).Replace("-", "").ToLowerInvariant()
        End Using
    End Function

    Friend Function ToXml() As XElement
        Dim c = CultureInfo.InvariantCulture
        Dim e As New XElement("WeatherYear",
            New XAttribute("name", name), New XAttribute("description", description),
            New XAttribute("latitude", latitude.ToString("R", c)), New XAttribute("longitude", longitude.ToString("R", c)),
            New XAttribute("timeZone", timeZone.ToString("R", c)), New XAttribute("year", year.ToString(c)),
            New XAttribute("groundTemperature", groundTemperature.ToString("R", c)), New XAttribute("altitude", altitude.ToString("R", c)))
        For i = 0 To Series.Length - 1
            e.Add(New XElement("Series", New XAttribute("name", SeriesNames(i)),
                String.Join(" ", Series(i).Select(Function(v) v.ToString("R", c)))))
        Next
        Return e
    End Function

    Friend Shared Function FromXml(e As XElement) As WeatherYear
        Dim c = CultureInfo.InvariantCulture
        Dim wy As New WeatherYear
        wy.name = CStr(e.Attribute("name"))
        wy.description = CStr(e.Attribute("description"))
        wy.latitude = Single.Parse(CStr(e.Attribute("latitude")), c)
        wy.longitude = Single.Parse(CStr(e.Attribute("longitude")), c)
        wy.timeZone = Single.Parse(CStr(e.Attribute("timeZone")), c)
        wy.year = Integer.Parse(CStr(e.Attribute("year")), c)
        wy.groundTemperature = Single.Parse(CStr(e.Attribute("groundTemperature")), c)
        wy.altitude = Single.Parse(CStr(e.Attribute("altitude")), c)
        For Each s In e.Elements("Series")
            Dim i = Array.IndexOf(SeriesNames, CStr(s.Attribute("name")))
            If i < 0 Then Continue For
            Dim parts = s.Value.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
            For h = 0 To Math.Min(parts.Length, Hours) - 1
                wy.Series(i)(h) = Single.Parse(parts(h), c)
            Next
        Next
        Return wy
    End Function

End Class

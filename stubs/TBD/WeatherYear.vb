' Stand-in for the host's TBD type library: a weather year of a building (location, 365 days of hourly series).
<DataContract(IsReference:=True)>
Public Class WeatherYear
    ' Series numbers (SetAnnualParameter): 0 dry bulb, 1 humidity, 2 global radiation, 3 diffuse radiation, 4 cloud cover, 5 wind speed, 6 wind direction.
    Friend Const SeriesCount As Integer = 7

    <DataMember> Public Property name As String = ""
    <DataMember> Public Property description As String = ""
    <DataMember> Public Property latitude As Single
    <DataMember> Public Property longitude As Single
    <DataMember> Public Property timeZone As Single
    <DataMember> Public Property altitude As Single
    <DataMember> Public Property groundTemperature As Single
    <DataMember> Public Property year As Integer
    <DataMember> Friend Series As Single()() = Enumerable.Range(0, SeriesCount).Select(Function(i) New Single(8759) {}).ToArray()

    ''' <summary>Day 1 to 365; Nothing outside.</summary>
    Public Function weatherDays(day As Integer) As WeatherDay
        If day < 1 OrElse day > 365 Then Return Nothing
        Return New WeatherDay(Me, day)
    End Function

    ''' <summary>Takes the hourly series numbered WID from an array of 8760 values (any lower bound).</summary>
    Public Sub SetAnnualParameter(values As Object, WID As Integer)
        Dim arr = CType(values, Array)
        Dim lb = arr.GetLowerBound(0)
        For h = 0 To 8759
            Series(WID)(h) = CSng(arr.GetValue(lb + h))
        Next
    End Sub
End Class

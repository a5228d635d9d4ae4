' Stand-in for the host's TSD type library: one zone's results; each result type is an hourly series
' stored in the document (1 dry bulb, 2 mean radiant, 14 occupancy, 17 humidity ... as the callers number them).
Imports System.Globalization

Public Class ZoneData

    Private ReadOnly _series As New SortedDictionary(Of Integer, Single())

    Public Property name As String = ""
    Public Property zoneGUID As String = ""
    Public Property floorArea As Single

    ''' <summary>The 24 hourly values of one day (day 1 = hours 1 to 24), indexed 1 to 24.</summary>
    Public Function GetDailyZoneResult(day As Integer, resultType As Integer) As Object
        Dim hours As Single() = Nothing
        _series.TryGetValue(resultType, hours)
        Dim result = Array.CreateInstance(GetType(Single), New Integer() {24}, New Integer() {1})
        For h = 1 To 24
            Dim hourOfYear = (day - 1) * 24 + h
            If hours IsNot Nothing AndAlso hourOfYear <= hours.Length Then result.SetValue(hours(hourOfYear - 1), h)
        Next
        Return result
    End Function

    ' ---- stand-in's own API ----
    ''' <summary>Stores an hourly series for a result type (hour 1 first), as a simulation would.</summary>
    Public Sub SetHourlyZoneResult(resultType As Integer, hourlyValues As Single())
        _series(resultType) = CType(hourlyValues.Clone(), Single())
    End Sub

    Friend Function ToXml() As XElement
        Return New XElement("ZoneData", New XAttribute("name", name), New XAttribute("zoneGUID", zoneGUID),
            New XAttribute("floorArea", floorArea.ToString("R", CultureInfo.InvariantCulture)),
            _series.Select(Function(s) New XElement("Series", New XAttribute("n", s.Key),
                String.Join(" ", s.Value.Select(Function(v) v.ToString("R", CultureInfo.InvariantCulture))))), DetailsXml())
    End Function

    Friend Shared Function FromXml(el As XElement) As ZoneData
        Dim z As New ZoneData With {.name = CStr(el.Attribute("name")), .zoneGUID = CStr(el.Attribute("zoneGUID")),
            .floorArea = Single.Parse(CStr(el.Attribute("floorArea")), CultureInfo.InvariantCulture)}
        For Each s In el.Elements("Series")
            z._series(CInt(s.Attribute("n"))) = s.Value.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries).Select(Function(v) Single.Parse(v, CultureInfo.InvariantCulture)).ToArray()
        Next
        z.ReadDetails(el)
        Return z
    End Function
End Class

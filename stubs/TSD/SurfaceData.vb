' Stand-in for the host's TSD type library: one surface of a zone's results: its building element, area and hourly series (result types as the callers number them: 9 heat conducted into the zone).
Imports System.Globalization

Public Class SurfaceData
    Private ReadOnly _series As New SortedDictionary(Of Integer, Single())

    Public Property BEName As String = ""
    Public Property area As Single

    ''' <summary>Hour 1 first; 0 for an hour or series never written.</summary>
    Public Function GetHourlySurfaceResult(hour As Integer, resultType As Integer) As Single
        Dim hours As Single() = Nothing
        If _series.TryGetValue(resultType, hours) AndAlso hour >= 1 AndAlso hour <= hours.Length Then Return hours(hour - 1)
        Return 0
    End Function

    ' ---- stand-in's own API ----
    Public Sub SetHourlySurfaceResult(resultType As Integer, hourlyValues As Single())
        _series(resultType) = CType(hourlyValues.Clone(), Single())
    End Sub

    Friend Function ToXml() As XElement
        Return New XElement("SurfaceData", New XAttribute("BEName", BEName),
            New XAttribute("area", area.ToString("R", CultureInfo.InvariantCulture)),
            _series.Select(Function(s) New XElement("Series", New XAttribute("n", s.Key),
                String.Join(" ", s.Value.Select(Function(v) v.ToString("R", CultureInfo.InvariantCulture))))))
    End Function

    Friend Shared Function FromXml(el As XElement) As SurfaceData
        Dim s As New SurfaceData With {.BEName = CStr(el.Attribute("BEName")), .area = Single.Parse(CStr(el.Attribute("area")), CultureInfo.InvariantCulture)}
        For Each x In el.Elements("Series")
            s._series(CInt(x.Attribute("n"))) = x.Value.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries).Select(Function(v) Single.Parse(v, CultureInfo.InvariantCulture)).ToArray()
        Next
        Return s
    End Function
End Class

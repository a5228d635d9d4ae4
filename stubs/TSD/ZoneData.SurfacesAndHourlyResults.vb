' Stand-in for the host's TSD type library: a zone's volume, its surfaces and single hourly results (for 039).
Imports System.Globalization

Partial Public Class ZoneData
    Private ReadOnly _surfaces As New List(Of SurfaceData)

    Public Property volume As Single

    ''' <summary>Hour 1 first; 0 for an hour or series never written.</summary>
    Public Function GetHourlyZoneResult(hour As Integer, resultType As Integer) As Single
        Dim hours As Single() = Nothing
        If _series.TryGetValue(resultType, hours) AndAlso hour >= 1 AndAlso hour <= hours.Length Then Return hours(hour - 1)
        Return 0
    End Function

    ''' <summary>1-based; Nothing past the last surface.</summary>
    Public Function GetSurfaceData(index As Integer) As SurfaceData
        If index < 1 OrElse index > _surfaces.Count Then Return Nothing
        Return _surfaces(index - 1)
    End Function

    ' ---- stand-in's own API ----
    Public Function AddSurfaceData(beName As String, area As Single) As SurfaceData
        Dim s As New SurfaceData With {.BEName = beName, .area = area}
        _surfaces.Add(s)
        Return s
    End Function

    Private Function DetailsXml() As Object()
        Return New Object() {New XAttribute("volume", volume.ToString("R", CultureInfo.InvariantCulture)), _surfaces.Select(Function(s) s.ToXml())}
    End Function

    Private Sub ReadDetails(el As XElement)
        If el.Attribute("volume") IsNot Nothing Then volume = Single.Parse(CStr(el.Attribute("volume")), CultureInfo.InvariantCulture)
        For Each s In el.Elements("SurfaceData")
            _surfaces.Add(SurfaceData.FromXml(s))
        Next
    End Sub
End Class

' Stand-in for the host's TPD type library: a zone of a system (its zone loads and zone components).
Partial Public Class SystemZone
    ''' <summary>Serves a zone load of the document's results: the system zone holds its own copy (name, GUID, sizes, occupied hours).</summary>
    Public Function AddZoneLoad(load As ZoneLoad) As ZoneLoad
        Dim served As ZoneLoad = AddZoneLoad(load.Name, load.GUID)
        served.FloorArea = load.FloorArea
        served.Volume = load.Volume
        If load.Series.ContainsKey(ZoneLoad.OccupiedHoursSeries) Then served.Series(ZoneLoad.OccupiedHoursSeries) = load.Series(ZoneLoad.OccupiedHoursSeries)
        Return served
    End Function
End Class

' Stand-in for the host's TPD type library: a zone of a system (its zone loads and zone components).
Partial Public Class SystemZone
    ''' <summary>Serves a zone load of the document's results: the system zone holds its own copy (name, GUID, sizes).</summary>
    Public Function AddZoneLoad(load As ZoneLoad) As ZoneLoad
        Dim served As ZoneLoad = AddZoneLoad(load.Name, load.GUID)
        served.FloorArea = load.FloorArea
        served.Volume = load.Volume
        Return served
    End Function
End Class

' Stand-in for the host's TSD type library: the results of one simulation (days simulated, building, zone groups).
Public Class SimulationData

    Private ReadOnly _building As New BuildingData
    Private ReadOnly _groups As New List(Of ZoneDataGroup)

    Public Property firstDay As Integer = 1
    Public Property lastDay As Integer = 365

    Public Function GetBuildingData() As BuildingData
        Return _building
    End Function

    ''' <summary>1-based; Nothing past the last group.</summary>
    Public Function GetZoneDataGroup(index As Integer) As ZoneDataGroup
        If index < 1 OrElse index > _groups.Count Then Return Nothing
        Return _groups(index - 1)
    End Function

    ' ---- stand-in's own API ----
    Public Function AddZoneDataGroup(name As String) As ZoneDataGroup
        Dim g As New ZoneDataGroup With {.name = name}
        _groups.Add(g)
        Return g
    End Function

    Friend Function ToXml() As XElement
        Return New XElement("TSD", New XAttribute("firstDay", firstDay), New XAttribute("lastDay", lastDay), New XAttribute("buildingPath", buildingPath),
            _building.ToXml(),
            _groups.Select(Function(g) New XElement("ZoneDataGroup", New XAttribute("name", g.name),
                g.Zones.Select(Function(z) New XElement("Member", New XAttribute("zoneGUID", z.zoneGUID))))), DesignXml())
    End Function

    Friend Shared Function FromXml(el As XElement) As SimulationData
        Dim s As New SimulationData With {.firstDay = CInt(el.Attribute("firstDay")), .lastDay = CInt(el.Attribute("lastDay")), .buildingPath = If(CStr(el.Attribute("buildingPath")), "")}
        s._building.ReadXml(el.Element("BuildingData"))
        s.ReadDesignXml(el)
        For Each g In el.Elements("ZoneDataGroup")
            Dim grp = s.AddZoneDataGroup(CStr(g.Attribute("name")))
            For Each m In g.Elements("Member")
                grp.AddZoneData(s._building.Zones.First(Function(z) z.zoneGUID = CStr(m.Attribute("zoneGUID"))))
            Next
        Next
        Return s
    End Function
End Class

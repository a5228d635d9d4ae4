' Stand-in for the host's TSD type library: building results (its zones).
Public Class BuildingData

    Friend ReadOnly Zones As New List(Of ZoneData)

    Public ReadOnly Property zoneCount As Integer
        Get
            Return Zones.Count
        End Get
    End Property

    ''' <summary>1-based; Nothing past the last zone.</summary>
    Public Function GetZoneData(index As Integer) As ZoneData
        If index < 1 OrElse index > Zones.Count Then Return Nothing
        Return Zones(index - 1)
    End Function

    ' ---- stand-in's own API ----
    Public Function AddZoneData(name As String, zoneGUID As String, floorArea As Single) As ZoneData
        Dim z As New ZoneData With {.name = name, .zoneGUID = zoneGUID, .floorArea = floorArea}
        Zones.Add(z)
        Return z
    End Function

    Friend Function ToXml() As XElement
        Return New XElement("BuildingData", Zones.Select(Function(z) z.ToXml()))
    End Function

    Friend Sub ReadXml(el As XElement)
        For Each z In el.Elements("ZoneData")
            Zones.Add(ZoneData.FromXml(z))
        Next
    End Sub
End Class

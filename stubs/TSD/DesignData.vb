' Stand-in for the host's TSD type library: the results of one design day (heating or cooling): its name, first day and its zones' results.
Public MustInherit Class DesignData
    Friend ReadOnly Zones As New List(Of ZoneData)

    Public Property name As String = ""
    Public Property firstDay As Integer = 1

    ''' <summary>1-based, in the order of the building's zones; Nothing past the last zone.</summary>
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
        Return New XElement(Me.GetType().Name, New XAttribute("name", name), New XAttribute("firstDay", firstDay), Zones.Select(Function(z) z.ToXml()))
    End Function

    Friend Sub ReadXml(el As XElement)
        name = CStr(el.Attribute("name"))
        firstDay = CInt(el.Attribute("firstDay"))
        For Each z In el.Elements("ZoneData")
            Zones.Add(ZoneData.FromXml(z))
        Next
    End Sub
End Class

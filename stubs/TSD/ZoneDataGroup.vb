' Stand-in for the host's TSD type library: a named group of zones.
Public Class ZoneDataGroup

    Friend ReadOnly Zones As New List(Of ZoneData)

    Public Property name As String = ""

    ''' <summary>1-based; Nothing past the last zone.</summary>
    Public Function GetZoneData(index As Integer) As ZoneData
        If index < 1 OrElse index > Zones.Count Then Return Nothing
        Return Zones(index - 1)
    End Function

    ' ---- stand-in's own API ----
    Public Sub AddZoneData(zone As ZoneData)
        Zones.Add(zone)
    End Sub
End Class

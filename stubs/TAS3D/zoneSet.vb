' Stand-in for the host's TAS3D 3D model library: a named set of zones.
Public Class zoneSet
    Friend building As Building
    Friend ReadOnly Zones As New List(Of Zone)

    Public Property name As String = ""
    Public Property description As String = ""

    ''' <summary>Adds a new zone to the building, in this set.</summary>
    Public Function AddZone() As Zone
        Dim z As New Zone With {.building = building, .zoneSet = Me, .name = "Zone " & (building.Zones.Count + 1)}
        building.Zones.Add(z)
        Zones.Add(z)
        Return z
    End Function

    ''' <summary>Removes the set; its zones stay in the building.</summary>
    Public Sub Delete()
        building.ZoneSets.Remove(Me)
        For Each z In Zones
            z.zoneSet = Nothing
        Next
    End Sub
End Class

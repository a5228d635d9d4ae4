' Stand-in for the host's TBD type library: the building of a document (internal conditions, zones, schedules).
Partial Public Class Building
    Implements IBuilding

    Private Function IBuilding_FindZoneNoCreate(zoneGuid As String) As zone Implements IBuilding.FindZoneNoCreate
        Return FindZoneNoCreate(zoneGuid)
    End Function

    ''' <summary>The zone of that GUID; Nothing when there is none.</summary>
    Public Function FindZone(zoneGuid As String) As zone
        Return FindZoneNoCreate(zoneGuid)
    End Function

    ''' <summary>The first zone group of that name; Nothing when there is none.</summary>
    Public Function GetZoneGroupByName(groupName As String) As ZoneGroup
        Return zoneGroupsField.FirstOrDefault(Function(g) g.name = groupName)
    End Function
End Class

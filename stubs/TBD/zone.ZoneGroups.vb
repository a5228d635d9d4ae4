' Stand-in for the host's TBD type library: a zone of the building (loads, design data).
Partial Public Class zone
    Implements IZone

    <DataMember> Private zoneGroupsField As New List(Of ZoneGroup)

    ''' <summary>The zone groups holding this zone, 0-based in the order it was inserted; Nothing past the last one.</summary>
    Public Function GetZoneGroup(index As Integer) As ZoneGroup
        If zoneGroupsField Is Nothing OrElse index < 0 OrElse index >= zoneGroupsField.Count Then Return Nothing
        Return zoneGroupsField(index)
    End Function

    Friend Sub JoinGroup(g As ZoneGroup, join As Boolean)
        If zoneGroupsField Is Nothing Then zoneGroupsField = New List(Of ZoneGroup)
        If join Then
            If Not zoneGroupsField.Contains(g) Then zoneGroupsField.Add(g)
        Else
            zoneGroupsField.Remove(g)
        End If
    End Sub
End Class

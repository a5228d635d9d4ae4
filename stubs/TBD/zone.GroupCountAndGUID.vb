' Stand-in for the host's TBD type library: a zone of the building (loads, design data).
Partial Public Class zone
    ''' <summary>How many zone groups hold this zone (GetZoneGroup takes 0 to this count - 1).</summary>
    Public Function GetZoneGroupCount() As Integer
        If zoneGroupsField Is Nothing Then Return 0
        Return zoneGroupsField.Count
    End Function

    Private ReadOnly Property IZone_GUID As String Implements IZone.GUID
        Get
            Return GUID
        End Get
    End Property
End Class

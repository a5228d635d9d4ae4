' Stand-in for the host's TBD type library: ZoneGroup as IZoneGroup (004 reaches it through the interface).
Partial Public Class ZoneGroup
    Implements IZoneGroup

    Private ReadOnly Property IZoneGroup_name As String Implements IZoneGroup.name
        Get
            Return name
        End Get
    End Property

    Private ReadOnly Property IZoneGroup_type As Integer Implements IZoneGroup.type
        Get
            Return type
        End Get
    End Property

    Private Function IZoneGroup_GetZone(index As Integer) As zone Implements IZoneGroup.GetZone
        Return GetZone(index)
    End Function
End Class

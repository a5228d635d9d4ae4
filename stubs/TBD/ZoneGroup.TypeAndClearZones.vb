' Stand-in for the host's TBD type library: a named group of zones.
Partial Public Class ZoneGroup
    <DataMember> Public Property type As Integer

    Public Sub ClearZones()
        For Each z As zone In zonesField
            z.JoinGroup(Me, False)
        Next
        zonesField.Clear()
    End Sub
End Class

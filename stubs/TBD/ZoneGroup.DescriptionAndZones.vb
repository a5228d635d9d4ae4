' Stand-in for the host's TBD type library: the rest of ZoneGroup as 025 uses it.
Partial Public Class ZoneGroup
    <DataMember> Public Property description As String = ""

    ''' <summary>0-based; Nothing past the last one.</summary>
    Public Function GetZone(index As Integer) As zone
        If index < 0 OrElse index >= zonesField.Count Then Return Nothing
        Return zonesField(index)
    End Function
End Class

' Stand-in for the host's TBD type library: the rest of ZoneGroup as the PCM builders use it.
Partial Public Class ZoneGroup
    ''' <summary>0-based; Nothing past the last one.</summary>
    Public Function GetZone(index As Integer) As zone
        If index < 0 OrElse index >= zonesField.Count Then Return Nothing
        Return zonesField(index)
    End Function
End Class

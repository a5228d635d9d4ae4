' Stand-in for the host's TBD type library: the zones an internal condition is assigned to (as 015 walks them).
Partial Public Class InternalCondition
    <DataMember> Private zonesAssigned As List(Of zone)

    ''' <summary>0-based over the zones the condition is assigned to; Nothing past the last one.</summary>
    Public Function GetZone(index As Integer) As zone
        If zonesAssigned Is Nothing OrElse index < 0 OrElse index >= zonesAssigned.Count Then Return Nothing
        Return zonesAssigned(index)
    End Function

    Friend Sub NoteZone(z As zone, assign As Boolean)
        If zonesAssigned Is Nothing Then zonesAssigned = New List(Of zone)
        If assign Then
            If Not zonesAssigned.Contains(z) Then zonesAssigned.Add(z)
        Else
            zonesAssigned.Remove(z)
        End If
    End Sub
End Class

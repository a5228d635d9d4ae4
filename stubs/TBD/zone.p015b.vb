' Stand-in for the host's TBD type library: the rest of zone as 015 uses it (deleting a surface, the IZAMs it is a target of).
Partial Public Class zone
    <DataMember> Private izamsField As List(Of IZAM)

    ''' <summary>Removes the surface at index (0-based, as GetSurface); the later surfaces move down one.</summary>
    Public Sub DeleteSurface(index As Integer)
        If index >= 0 AndAlso index < surfacesField.Count Then surfacesField.RemoveAt(index)
    End Sub

    ''' <summary>Makes the zone a target of izam (True) or takes it off (False); 1 when the zone's list changed, else 0.</summary>
    Public Function AssignIZAM(izam As IZAM, assign As Boolean) As Integer
        If izamsField Is Nothing Then izamsField = New List(Of IZAM)
        Dim changed As Boolean
        If assign Then
            changed = Not izamsField.Contains(izam)
            If changed Then izamsField.Add(izam)
        Else
            changed = izamsField.Remove(izam)
        End If
        izam.NoteTarget(Me, assign)
        Return If(changed, 1, 0)
    End Function
End Class

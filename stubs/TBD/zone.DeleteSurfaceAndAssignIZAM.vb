' Stand-in for the host's TBD type library: the rest of zone as 030 uses it (deleting a surface, assigning an inter-zone air movement).
Partial Public Class zone
    ''' <summary>Deletes the surface at index (0-based); False when there is none.</summary>
    Public Function DeleteSurface(index As Integer) As Boolean
        If index < 0 OrElse index >= surfacesField.Count Then Return False
        surfacesField.RemoveAt(index)
        Return True
    End Function

    ''' <summary>Makes the zone a target (True) of the inter-zone air movement or takes it off (False); 1 when that changed anything, else 0.</summary>
    Public Function AssignIZAM(izam As IZAM, assign As Boolean) As Integer
        Return izam.SetTarget(Me, assign)
    End Function
End Class

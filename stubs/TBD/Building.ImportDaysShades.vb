' Stand-in for the host's TBD type library: the rest of Building as 041 uses it.
Partial Public Class Building
    Friend Sub ImportDaysShades(other As Building)
        Dim have As New HashSet(Of Integer)(daysShadesField.Select(Function(d) d.day))
        For Each d In other.daysShadesField.Where(Function(x) Not have.Contains(x.day))
            Dim copy = AddDaysShade()
            copy.day = d.day
            For Each s In d.Shades
                Dim z = GetZoneByGuid(s.surface.zone.GUID)
                Dim target = If(z Is Nothing, Nothing, z.GetSurface(s.surface.zone.SurfaceIndex(s.surface)))
                If target IsNot Nothing Then
                    Dim n = copy.AddSurfaceShade(s.hour)
                    n.proportion = s.proportion
                    n.surface = target
                End If
            Next
        Next
    End Sub

    Private Function GetZoneByGuid(guid As String) As zone
        Return zonesField.FirstOrDefault(Function(z) z.GUID = guid)
    End Function
End Class

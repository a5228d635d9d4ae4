' Stand-in for the host's TPD type library: one simulation results set (TSD) the document draws its loads from.
Partial Public Class TSDData
    Public Function GetZoneLoadCount() As Integer
        Return Children.OfType(Of ZoneLoad)().Count()
    End Function

    ''' <summary>The zone load of that zone GUID; Nothing if none.</summary>
    Public Function GetZoneLoadForGuid(guid As String) As ZoneLoad
        Return Children.OfType(Of ZoneLoad)().FirstOrDefault(Function(z) String.Equals(z.GUID, guid, StringComparison.OrdinalIgnoreCase))
    End Function
End Class

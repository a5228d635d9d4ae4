' Stand-in for the host's TPD type library: one simulation results set (TSD) the document draws its loads from.
Partial Public Class TSDData
    Public Property FileName As String = ""

    Public Function GetZoneLoad(index As Integer) As ZoneLoad
        Return Children.OfType(Of ZoneLoad)().ElementAtOrDefault(index - 1)
    End Function

    ' ---- stand-in's own API ----
    Public Function AddZoneLoad(name As String, zoneGuid As String) As ZoneLoad
        Return AddChild(New ZoneLoad With {.Name = name, .GUID = zoneGuid})
    End Function
End Class

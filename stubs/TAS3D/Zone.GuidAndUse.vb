' Stand-in for the host's TAS3D 3D model library: the rest of Zone as 041 uses it.
Partial Public Class Zone
    ''' <summary>The zone's identity, kept with the model.</summary>
    Public Property GUID As String = System.Guid.NewGuid().ToString("B").ToUpperInvariant()
    ''' <summary>1 for a zone of the model in use, 0 for one left out.</summary>
    Public Property isUsed As Integer = 1
End Class

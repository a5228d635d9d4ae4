' Stand-in for the host's TBD type library: a building element's GUID (for 024).
Partial Public Class buildingElement
    <DataMember> Public Property GUID As String = System.Guid.NewGuid().ToString("B").ToUpperInvariant()
End Class

' Stand-in for the host's TBD type library: a building element (type, colour, width, its construction and aperture type).
Partial Public Class buildingElement
    <DataMember> Public Property GUID As String = System.Guid.NewGuid().ToString("B").ToUpperInvariant()
End Class

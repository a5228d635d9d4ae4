' Stand-in for the host's TBD type library: the rest of buildingElement, its GUID (as 020, 021, 024 and 032 read it).
Partial Public Class buildingElement
    <DataMember> Public Property GUID As String = System.Guid.NewGuid().ToString("B").ToUpperInvariant()
End Class

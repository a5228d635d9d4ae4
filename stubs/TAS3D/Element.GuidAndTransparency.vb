' Stand-in for the host's TAS3D 3D model library: the rest of Element as 041 uses it.
Partial Public Class Element
    Public Property GUID As String = System.Guid.NewGuid().ToString("B").ToUpperInvariant()
    ''' <summary>True for glazing.</summary>
    Public Property transparent As Boolean
End Class

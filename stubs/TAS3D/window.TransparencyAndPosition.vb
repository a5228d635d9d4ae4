' Stand-in for the host's TAS3D 3D model library: the rest of window as 011 uses it.
Partial Public Class window
    ''' <summary>False for an opaque opening (a door panel).</summary>
    Public Property transparent As Boolean = True
    ''' <summary>1 for a rooflight, 0 for a window in a wall.</summary>
    Public Property positionType As Integer
End Class

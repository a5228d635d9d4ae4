' Stand-in for the host's TAS3D 3D model library: the rest of Building as 025 uses it.
Partial Public Class Building
    ''' <summary>Degrees from north; kept with the model.</summary>
    Public Property northAngle As Single
End Class

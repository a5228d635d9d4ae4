' Stand-in for the host's TAS3D 3D model library: the rest of Building as 041 uses it: the site, kept with the model.
Partial Public Class Building
    Public Property latitude As Single
    Public Property longitude As Single
    Public Property timeZone As Single
    Public Property year As Integer = 2005
End Class

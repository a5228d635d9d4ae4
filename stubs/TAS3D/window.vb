' Stand-in for the host's TAS3D 3D model library: a window type that openings are made of.
Public Class window
    Public Property name As String = ""
    Public Property openingType As Integer
    Public Property colour As UInteger
    Public Property height As Double
    Public Property width As Double
    Public Property level As Double
    Public Property frameWidth As Double
End Class

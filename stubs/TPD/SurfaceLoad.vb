' Stand-in for the host's TPD type library: a surface of a zone load.
Public Class SurfaceLoad
    Inherits TPDComponentBase

    Public Property Marked As Integer
    Public Property SurfaceNumber As Integer
    Public Property OutputSpec As Integer
    Public Property Area As Double
    Public Property BEName As String = ""
End Class

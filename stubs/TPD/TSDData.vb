' Stand-in for the host's TPD type library: one simulation results set (TSD) the document draws its loads from.
Public Class TSDData
    Inherits TPDComponentBase

    Public Property TSDPath As String = ""
    Public Property TBDPath As String = ""
End Class

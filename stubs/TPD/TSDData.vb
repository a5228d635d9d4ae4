' Stand-in for the host's TPD type library: one simulation results set (TSD) the document draws its loads from.
Public Class TSDData
    Inherits TPDComponentBase
    Implements ITSDData

    Public Property TSDPath As String = "" Implements ITSDData.TSDPath
    Public Property TBDPath As String = "" Implements ITSDData.TBDPath
End Class

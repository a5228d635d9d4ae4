' Stand-in for the host's TAS3D 3D model library: the rest of T3DDocument as 025 uses it.
Partial Public Class T3DDocument
    ''' <summary>Export into the TBD at tbdPath with zone-group options; the options are taken as given and the whole model is written.</summary>
    Public Function ExportWithZGOptions(p1 As Integer, p2 As Integer, p3 As Integer, p4 As Integer, p5 As Integer, p6 As Integer, tbdPath As String, p8 As Integer, p9 As Integer, p10 As Integer) As Boolean
        Return Export(p1, p2, p3, p4, p5, p6, tbdPath, p8)
    End Function
End Class

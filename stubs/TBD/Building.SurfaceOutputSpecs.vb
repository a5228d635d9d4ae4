' Stand-in for the host's TBD type library: the building's surface output specifications (for 005).
Partial Public Class Building
    <DataMember> Private surfaceOutputSpecsField As New List(Of SurfaceOutputSpec)

    ''' <summary>0-based; Nothing past the last one.</summary>
    Public Function GetSurfaceOutputSpec(index As Integer) As SurfaceOutputSpec
        If surfaceOutputSpecsField Is Nothing OrElse index < 0 OrElse index >= surfaceOutputSpecsField.Count Then Return Nothing
        Return surfaceOutputSpecsField(index)
    End Function

    ' ---- stand-in's own API ----
    Public Function AddSurfaceOutputSpec() As SurfaceOutputSpec
        If surfaceOutputSpecsField Is Nothing Then surfaceOutputSpecsField = New List(Of SurfaceOutputSpec)
        Dim s As New SurfaceOutputSpec
        surfaceOutputSpecsField.Add(s)
        Return s
    End Function
End Class

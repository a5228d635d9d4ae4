' Stand-in for the host's TBD type library: a material layer of a construction (opaque, glazing or gas).
Partial Public Class material
    ''' <summary>Takes every value of source into this material.</summary>
    Public Sub DuplicateMaterial(source As material)
        For Each p In GetType(material).GetProperties()
            If p.CanWrite AndAlso p.GetIndexParameters().Length = 0 Then p.SetValue(Me, p.GetValue(source))
        Next
    End Sub
End Class

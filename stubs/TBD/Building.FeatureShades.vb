' Stand-in for the host's TBD type library: the building's feature shades (0-based, as the callers count them).
Partial Public Class Building
    <DataMember> Private featureShadesField As New List(Of FeatureShade)

    Public Function AddFeatureShade(source As FeatureShade) As FeatureShade
        Dim fs As New FeatureShade()
        featureShadesField.Add(fs)
        Return fs
    End Function

    ''' <summary>0-based; Nothing past the last one.</summary>
    Public Function GetFeatureShade(index As Integer) As FeatureShade
        If index < 0 OrElse index >= featureShadesField.Count Then Return Nothing
        Return featureShadesField(index)
    End Function
End Class

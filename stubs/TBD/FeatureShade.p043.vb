' Stand-in for the host's TBD type library: the day types a feature shade applies to, as 043 reads them.
Partial Public Class FeatureShade
    ''' <summary>0-based; Nothing past the last one.</summary>
    Public Function GetDayType(index As Integer) As dayType
        If index < 0 OrElse index >= dayTypesField.Count Then Return Nothing
        Return dayTypesField(index)
    End Function
End Class

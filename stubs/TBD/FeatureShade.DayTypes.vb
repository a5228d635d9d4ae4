' Stand-in for the host's TBD type library: the day types a FeatureShade applies to, read back by index (0-based; Nothing past the last).
Partial Public Class FeatureShade
    Public Function GetDayType(index As Integer) As dayType
        If dayTypesField Is Nothing OrElse index < 0 OrElse index >= dayTypesField.Count Then Return Nothing
        Return dayTypesField(index)
    End Function
End Class

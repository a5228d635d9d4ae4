' Stand-in for the host's TBD type library: the day types an inter-zone air movement applies to, read back by index.
Partial Public Class IZAM
    <DataMember> Private dayTypesField As List(Of dayType)

    Public Function GetDayType(index As Integer) As dayType
        If dayTypesField Is Nothing OrElse index < 0 OrElse index >= dayTypesField.Count Then Return Nothing
        Return dayTypesField(index)
    End Function
End Class

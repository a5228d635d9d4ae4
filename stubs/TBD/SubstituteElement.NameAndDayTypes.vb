' Stand-in for the host's TBD type library: a substitute element's name and the day types it applies to, as 043 reads them.
Partial Public Class SubstituteElement
    <DataMember> Public Property name As String = ""
    <DataMember> Private dayTypesField As New List(Of dayType)

    ''' <summary>0-based; Nothing past the last one.</summary>
    Public Function GetDayType(index As Integer) As dayType
        If dayTypesField Is Nothing OrElse index < 0 OrElse index >= dayTypesField.Count Then Return Nothing
        Return dayTypesField(index)
    End Function
End Class

' Stand-in for the host's TBD type library: a substitute element (its name and the day types it applies to).
<DataContract(IsReference:=True)>
Public Class SubstituteElement
    <DataMember> Public Property name As String = ""
    <DataMember> Private dayTypesField As New List(Of dayType)

    Public Function GetDayType(index As Integer) As dayType
        If dayTypesField Is Nothing OrElse index < 0 OrElse index >= dayTypesField.Count Then Return Nothing
        Return dayTypesField(index)
    End Function
End Class

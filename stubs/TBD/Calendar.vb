' Stand-in for the host's TBD type library: the building calendar (its day types, 1-based).
<DataContract(IsReference:=True)>
Public Class Calendar
    <DataMember> Private dayTypesField As New List(Of dayType)
    Public ReadOnly Property dayTypes(index As Integer) As dayType
        Get
            If index < 1 OrElse index > dayTypesField.Count Then Return Nothing
            Return dayTypesField(index - 1)
        End Get
    End Property
    Public Function AddDayType() As dayType
        Dim d As New dayType()
        dayTypesField.Add(d)
        Return d
    End Function
End Class

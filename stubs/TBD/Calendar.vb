' Stand-in for the host's TBD type library: the calendar (day types, 1-based, three to start with; days 1 to 365 each with a day type).
<DataContract(IsReference:=True)>
Public Class Calendar
    <DataMember> Private dayTypesField As New List(Of dayType)
    <DataMember> Private daysField As New List(Of day)

    Public Sub New()
        For i = 1 To 3
            dayTypesField.Add(New dayType())
        Next
        For i = 1 To 365
            daysField.Add(New day() With {.dayType = dayTypesField(0)})
        Next
    End Sub

    ''' <summary>1-based; Nothing past the last one.</summary>
    Public ReadOnly Property dayTypes(index As Integer) As dayType
        Get
            If index < 1 OrElse index > dayTypesField.Count Then Return Nothing
            Return dayTypesField(index - 1)
        End Get
    End Property

    ''' <summary>Day of the year, 1 to 365.</summary>
    Public ReadOnly Property days(index As Integer) As day
        Get
            If index < 1 OrElse index > daysField.Count Then Return Nothing
            Return daysField(index - 1)
        End Get
    End Property

    Public Function AddDayType() As dayType
        Dim dt As New dayType()
        dayTypesField.Add(dt)
        Return dt
    End Function
End Class

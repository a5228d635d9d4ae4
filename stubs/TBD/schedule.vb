' Stand-in for the host's TBD type library: a schedule (on/off values per hour) that a profile can follow.
<DataContract(IsReference:=True)>
Public Class schedule
    <DataMember> Private nameField As String = ""

    Public Property name As String
        Get
            Return nameField
        End Get
        Set(value As String)
            nameField = value
        End Set
    End Property

    <DataMember> Private valuesField As Single() = New Single(24) {}
    Public Property values(index As Integer) As Single
        Get
            Return valuesField(index)
        End Get
        Set(v As Single)
            valuesField(index) = v
        End Set
    End Property
End Class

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

    ' on/off value per hour 1 to 24 (index 0 is read as hour 24)
    <DataMember> Private valuesField As Single() = New Single(24) {}

    Default Public Property values(hour As Integer) As Single
        Get
            Return valuesField(If(hour = 0, 24, hour))
        End Get
        Set(v As Single)
            valuesField(If(hour = 0, 24, hour)) = v
        End Set
    End Property
End Class

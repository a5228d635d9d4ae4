' Stand-in for the host's TBD type library: a zone of the building (loads, design data).
<DataContract(IsReference:=True)>
Public Class zone
    <DataMember> Private nameField As String = ""
    <DataMember> Private guidField As String = System.Guid.NewGuid().ToString("B").ToUpperInvariant()
    <DataMember> Private maxHeatingLoadField As Single
    <DataMember> Private maxCoolingLoadField As Single
    <DataMember> Private fixedConvectionCoefficientField As Single
    <DataMember> Private dscDataField As Single() = New Single(1) {}

    Public Property name As String
        Get
            Return nameField
        End Get
        Set(value As String)
            nameField = value
        End Set
    End Property

    Public Property GUID As String
        Get
            Return guidField
        End Get
        Set(value As String)
            guidField = value
        End Set
    End Property

    Public Property maxHeatingLoad As Single
        Get
            Return maxHeatingLoadField
        End Get
        Set(value As Single)
            maxHeatingLoadField = value
        End Set
    End Property

    Public Property maxCoolingLoad As Single
        Get
            Return maxCoolingLoadField
        End Get
        Set(value As Single)
            maxCoolingLoadField = value
        End Set
    End Property

    ''' <summary>-4 marks a phase change material zone.</summary>
    Public Property fixedConvectionCoefficient As Single
        Get
            Return fixedConvectionCoefficientField
        End Get
        Set(value As Single)
            fixedConvectionCoefficientField = value
        End Set
    End Property

    ''' <summary>Design sizing data; elements 0 and 1 hold the fresh-air rates.</summary>
    Public Function GetDSCData() As Single()
        Return CType(dscDataField.Clone(), Single())
    End Function

    Public Sub SetDSCData(data As Single())
        dscDataField = CType(data.Clone(), Single())
    End Sub

    <DataMember> Public floorArea As Single
    <DataMember> Public volume As Single
    <DataMember> Public wallFloorAreaRatio As Single
    <DataMember> Private assignedField As New List(Of InternalCondition)
    Public Function GetIC(index As Integer) As InternalCondition
        If index < 0 OrElse index >= assignedField.Count Then Return Nothing
        Return assignedField(index)
    End Function
    Public Sub AssignIC(ic As InternalCondition, assign As Boolean)
        assignedField.Remove(ic)
        If assign Then assignedField.Add(ic)
    End Sub
End Class

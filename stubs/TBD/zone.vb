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

    <DataMember> Private descriptionField As String = ""
    <DataMember> Private assignedICsField As New List(Of InternalCondition)

    Public Property description As String
        Get
            Return descriptionField
        End Get
        Set(value As String)
            descriptionField = value
        End Set
    End Property

    ''' <summary>Assigns the internal condition to the zone (assign True) or takes it off (False).</summary>
    Public Function AssignIC(ic As InternalCondition, assign As Boolean) As Boolean
        If assignedICsField Is Nothing Then assignedICsField = New List(Of InternalCondition)
        If ic Is Nothing Then Return False
        If assign Then
            If Not assignedICsField.Contains(ic) Then assignedICsField.Add(ic)
            Return True
        End If
        Return assignedICsField.Remove(ic)
    End Function

    ''' <summary>The internal conditions assigned to the zone, 0-based; Nothing past the last one.</summary>
    Public Function GetIC(index As Integer) As InternalCondition
        If assignedICsField Is Nothing OrElse index < 0 OrElse index >= assignedICsField.Count Then Return Nothing
        Return assignedICsField(index)
    End Function

    ''' <summary>Highest value of the upper-limit thermostat profile of the zone's first internal condition.</summary>
    Public Function GetUpperLimitForDeltaT() As Single
        Dim ic As InternalCondition = GetIC(0)
        If ic Is Nothing Then Return 0
        Return ic.GetThermostat().GetProfile(Profiles.ticUL).GetExtremeValue(True)
    End Function

    ''' <summary>Lowest value of the lower-limit thermostat profile of the zone's first internal condition.</summary>
    Public Function GetLowerLimitForDeltaT() As Single
        Dim ic As InternalCondition = GetIC(0)
        If ic Is Nothing Then Return 0
        Return ic.GetThermostat().GetProfile(Profiles.ticLL).GetExtremeValue(False)
    End Function
End Class

' Stand-in for the host's TBD type library: a zone of the building (loads, design data).
<DataContract(IsReference:=True)>
Public Class zone
    <DataMember> Private nameField As String = ""
    <DataMember> Private guidField As String = System.Guid.NewGuid().ToString("B").ToUpperInvariant()
    <DataMember> Private maxHeatingLoadField As Single
    <DataMember> Private maxCoolingLoadField As Single
    <DataMember> Private fixedConvectionCoefficientField As Single
    <DataMember> Private dscDataField As Single() = New Single(1) {}
    <DataMember> Private descriptionField As String = ""
    <DataMember> Private icsField As New List(Of InternalCondition)

    Public Property description As String
        Get
            Return descriptionField
        End Get
        Set(value As String)
            descriptionField = value
        End Set
    End Property

    ''' <summary>Assigns (True) or unassigns (False) a building internal condition to the zone.</summary>
    Public Sub AssignIC(ic As InternalCondition, assign As Boolean)
        If icsField Is Nothing Then icsField = New List(Of InternalCondition)
        If assign Then
            If Not icsField.Contains(ic) Then icsField.Add(ic)
        Else
            icsField.Remove(ic)
        End If
        ic.NoteZone(Me, assign)
    End Sub

    ''' <summary>0-based over the assigned internal conditions; Nothing past the last one.</summary>
    Public Function GetIC(index As Integer) As InternalCondition
        If icsField Is Nothing OrElse index < 0 OrElse index >= icsField.Count Then Return Nothing
        Return icsField(index)
    End Function

    ''' <summary>Highest upper-limit set point (thermostat profile 1) of the first assigned internal condition; 150 without one.</summary>
    Public Function GetUpperLimitForDeltaT() As Single
        If GetIC(0) Is Nothing Then Return 150
        Return GetIC(0).GetThermostat().GetProfile(1).GetExtremeValue(True)
    End Function

    ''' <summary>Lowest lower-limit set point (thermostat profile 2) of the first assigned internal condition; -50 without one.</summary>
    Public Function GetLowerLimitForDeltaT() As Single
        If GetIC(0) Is Nothing Then Return -50
        Return GetIC(0).GetThermostat().GetProfile(2).GetExtremeValue(False)
    End Function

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

    <DataMember> Public Property colour As UInteger
    <DataMember> Public Property floorArea As Single
    <DataMember> Public Property volume As Single
    <DataMember> Public Property length As Single
    <DataMember> Public Property facadeLength As Single
    <DataMember> Public Property exposedPerimeter As Single
    <DataMember> Public Property wallFloorAreaRatio As Single
    <DataMember> Public Property daylightFactor As Single
    <DataMember> Private roomsField As New List(Of room)
    <DataMember> Private surfacesField As New List(Of zoneSurface)

    Public Function AddRoom() As room
        Dim r As New room()
        roomsField.Add(r)
        Return r
    End Function

    Public Function GetRoom(index As Integer) As room
        If index < 0 OrElse index >= roomsField.Count Then Return Nothing
        Return roomsField(index)
    End Function

    Public Function AddSurface() As zoneSurface
        Dim s As New zoneSurface()
        s.zone = Me
        surfacesField.Add(s)
        Return s
    End Function

    Public Function GetSurface(index As Integer) As zoneSurface
        If index < 0 OrElse index >= surfacesField.Count Then Return Nothing
        Return surfacesField(index)
    End Function
End Class

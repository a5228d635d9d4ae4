' Stand-in for the host's TBD type library: an internal condition (its gains and thermostat).
<DataContract(IsReference:=True)>
Public Class InternalCondition
    <DataMember> Private nameField As String = ""
    <DataMember> Private descriptionField As String = ""
    <DataMember> Private gainField As New InternalGain()
    <DataMember> Private thermostatField As New Thermostat()
    <DataMember> Private heatingEmitterField As New Emitter()
    <DataMember> Private coolingEmitterField As New Emitter()

    Public Function GetHeatingEmitter() As Emitter
        Return heatingEmitterField
    End Function

    Public Function GetCoolingEmitter() As Emitter
        Return coolingEmitterField
    End Function

    Public Property name As String
        Get
            Return nameField
        End Get
        Set(value As String)
            nameField = value
        End Set
    End Property

    Public Property description As String
        Get
            Return descriptionField
        End Get
        Set(value As String)
            descriptionField = value
        End Set
    End Property

    Public Function GetInternalGain() As InternalGain
        Return gainField
    End Function

    Public Function GetThermostat() As Thermostat
        Return thermostatField
    End Function

    Friend Function Copy() As InternalCondition
        Dim c As New InternalCondition()
        c.nameField = nameField
        c.descriptionField = descriptionField
        c.gainField = gainField.Copy()
        c.thermostatField = thermostatField.Copy()
        c.heatingEmitterField = heatingEmitterField.Copy()
        c.coolingEmitterField = coolingEmitterField.Copy()
        Return c
    End Function

    <DataMember> Public includeSolarInMRT As Integer
    <DataMember> Private dayTypesField As New List(Of dayType)
    Public Function GetDayType(index As Integer) As dayType
        If index < 0 OrElse index >= dayTypesField.Count Then Return Nothing
        Return dayTypesField(index)
    End Function
    Public Sub SetDayType(dt As dayType, apply As Boolean)
        dayTypesField.Remove(dt)
        If apply Then dayTypesField.Add(dt)
    End Sub
End Class

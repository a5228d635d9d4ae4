' Stand-in for the host's TBD type library: the building's weather year, 365 days of hourly series with its metadata.
<DataContract(IsReference:=True)>
Public Class WeatherYear
    Public Const Days As Integer = 365

    ' Series numbers of the hourly data held in seriesField.
    Friend Const GlobalRadiationSeries As Integer = 0
    Friend Const DiffuseRadiationSeries As Integer = 1
    Friend Const CloudCoverSeries As Integer = 2
    Friend Const DryBulbSeries As Integer = 3
    Friend Const HumiditySeries As Integer = 4
    Friend Const WindSpeedSeries As Integer = 5
    Friend Const WindDirectionSeries As Integer = 6

    <DataMember> Private nameField As String = ""
    <DataMember> Private descriptionField As String = ""
    <DataMember> Private latitudeField As Single
    <DataMember> Private longitudeField As Single
    <DataMember> Private altitudeField As Single
    <DataMember> Private groundTemperatureField As Single
    <DataMember> Private timeZoneField As Single
    <DataMember> Private yearField As Integer
    <DataMember> Friend seriesField As Single()() = Enumerable.Range(0, 7).Select(Function(i) New Single(Days * 24 - 1) {}).ToArray()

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

    Public Property latitude As Single
        Get
            Return latitudeField
        End Get
        Set(value As Single)
            latitudeField = value
        End Set
    End Property

    Public Property longitude As Single
        Get
            Return longitudeField
        End Get
        Set(value As Single)
            longitudeField = value
        End Set
    End Property

    Public Property altitude As Single
        Get
            Return altitudeField
        End Get
        Set(value As Single)
            altitudeField = value
        End Set
    End Property

    Public Property groundTemperature As Single
        Get
            Return groundTemperatureField
        End Get
        Set(value As Single)
            groundTemperatureField = value
        End Set
    End Property

    Public Property timeZone As Single
        Get
            Return timeZoneField
        End Get
        Set(value As Single)
            timeZoneField = value
        End Set
    End Property

    Public Property year As Integer
        Get
            Return yearField
        End Get
        Set(value As Integer)
            yearField = value
        End Set
    End Property

    ''' <summary>Day 1 to 365; Nothing outside.</summary>
    Public Function weatherDays(day As Integer) As WeatherDay
        If day < 1 OrElse day > Days Then Return Nothing
        Return New WeatherDay(Me, day)
    End Function
End Class

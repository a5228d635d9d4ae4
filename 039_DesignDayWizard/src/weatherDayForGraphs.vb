' Holds one day of hourly weather values, one array per quantity. The indexed properties read and
' write single hours, and the XmlArray-tagged properties expose each whole array for XML
' serialization. Both kinds of access share the same backing arrays, so a value written one way is
' seen the other way. Day, PeakTemp, Amended and PeakCalculatedFromDB are plain values stored
' alongside the arrays, with no logic of their own.
Imports System.Xml.Serialization

Public Class WeatherDayForGraphs
    'Represents the data for one day  - contains array for each of the 7 data entries and 24 hours

    'Arrays for each data type, one entry per hour
    Private globalRadArray(24) As Double
    ''' <summary>
    ''' Like globalRadArray, each array has an upper bound of 24, which gives 25 slots at indices 0
    ''' to 24; any other index throws IndexOutOfRangeException on get or set.
    ''' </summary>
    Private diffuseRadArray(24) As Double
    Private cloudCoverArray(24) As Double
    Private dryBulbArray(24) As Double
    Private humidityArray(24) As Double
    Private windSpeedArray(24) As Double
    Private windDirectionArray(24) As Integer


    ''' <summary>
    ''' An empty parameterless constructor, which XmlSerializer needs in order to create instances
    ''' while reading XML.
    ''' </summary>
    Public Sub New()


    End Sub

    Private _Day As Integer
    Public Property Day As Integer
        Get
            Return _Day
        End Get
        Set(ByVal value As Integer)
            _Day = value
        End Set
    End Property

    Private _PeakTemp As Double
    Public Property PeakTemp As Double
        Get
            Return _PeakTemp
        End Get
        Set(ByVal value As Double)
            _PeakTemp = value
        End Set
    End Property

    Private _Amended As Boolean
    Public Property Amended As Boolean
        Get
            Return _Amended
        End Get
        Set(ByVal value As Boolean)
            _Amended = value
        End Set
    End Property

    Private _PeakCalculatedFromDB As Boolean
    Public Property PeakCalculatedFromDB As Boolean
        Get
            Return _PeakCalculatedFromDB
        End Get
        Set(ByVal value As Boolean)
            _PeakCalculatedFromDB = value
        End Set
    End Property


    ''' <summary>
    ''' This is the default property, so day(12) reads or writes GlobalRadiation(12) without naming
    ''' the property.
    ''' </summary>
    Default Property GlobalRadiation(hour As Integer) As Double
        Get
            Return globalRadArray(hour)
        End Get
        Set(value As Double)
            globalRadArray(hour) = value
        End Set
    End Property

    Property DiffuseRadiation(hour As Integer) As Double
        Get
            Return diffuseRadArray(hour)
        End Get
        Set(value As Double)
            diffuseRadArray(hour) = value
        End Set
    End Property

    Property CloudCover(hour As Integer) As Double
        Get
            Return cloudCoverArray(hour)
        End Get
        Set(value As Double)
            cloudCoverArray(hour) = value
        End Set
    End Property

    Property DryBulb(hour As Integer) As Double
        Get
            Return dryBulbArray(hour)
        End Get
        Set(value As Double)
            dryBulbArray(hour) = value
        End Set
    End Property

    Property Humidity(hour As Integer) As Double
        Get
            Return humidityArray(hour)
        End Get
        Set(value As Double)
            humidityArray(hour) = value
        End Set
    End Property

    Property WindSpeed(hour As Integer) As Double
        Get
            Return windSpeedArray(hour)
        End Get
        Set(value As Double)
            windSpeedArray(hour) = value
        End Set
    End Property

    Property WindDirection(hour As Integer) As Integer
        Get
            ' There is no range check beyond the array's own bounds, so any integer given is
            ' stored.
            Return windDirectionArray(hour)
        End Get
        Set(value As Integer)
            windDirectionArray(hour) = value
        End Set
    End Property


#Region "To Be Serialized for XML export"
    'Property To Group That Will Be Converted Into An Array On Serialization

    <XmlArray("GlobalRad")>
    Public Property GlobalRadXML As Double()
        Get
            ' Returns the backing array itself rather than a copy, so writing into the returned
            ' array changes what GlobalRadiation reads.
            Return globalRadArray
        End Get
        Set(value As Double())
            ' Replaces the backing array, so its length, not the default 25, then decides which
            ' hour indices are valid; assigning Nothing makes every indexed access throw
            ' NullReferenceException.
            globalRadArray = value
        End Set
    End Property

    <XmlArray("DiffuseRad")>
    Public Property DiffuseRadXML As Double()
        Get
            Return diffuseRadArray
        End Get
        Set(value As Double())
            diffuseRadArray = value
        End Set
    End Property

    <XmlArray("CloudCover")>
    Public Property CloudCoverXML As Double()
        Get
            Return cloudCoverArray
        End Get
        Set(value As Double())
            cloudCoverArray = value
        End Set
    End Property

    <XmlArray("DryBulb")>
    Public Property ExtDBXML As Double()
        Get
            Return dryBulbArray
        End Get
        Set(value As Double())
            ' ExtDBXML is serialized under the element name DryBulb and shares dryBulbArray with
            ' the DryBulb indexed property.
            dryBulbArray = value
        End Set
    End Property

    <XmlArray("Humidity")>
    Public Property HumidityXML As Double()
        Get
            Return humidityArray
        End Get
        Set(value As Double())
            humidityArray = value
        End Set
    End Property

    <XmlArray("WindSpeed")>
    Public Property WindSpeedXML As Double()
        Get
            Return windSpeedArray
        End Get
        Set(value As Double())
            windSpeedArray = value
        End Set
    End Property

    <XmlArray("WindDirection")>
    Public Property WindDirectionXML As Integer()
        Get
            Return windDirectionArray
        End Get
        Set(value As Integer())
            ' Same rule as GlobalRadXML: the assigned array becomes the one that WindDirection
            ' indexes into.
            windDirectionArray = value
        End Set
    End Property
#End Region

End Class

''' <summary>
''' Holds one set of weather readings tagged with an Hour. The properties are independent and have
''' no unit conversion, no range checks and no cross-checks between fields. Numeric values are 0
''' until assigned.
''' </summary>
Public Class CDDWeatherDataReport
    Private _GlobalRadiation As Double
    Public Property GlobalRadiation() As Double
        Get
            Return _GlobalRadiation
        End Get
        Set(ByVal value As Double)
            _GlobalRadiation = value
        End Set
    End Property

    Private _DiffuseRadiation As Double
    Public Property DiffuseRadiation() As Double
        Get
            Return _DiffuseRadiation
        End Get
        Set(ByVal value As Double)
            _DiffuseRadiation = value
        End Set
    End Property

    Private _CloudCover As Double
    Public Property CloudCover() As Double
        Get
            Return _CloudCover
        End Get
        Set(ByVal value As Double)
            _CloudCover = value
        End Set
    End Property

    Private _DryBulb As Double
    Public Property DryBulb() As Double
        Get
            Return _DryBulb
        End Get
        Set(ByVal value As Double)
            _DryBulb = value
        End Set
    End Property

    Private _Humidity As Double
    Public Property Humidity() As Double
        Get
            Return _Humidity
        End Get
        Set(ByVal value As Double)
            _Humidity = value
        End Set
    End Property

    Private _WindSpeed As Double
    Public Property WindSpeed() As Double
        Get
            Return _WindSpeed
        End Get
        Set(ByVal value As Double)
            _WindSpeed = value
        End Set
    End Property

    ''' <summary>
    ''' This is an Integer, unlike the other readings. A fractional direction converted with CInt
    ''' rounds to even, so 247.5 becomes 248 and 246.5 becomes 246.
    ''' </summary>
    Private _WindDirection As Integer
    Public Property WindDirection() As Integer
        Get
            Return _WindDirection
        End Get
        Set(ByVal value As Integer)
            _WindDirection = value
        End Set
    End Property

    ''' <summary>
    ''' Also an unchecked Integer. No code here ties it to a 0-based or 1-based hour scheme.
    ''' </summary>
    Private _Hour As Integer
    Public Property Hour() As Integer
        Get
            Return _Hour
        End Get
        Set(ByVal value As Integer)
            _Hour = value
        End Set
    End Property
End Class

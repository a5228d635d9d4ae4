' Stand-in for the host's TBD type library: one day of a weather year; hours 1 to 24 of each series.
Public Class WeatherDay
    Private ReadOnly year As WeatherYear
    Private ReadOnly first As Integer

    Friend Sub New(year As WeatherYear, day As Integer)
        Me.year = year
        first = (day - 1) * 24
    End Sub

    Private Property Value(series As Integer, hour As Integer) As Single
        Get
            Return year.Series(series)(first + hour - 1)
        End Get
        Set(v As Single)
            year.Series(series)(first + hour - 1) = v
        End Set
    End Property

    Public Property dryBulb(hour As Integer) As Single
        Get
            Return Value(0, hour)
        End Get
        Set(v As Single)
            Value(0, hour) = v
        End Set
    End Property

    Public Property humidity(hour As Integer) As Single
        Get
            Return Value(1, hour)
        End Get
        Set(v As Single)
            Value(1, hour) = v
        End Set
    End Property

    Default Public Property globalRadiation(hour As Integer) As Single
        Get
            Return Value(2, hour)
        End Get
        Set(v As Single)
            Value(2, hour) = v
        End Set
    End Property

    Public Property diffuseRadiation(hour As Integer) As Single
        Get
            Return Value(3, hour)
        End Get
        Set(v As Single)
            Value(3, hour) = v
        End Set
    End Property

    Public Property cloudCover(hour As Integer) As Single
        Get
            Return Value(4, hour)
        End Get
        Set(v As Single)
            Value(4, hour) = v
        End Set
    End Property

    Public Property windSpeed(hour As Integer) As Single
        Get
            Return Value(5, hour)
        End Get
        Set(v As Single)
            Value(5, hour) = v
        End Set
    End Property

    Public Property windDirection(hour As Integer) As Single
        Get
            Return Value(6, hour)
        End Get
        Set(v As Single)
            Value(6, hour) = v
        End Set
    End Property
End Class

' Defines the shared base for ASHRAE design conditions. Its constructor validates and stores the
' condition type, month and wind values once. Building a day is left to
' CreateDesignConditionWeatherData in subclasses, which return an hourly WeatherDayForGraphs. The
' cooling subclass passes Month to GetDayNoOf21stOfMonth to pick the day of year for its solar and
' temperature calculations.
Namespace Data.ASHRAE
Public MustInherit Class ASHRAEDesignCondition

#Region "Properties"

    Public ReadOnly Property DesignConditionType As ASHRAEEnums.DesignConditionType
        Get
            Return _DesignConditionType
        End Get
    End Property
    Private _DesignConditionType As ASHRAEEnums.DesignConditionType

    Public ReadOnly Property Month As Integer
        Get
            Return _Month
        End Get
    End Property
    Private _Month As Integer

    Public ReadOnly Property WindSpeed As Double
        Get
            Return _WindSpeed
        End Get
    End Property
    Private _WindSpeed As Double

    Public ReadOnly Property WindDirection As Integer
        Get
            Return _WindDirection
        End Get
    End Property
    Private _WindDirection As Integer

#End Region

    ''' <summary>
    ''' Maps a month to the day-of-year number of its 21st, counted for a 365-day year with no leap
    ''' day. For example, March gives 31 + 28 + 21 = 80. The result is returned as a boxed Object,
    ''' so callers must convert it, as the cooling subclass does with CType to Double.
    ''' </summary>
    Public Shared Function GetDayNoOf21stOfMonth(ByVal month As Integer) As Object

        Select Case month
            Case 1
                Return 21
            Case 2
                Return 52
            Case 3
                Return 80
            Case 4
                Return 111
            Case 5
                Return 141
            Case 6
                Return 172
            Case 7
                Return 202
            Case 8
                Return 233
            Case 9
                Return 264
            Case 10
                Return 294
            Case 11
                Return 325
            Case 12
                Return 355
            Case Else
                Throw New ArgumentException("The given month in integer form must be between 1 and 12!")
        End Select

    End Function

    ''' <summary>
    ''' Returns the full string name of this design condition instance.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function DesignConditionTypeToString() As String
        Return ASHRAEEnums.ToFullString(DesignConditionType)
    End Function

    ''' <summary>
    ''' Each subclass returns one day of hourly weather; the cooling implementation fills hours 1 to
    ''' 24 of every array it sets.
    ''' </summary>
    Public MustOverride Function CreateDesignConditionWeatherData() As WeatherDayForGraphs

    ''' <summary>
    ''' Every check runs before any field is set. As a result, no instance can exist with a month
    ''' outside 1 to 12, a negative wind speed, or a direction outside 0 to 360 inclusive.
    ''' </summary>
    Public Sub New(ByVal conditionType As ASHRAEEnums.DesignConditionType, ByVal monthNumber As Integer, ByVal windSp As Double, ByVal WindDir As Integer)
        If monthNumber < 1 Or monthNumber > 12 Then
            Throw New ArgumentException("The given month in integer form must be between 1 and 12!")
        End If

        If windSp < 0 Then
            Throw New ArgumentException("The wind speed cannot be less than zero.")
        End If

        If WindDir < 0 Or WindDir > 360 Then
            Throw New ArgumentException("The wind direction from north must be given in the range 0 to 360 degrees.")
        End If

        'Prepare the values
        _DesignConditionType = conditionType
        _Month = monthNumber
        _WindSpeed = windSp
        _WindDirection = WindDir

    End Sub

End Class
End Namespace

''' <summary>
''' Tree node that wraps one ASHRAE heating design condition and shows its dry-bulb temperature,
''' wind speed, wind direction and type as strings, with "-" when the condition is Nothing. The
''' constructor initialises the two converters. DryBulb and WindSpeed load the SI value with
''' SetSIVal and return the display value rounded to two decimals. GenerateWeatherData and
''' DesignConditionEnum pass straight through to the condition.
''' </summary>
Public Class ASHRAEHeatingDCNode
    Inherits EDSL.Controls.Tree.Node

    Private _m_DesignCondition As Data.ASHRAE.ASHRAEHeatingDesignCondition = Nothing

    Private TuTemp As New TasConv.TasUnit()
    Private TuWind As New TasConv.TasUnit()



    Public ReadOnly Property DesignCondition As String
        Get
            If (_m_DesignCondition IsNot Nothing) Then
                Return _m_DesignCondition.DesignConditionTypeToString
            Else
                Return "-"
            End If
        End Get
    End Property

    Public ReadOnly Property DryBulb As String
        Get
            If _m_DesignCondition IsNot Nothing Then
                ' Heating conditions expose DrybulbTemperature rather than the cooling side's
                ' DrybulbTemp; a display value of -5.678 returns "-5.68".
                TuTemp.SetSIVal(_m_DesignCondition.DrybulbTemperature)
                Return Math.Round(TuTemp.GetDisplayVal(), 2).ToString()
            Else
                Return "-"
            End If
        End Get
    End Property

    Public ReadOnly Property WindSpeed As String
        Get
            If _m_DesignCondition IsNot Nothing Then
                TuWind.SetSIVal(_m_DesignCondition.WindSpeed)
                Return Math.Round(TuWind.GetDisplayVal(), 2).ToString()
            Else
                Return "-"
            End If
        End Get
    End Property

    Public ReadOnly Property WindDirection As String
        Get
            If _m_DesignCondition IsNot Nothing Then
                ' Shown as stored, with no unit conversion or rounding.
                Return _m_DesignCondition.WindDirection.ToString
            Else
                Return "-"
            End If
        End Get
    End Property

    Public Sub New(designCondition As Data.ASHRAE.ASHRAEHeatingDesignCondition)
        _m_DesignCondition = designCondition
        TuTemp.Init(0.0, UnitTypes.Temparature)
        TuWind.Init(0.0, UnitTypes.Wind_Speed)
    End Sub

    Public Function GenerateWeatherData() As WeatherDayForGraphs
        If _m_DesignCondition Is Nothing Then Return Nothing
        Return _m_DesignCondition.CreateDesignConditionWeatherData
    End Function

    Public ReadOnly Property DesignConditionEnum As Data.ASHRAE.ASHRAEEnums.DesignConditionType
        Get
            If (_m_DesignCondition IsNot Nothing) Then
                Return _m_DesignCondition.DesignConditionType
            Else
                ' Returns the enum's zero value, which cannot be told apart from a real condition
                ' type equal to 0.
                Return Nothing
            End If
        End Get
    End Property
End Class

''' <summary>
''' Tree node that wraps one ASHRAE cooling design condition and shows its fields as display
''' strings, with "-" for every string when the condition is Nothing. The constructor stores the
''' condition and initialises the unit converters. Each converting getter loads the SI value with
''' SetSIVal and reads it back with GetDisplayVal, rounded to two decimals. Converters are shared
''' per unit kind, so DryBulb and Wetbulb both reuse TuTemp, each overwriting its SI value before
''' reading.
''' </summary>
Public Class ASHRAECoolingDCNode
    Inherits EDSL.Controls.Tree.Node

    ''' <summary>
    ''' Stays Nothing when the node is built with Nothing, which is why every member below checks it
    ''' first.
    ''' </summary>
    Private _m_DesignCondition As Data.ASHRAE.ASHRAECoolingDesignCondition = Nothing

    ''' <summary>
    ''' The display value reflects whatever SI value was set last, so each getter must set a value
    ''' before it reads one.
    ''' </summary>
    Private TuTemp As New TasConv.TasUnit()
    Private TuRad As New TasConv.TasUnit()
    Private TuWind As New TasConv.TasUnit()
    ''' <summary>
    ''' Kept apart from TuTemp so that ranges go through the Temperature_Difference unit type set in
    ''' the constructor.
    ''' </summary>
    Private TuTempDiff As New TasConv.TasUnit()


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
                TuTemp.SetSIVal(_m_DesignCondition.DrybulbTemp)
                ' Rounds to two decimals, so 23.456 becomes "23.46"; ToString follows the current
                ' culture's number format.
                Return Math.Round(TuTemp.GetDisplayVal(), 2).ToString()
            Else
                Return "-"
            End If
        End Get
    End Property

    Public ReadOnly Property Wetbulb As String
        Get
            If _m_DesignCondition IsNot Nothing Then
                TuTemp.SetSIVal(_m_DesignCondition.WetbulbTemp)
                Return Math.Round(TuTemp.GetDisplayVal(), 2).ToString()
            Else
                Return "-"
            End If
        End Get
    End Property

    Public ReadOnly Property MeanCoincidentDryBulbRange As String
        Get
            If _m_DesignCondition IsNot Nothing Then
                TuTempDiff.SetSIVal(_m_DesignCondition.MeanCoincidentDryBulbRange)
                Return Math.Round(TuTempDiff.GetDisplayVal(), 2).ToString()
            Else
                Return "-"
            End If
        End Get
    End Property

    Public ReadOnly Property MeanCoincidentWetBulbRange As String
        Get
            If _m_DesignCondition IsNot Nothing Then
                TuTempDiff.SetSIVal(_m_DesignCondition.MeanCoincidentWetBulbRange)
                Return Math.Round(TuTempDiff.GetDisplayVal(), 2).ToString()
            Else
                Return "-"
            End If
        End Get
    End Property

    Public ReadOnly Property TauB As String
        Get
            If _m_DesignCondition IsNot Nothing Then
                ' Optical depths skip unit conversion and rounding and print with the default
                ' ToString.
                Return _m_DesignCondition.BeamOpticalDepthTauB.ToString()
            Else
                Return "-"
            End If
        End Get
    End Property

    Public ReadOnly Property TauD As String
        Get
            If _m_DesignCondition IsNot Nothing Then
                Return _m_DesignCondition.DiffuseOpticalDepthTauD.ToString()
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
                Return _m_DesignCondition.WindDirection.ToString
            Else
                Return "-"
            End If
        End Get
    End Property

    Public Sub New(designCondition As Data.ASHRAE.ASHRAECoolingDesignCondition)
        _m_DesignCondition = designCondition
        ' Init must run before any getter converts a value; 0.0 is only a starting value, which
        ' each getter replaces through SetSIVal.
        TuTemp.Init(0.0, UnitTypes.Temparature)
        TuRad.Init(0.0, UnitTypes.Radiation)
        TuWind.Init(0.0, UnitTypes.Wind_Speed)
        TuTempDiff.Init(0.0, UnitTypes.Temperature_Difference)
    End Sub

    Public Function GenerateWeatherData() As WeatherDayForGraphs
        ' Callers get Nothing instead of an exception when no condition is wrapped.
        If _m_DesignCondition Is Nothing Then Return Nothing
        Return _m_DesignCondition.CreateDesignConditionWeatherData
    End Function

    Public ReadOnly Property DesignConditionEnum As Data.ASHRAE.ASHRAEEnums.DesignConditionType
        Get
            If (_m_DesignCondition IsNot Nothing) Then
                Return _m_DesignCondition.DesignConditionType
            Else
                ' Nothing for an enum yields its zero value, so this case cannot be told apart
                ' from a condition whose type equals 0.
                Return Nothing
            End If
        End Get
    End Property
End Class

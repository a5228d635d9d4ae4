Namespace Data.ASHRAE
    ''' <summary>
    ''' A container for the data associated with an ASHRAE heating design condition.
    ''' </summary>
    Public Class ASHRAEHeatingDesignCondition
        Inherits ASHRAEDesignCondition

        ''' <summary>
        ''' The single design dry bulb for this condition. It is applied to every hour and also used
        ''' as PeakTemp.
        ''' </summary>
        Public ReadOnly Property DrybulbTemperature() As Double


        ''' <summary>
        ''' Creates ASHRAE DesignCondition weather data for use in the Plot data.
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overrides Function CreateDesignConditionWeatherData() As WeatherDayForGraphs

            Dim weatherData As New WeatherDayForGraphs()
            weatherData.Day = CInt(ASHRAEDesignCondition.GetDayNoOf21stOfMonth(Me.Month))
            weatherData.Amended = False
            weatherData.PeakTemp = Me.DrybulbTemperature

            ' Builds a flat day. All 24 hours share the design dry bulb, wind and a fixed 60%
            ' humidity, with no radiation or cloud, so every hour equals the peak.
            For hourIndex As Integer = 1 To 24
                weatherData(hourIndex) = 0
                weatherData.DiffuseRadiation(hourIndex) = 0
                weatherData.CloudCover(hourIndex) = 0
                weatherData.DryBulb(hourIndex) = Me.DrybulbTemperature
                weatherData.Humidity(hourIndex) = 60
                weatherData.WindSpeed(hourIndex) = Me.WindSpeed
                weatherData.WindDirection(hourIndex) = Me.WindDirection
            Next

            Return weatherData

        End Function

        ''' <summary>
        ''' Constructor for the ASHRAEHeatingDesignCondition class.
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New(ByVal conditionType As ASHRAEEnums.DesignConditionType, ByVal Month As Integer, ByVal drybulb As Double, ByVal windSp As Double, ByVal WindDir As Integer)

            ' Month here is the Coldest_Month value that the database wrapper reads and passes in.
            MyBase.New(conditionType, Month, windSp, WindDir)
            _DrybulbTemperature = drybulb

        End Sub


    End Class
End Namespace

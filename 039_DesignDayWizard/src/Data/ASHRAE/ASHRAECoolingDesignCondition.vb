Namespace Data.ASHRAE
''' <summary>
''' Builds a 24-hour clear-sky cooling design day. Temperatures come from a normalised daily shape,
''' humidity from the wet-bulb, and radiation from the beam and diffuse optical depths.
''' </summary>
Public Class ASHRAECoolingDesignCondition
    Inherits ASHRAEDesignCondition

    ''' <summary>
    ''' The solar constant this class is defined with
    ''' </summary>
    ''' <remarks></remarks>
    Private Const _m_solarConstant As Double = 1367.0

#Region "Properties"

    Public ReadOnly Property DrybulbTemp As Double
        Get
            Return _DrybulbTemp
        End Get
    End Property
    Private _DrybulbTemp As Double

    Public ReadOnly Property WetbulbTemp As Double
        Get
            Return _WetbulbTemp
        End Get
    End Property
    Private _WetbulbTemp As Double

    Public ReadOnly Property MeanCoincidentDryBulbRange As Double
        Get
            Return _MeanCoincidentDryBulbRange
        End Get
    End Property
    Private _MeanCoincidentDryBulbRange As Double

    Public ReadOnly Property MeanCoincidentWetBulbRange As Double
        Get
            Return _MeanCoincidentWetBulbRange
        End Get
    End Property
    Private _MeanCoincidentWetBulbRange As Double

    Public ReadOnly Property BeamOpticalDepthTauB As Double
        Get
            Return _BeamOpticalDepthTauB
        End Get
    End Property
    Private _BeamOpticalDepthTauB As Double

    Public ReadOnly Property DiffuseOpticalDepthTauD As Double
        Get
            Return _DiffuseOpticalDepthTauD
        End Get
    End Property
    Private _DiffuseOpticalDepthTauD As Double

    Public ReadOnly Property Longitude As Double
        Get
            Return _Longitude
        End Get
    End Property
    Private _Longitude As Double

    Public ReadOnly Property Latitude As Double
        Get
            Return _Latitude
        End Get
    End Property
    Private _Latitude As Double

    Public ReadOnly Property TimeZone As Double
        Get
            Return _TimeZone
        End Get
    End Property
    Private _TimeZone As Double

#End Region

    ''' <summary>
    ''' Each hour is designTemp - range * fraction. The fraction is 0 at solar hours 14 and 15 and 1
    ''' at solar hour 5. For example, 32 with a range of 10 at fraction 0.24 gives 29.6. Day is
    ''' converted with CInt, so it must be 1 to 365.
    ''' </summary>
    Public Shared Function CreateNormalisedDailyTemperatureProfile(ByVal designTemp As Double, ByVal range As Double, ByVal Day As Double, ByVal Longitude As Double, ByVal TimeZone As Double) As Double()

        If range < 0 Then
            Throw New ArgumentException("The range given to the create the normalised daily temperature profile cannot be negative.")
        End If

        Dim returnValues(23) As Double

        '  hour, local solar time 
        Dim templateSoTShape() As Double = {0.88, 0.92, 0.95, 0.98, 1.0, 0.98, 0.91, 0.74, 0.55, 0.38, 0.23, 0.13, 0.05, 0, 0, 0.06, 0.14, 0.24, 0.39, 0.5, 0.59, 0.68, 0.75, 0.82}
        Dim EoT As Double = EquationOfTime(CInt(Day))
        Dim index As Integer = 0
        For i = 0 To 23
            ' Clock hour i+1 is turned into apparent solar time, rounded, shifted to a 0-based
            ' index and wrapped into 0 to 23. An apparent time of 0.4 rounds to 0, and -1 wraps to
            ' 23.
            index = CInt(CorrectMathModulo(CInt(Math.Round(CalculateApparentSolarTime(i + 1, EoT, Longitude, TimeZone), 0) - 1), 24))
            'Adjust using the normalised daily profile
            returnValues(i) = designTemp - (range * templateSoTShape(index))
        Next

        Return returnValues
    End Function

    ''' <summary>
    ''' Extraterrestrial flux in W/m2. It peaks near day 3 at 1367 * 1.033 = 1412.1 and falls to
    ''' about 1322 near day 185.
    ''' </summary>
    Public Shared Function CalculateExtraterrestrialRadiantFlux(ByVal day As Integer) As Double

        If day < 1 Or day > 365 Then
            Throw New ArgumentException(String.Format("The CalculateExtraterrestrialRadiantFlux method was passed a day value of {0}. This is outside of the allowable range of 1 to 365.", day))
        End If

        Dim theta As Double = Math.Cos(ConvertDecToRad(360 * (day - 3) / 365))
        Dim factor As Double = 1 + (0.033 * theta)
        Return _m_solarConstant * factor
    End Function

    ''' <summary>
    ''' Returns minutes. Day 1 gives theta = 0 and 2.2918 * (0.0075 + 0.1868 - 1.4615), which is
    ''' about -2.90 minutes.
    ''' </summary>
    Public Shared Function EquationOfTime(ByVal day As Integer) As Double
        If day < 1 Or day > 365 Then
            Throw New ArgumentException(String.Format("The EquationOfTime method was passed a day value of {0}. This is outside of the allowable range of 1 to 365.", day))
        End If

        Dim theta As Double = ConvertDecToRad((360 * (day - 1)) / 365)

        Return 2.2918 * (0.0075 + (0.1868 * Math.Cos(theta)) - (3.2077 * Math.Sin(theta)) - (1.4615 * Math.Cos(2.0 * theta)) - (4.089 * Math.Sin(2.0 * theta)))

    End Function

    'Returns the apparent solar time when given a time longitude and timezone value
    Public Shared Function CalculateApparentSolarTime(ByVal LST As Double, ByVal ET As Double, ByVal LON As Double, ByVal TZ As Double) As Double
        ' Returns hours as LST + ET/60 + (LON - 15*TZ)/15, with longitude positive east. For LON
        ' -3, TZ 0 and ET -2.9 this is LST - 0.248. The result can fall outside 0 to 24, so
        ' callers wrap it.
        If LST < 0 Or LST > 24 Then
            Throw New ArgumentException(String.Format("The local standard time should range between 0 and 24. The given value of {0} is outside this range.", LST))
        End If
        If LON < -180 Or LON > 180 Then
            Throw New ArgumentException(String.Format("The given longitude of {0} is outside of the allowable range of -180 oE to 180 oE.", LON))
        End If
        If TZ < -12 Or TZ > 14 Then
            Throw New ArgumentException(String.Format("The given timezone of {0} is outside the allowable range of -12 to 14.", TZ))
        End If

        Dim stdLong As Double = 15 * TZ

        Return LST + (ET / 60) + ((LON - stdLong) / 15)

    End Function

    ''' <summary>
    ''' Declination in degrees. Day 172 gives sin(449.75 degrees), about 1, so the result is about
    ''' 23.45.
    ''' </summary>
    Public Shared Function CalculateSolarDeclination(ByVal day As Integer) As Double
        If day < 1 Or day > 365 Then
            Throw New ArgumentException(String.Format("The CalculateSolarDeclination method was passed a day value of {0}. This is outside of the allowable range of 1 to 365.", day))
        End If

        Dim theta As Double = ConvertDecToRad((360 * (day + 284)) / 365)
        Return 23.45 * Math.Sin(theta)

    End Function

    ''' <summary>This function should only be used if you're dealing with longitudes and latitudes
    ''' on a regional level. If you're dealing with a local level you should modify the function
    ''' to receive longitude as a parameter.
    ''' </summary>
    ''' <param name="AST"></param>
    ''' <param name="Lat"></param>
    ''' <param name="solarDec"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    '''
    Public Shared Function CalculateSolarAltitudeAngle(ByVal AST As Double, ByVal Lat As Double, ByVal solarDec As Double) As Double
        ' The result is in degrees and is negative while the sun is below the horizon.
        If Lat < -90 Or Lat > 90 Then
            Throw New ArgumentException(String.Format("The given latitude of {0} is outside of the allowable range of -90 oN to 90 oN.", Lat))
        End If

        ' Zero at solar noon, 15 degrees per hour, negative in the morning: an AST of 9 gives -45.
        Dim solHrAngle As Double = 15 * (AST - 12)

        Return Math.Asin((Math.Cos(ConvertDecToRad(Lat)) * Math.Cos(ConvertDecToRad(solarDec)) * Math.Cos(ConvertDecToRad(solHrAngle))) + (Math.Sin(ConvertDecToRad(Lat)) * Math.Sin(ConvertDecToRad(solarDec)))) * 180 / Math.PI

    End Function

    ''' <summary>
    ''' 
    ''' </summary>
    ''' <param name="AST"></param>
    ''' <param name="solarAltitude"></param>
    ''' <param name="solarDec"></param>
    ''' <returns></returns>
    ''' <remarks>The solar azimuth angle reading is positive if the sun is west of the local meridian,
    ''' rises in the east and is negative if the sun is east of the local meridian
    '''
    ''' The solar hour angle is zero at noon (12 noon is when the earth's positioned such that it 
    ''' is closest to the sun). It increases at 15 (degrees) per hour and positive in the afternoon,
    ''' diminishing to negative before local sunrise, meaning the solarHrAngle has to be negative...
    ''' so, an increased hour angle means later in the day (positive) whilst a decreased hour angle
    ''' means earlier in the day (negative).
    '''
    ''' The calculation is done in 2 steps:
    ''' 1: Find the sin function of the Az angle
    ''' 2: Use an inverse sine function to find the Az angle
    '''
    ''' </remarks>
    Public Shared Function CalculateSolarAzimuthAngle(ByVal AST As Double, ByVal solarAltitude As Double, ByVal solarDec As Double) As Double

        ' Asin only returns -90 to 90 degrees, so the result never gives more than 90 degrees
        ' either side of south.
        Dim solarHrAngle As Double = 15 * (AST - 12)

        Dim total As Double = Math.Sin(ConvertDecToRad(solarHrAngle)) * Math.Cos(ConvertDecToRad(solarDec)) / Math.Cos(ConvertDecToRad(solarAltitude))

        Return 180 * Math.Asin(total) / Math.PI

    End Function

    ''' <summary>
    ''' </summary>
    ''' <param name="solarAltitude"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function CalculateAirMass(ByVal solarAltitude As Double) As Double
        'As a function of solar altitude
        Dim theta As Double = Math.Sin(ConvertDecToRad(solarAltitude))
        ' Altitude is in degrees. At 90 degrees the air mass is about 1.0. At 30 degrees, sin is
        ' 0.5 and the factor is about 0.0014, giving about 1.99.
        Dim factor As Double = 0.50572 * (6.07995 + solarAltitude) ^ -1.6364
        Return 1 / (theta + factor)

    End Function

    Public Shared Function CalculateDiffuseHorizontalIrradianceEd(ByVal extRadFlux As Double, ByVal taub As Double, ByVal taud As Double, ByVal airMass As Double) As Double

        ' The exponent on air mass depends on both optical depths. Diffuse irradiance is E0 *
        ' exp(-taud * m^ad).
        Dim intermediate As Double = 0.507 + (0.205 * taub) - (0.08 * taud) - (0.19 * taub * taud)
        Dim denom As Double = airMass ^ intermediate
        Return extRadFlux * Math.Exp(-taud * denom)

    End Function

    Public Shared Function CalculateBeamNormalIrradianceEb(ByVal extRadFlux As Double, ByVal taub As Double, ByVal taud As Double, ByVal airMass As Double) As Double

        ' Beam normal irradiance is E0 * exp(-taub * m^ab), with the exponent ab built from both
        ' depths.
        Dim intermediate As Double = 1.454 - (0.406 * taub) - (0.268 * taud) + (0.021 * taub * taud)
        Dim denom As Double = airMass ^ intermediate
        Return extRadFlux * Math.Exp(-taub * denom)

    End Function

    Private Shared Function ConvertDecToRad(ByVal angleDeg As Double) As Double

        Return (Math.PI * angleDeg) / 180.0

    End Function

    ''' <summary>Saturated Vapour Pressure in kPa</summary>
    ''' <param name="temp"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function svp(ByVal temp As Double) As Double
        ' The logarithm is taken in pascals and the result is returned in kPa. About 2.339 kPa is
        ' returned at 20 C.
        Dim kelvin As Double = temp + 273.15

        If kelvin <= 0 Then
            Throw New Exception("The temperature passed to the SVP is at or below absolute zero!")
        End If

        'Part 1
        Dim logPw As Double = 0.0
        ' Below 0 C the saturation pressure is over ice, and the water formula is used from 0 C
        ' upwards.
        If temp < 0 Then
            Dim C1 = -5674.5359
            Dim C2 = 6.3925247
            Dim C3 = -0.009677843
            Dim C4 = 0.00000062215701
            Dim C5 = 0.0000000020747825
            Dim C6 = -9.484024E-13
            Dim C7 = 4.1635019

            logPw = (C1 / kelvin) + C2 + (kelvin * (C3 + (kelvin * (C4 + (kelvin * (C5 + (C6 * kelvin))))))) + (C7 * Math.Log(kelvin))

        Else
            Dim C8 = -5800.2206
            Dim C9 = 1.3914993
            Dim C10 = -0.048640239
            Dim C11 = 0.000041764678
            Dim C12 = -0.000000014452093
            Dim C13 = 6.5459673

            logPw = (C8 / kelvin) + C9 + (kelvin * (C10 + (kelvin * (C11 + (C12 * kelvin))))) + (C13 * Math.Log(kelvin))

        End If
        'Part 2
        Dim Pw As Double = Math.Exp(logPw)

        'Part 3 - convert to kilopascals
        Pw = Pw * 0.001

        Return Pw

    End Function

    Public Shared Function CalculateHumidityRatioFromWetbulbTemp(ByVal drybulbTemp As Double, ByVal wetbulbTemp As Double) As Double

        Dim humidityRatio As Double
        ' Above a 90 C wet-bulb the value continues the straight line through the results at 85
        ' and 90. The recursion stops because both of those take the direct branch.
        If wetbulbTemp <= 90 Then

            'Step 3 -  calculate the vapour pressure at wetbulb temperature
            Dim Pws As Double = svp(wetbulbTemp)
            ' Saturation humidity ratio at the wet-bulb, for a fixed sea-level pressure of 101.325
            ' kPa. 0.621945 is the molar mass ratio of water to dry air.
            Dim Ws As Double = (0.621945 * Pws) / (101.325 - Pws)

            'Step 4 - Calculate Humidity ratio
            Dim numerator As Double = ((2450 + ((1.805 - 4.184) * wetbulbTemp)) * Ws) - (1.012 * (drybulbTemp - wetbulbTemp))
            ' The psychrometric equation gives the humidity ratio in kg of water per kg of dry
            ' air.
            Dim denominator As Double = 2450 + (1.805 * drybulbTemp) - (4.184 * wetbulbTemp)
            humidityRatio = numerator / denominator

        Else
            'Linear interpolation between the values at 85 and 90
            Dim humdRat85 As Double = CalculateHumidityRatioFromWetbulbTemp(drybulbTemp, 85)
            Dim humdRat90 As Double = CalculateHumidityRatioFromWetbulbTemp(drybulbTemp, 90)

            humidityRatio = humdRat85 + (((wetbulbTemp - 85) * (humdRat90 - humdRat85)) / 5)

        End If

        Return humidityRatio

    End Function

    Public Shared Function CalculateRelativeHumidityFromTempAndHR(ByVal db As Double, ByVal hr As Double) As Double
        Dim Pws As Double = svp(db)
        ' Vapour pressure is recovered from the humidity ratio at 101.325 kPa. The relative
        ' humidity is returned as a percentage.
        Dim Pw As Double = (101.325 * hr) / (0.621945 + hr)
        Return 100 * Pw / Pws
    End Function

#Region "ASHRAEDesignCondition Implemented Functions"

    Public Overrides Function CreateDesignConditionWeatherData() As WeatherDayForGraphs

        ' The design day is always the 21st of the given month.
        Dim Day As Double = CType(GetDayNoOf21stOfMonth(Month), Double)
        Dim meanDailyDryBulbTemps() As Double = CreateNormalisedDailyTemperatureProfile(DrybulbTemp, MeanCoincidentDryBulbRange, Day, Longitude, TimeZone)
        Dim meanDailyWetBulbTemps() As Double = CreateNormalisedDailyTemperatureProfile(WetbulbTemp, MeanCoincidentWetBulbRange, Day, Longitude, TimeZone)
        Dim relativeHumidity(24 - 1) As Double

        'Ensure that the wetbulbTemps are never greater than the
        'drybulb temps, otherwise issues will occur when calculating HR
        Dim humidityRatio As Double = 0
        ' Dry-bulb based conditions pull the wet-bulb down to the dry-bulb, and wet-bulb based
        ' conditions raise the dry-bulb to the wet-bulb. Any other condition type throws, so a new
        ' cooling enum member needs a case here.
        For i = 0 To 23
            Select Case DesignConditionType
                Case ASHRAEEnums.DesignConditionType.AnnualCoolingDB0p4, ASHRAEEnums.DesignConditionType.AnnualCoolingDB1,
                     ASHRAEEnums.DesignConditionType.AnnualCoolingDB2,
                     ASHRAEEnums.DesignConditionType.MonthlyCoolingDB0p4Jan To ASHRAEEnums.DesignConditionType.MonthlyCoolingDB10Dec
                    meanDailyWetBulbTemps(i) = Math.Min(meanDailyDryBulbTemps(i), meanDailyWetBulbTemps(i))
                Case ASHRAEEnums.DesignConditionType.AnnualCoolingWB0p4, ASHRAEEnums.DesignConditionType.AnnualCoolingWB1,
                     ASHRAEEnums.DesignConditionType.AnnualCoolingWB2,
                     ASHRAEEnums.DesignConditionType.MonthlyCoolingWB0p4Jan To ASHRAEEnums.DesignConditionType.MonthlyCoolingWB10Dec
                    meanDailyDryBulbTemps(i) = Math.Max(meanDailyDryBulbTemps(i), meanDailyWetBulbTemps(i))
                Case Else
                    Throw New NotImplementedException("New enum passed to the CreateDesignConditionWeatherData method")
            End Select
            'Calculate the humidity ratio, Wk - humidity ratio
            humidityRatio = CalculateHumidityRatioFromWetbulbTemp(meanDailyDryBulbTemps(i), meanDailyWetBulbTemps(i))
            relativeHumidity(i) = CalculateRelativeHumidityFromTempAndHR(meanDailyDryBulbTemps(i), humidityRatio)
        Next

        Dim extRadFlux As Double = CalculateExtraterrestrialRadiantFlux(CType(Day, Integer))
        Dim eot As Double = EquationOfTime(CType(Day, Integer))
        Dim solDec As Double = CalculateSolarDeclination(CType(Day, Integer))
        Dim solarBeamMHorizontal(24 - 1) As Double
        Dim solarDiffuseHorizontal(24 - 1) As Double
        Dim solarAltitude As Double = 0.0
        Dim airMassAlt As Double = 0.0
        Dim beamNormIrrad As Double = 0.0
        For i = 0 To 23
            ' Index i holds clock hour i+1, the same hours as the temperature profile.
            solarAltitude = CalculateSolarAltitudeAngle(CalculateApparentSolarTime(CType(i + 1, Integer), eot, Longitude, TimeZone), Latitude, solDec)
            'Only calculate the solar fluxes when the sun is up;
            'if the altitude is less than zero then the sun won't be beaming down
            If solarAltitude > 0 Then
                airMassAlt = CalculateAirMass(solarAltitude)
                beamNormIrrad = CalculateBeamNormalIrradianceEb(extRadFlux, BeamOpticalDepthTauB, DiffuseOpticalDepthTauD, airMassAlt)
                ' cos(90 - altitude) is sin(altitude), which projects the beam onto a horizontal
                ' surface.
                solarBeamMHorizontal(i) = beamNormIrrad * Math.Cos(ConvertDecToRad(90 - solarAltitude))
                solarDiffuseHorizontal(i) = CalculateDiffuseHorizontalIrradianceEd(extRadFlux, BeamOpticalDepthTauB, DiffuseOpticalDepthTauD, airMassAlt)
            Else
                solarBeamMHorizontal(i) = 0.0
                solarDiffuseHorizontal(i) = 0.0
            End If
        Next

        'Create a weather day
        Dim weatherDay As New WeatherDayForGraphs
        With weatherDay
            .Day = CType(Day, Integer)
            .Amended = False
            .PeakTemp = DrybulbTemp

            ' WeatherDayForGraphs is indexed 1 to 24, so each array is read at i - 1. GlobalRadiation holds
            ' the total horizontal radiation, beam plus diffuse. Cloud cover is 0 because the day
            ' is clear-sky.
            For i = 1 To 24
                'Set the hourly values
                .GlobalRadiation(i) = solarBeamMHorizontal(i - 1) + solarDiffuseHorizontal(i - 1)
                .DiffuseRadiation(i) = solarDiffuseHorizontal(i - 1)
                .CloudCover(i) = 0.0
                .DryBulb(i) = meanDailyDryBulbTemps(i - 1)
                .Humidity(i) = relativeHumidity(i - 1)
                .WindSpeed(i) = WindSpeed
                .WindDirection(i) = WindDirection
            Next
        End With

        Return weatherDay
    End Function

#End Region

    ''' <summary>Calculates a mod b, always returning a value in the range 0 to b - 1 for positive b.</summary>
    '''
    ''' <param name="a">
    ''' The value that you want to calculate mod p for
    ''' </param>
    ''' <param name="b">
    ''' The value p that you're wanting to calculate a mod p for.
    ''' N.B. the value of a_mod_b is dependant on the sign of b,
    ''' if b is more than zero then the correct value of a_mod_b is returned,
    ''' if b is less than zero then the negative of the correct value is returned
    ''' </param>
    '''
    ''' <returns>The value of a mod b</returns>
    '''
    '''<remarks></remarks>
    Public Shared Function CorrectMathModulo(ByVal a As Integer, ByVal b As Integer) As Double

        ' VB Mod keeps the sign of a, so b is added before the second Mod. For a = -1 and b = 24
        ' the result is 23.
        Return (((a Mod b) + b) Mod b)

    End Function

    ''' <summary>
    ''' The base constructor runs first, so month and wind are checked before the null checks.
    ''' windDirection is rounded to Integer before the base validates it. Location and time zone use
    ''' the same ranges as the solar-time and altitude methods, so those calls cannot throw on them
    ''' later. The dry-bulb and wet-bulb values are not checked.
    ''' </summary>
    Public Sub New(ByVal conditionType As ASHRAEEnums.DesignConditionType, ByVal Month As Integer, ByVal windSpeed As Double, ByVal windDirection As Double, ByVal weatherData As ASHRAEWeatherLocation, ByVal args As ASHRAECoolingDesignConditionConArgs)
        MyBase.New(conditionType, Month, windSpeed, CType(windDirection, Integer))

        If weatherData Is Nothing Then
            Throw New ArgumentNullException("weatherData")
        End If

        If args Is Nothing Then
            Throw New ArgumentNullException("args")
        End If

        If args.MeanCoincidentDryBulbRange < 0 Then
            Throw New ArgumentException("The MeanCoincidentDryBulb property of the the ASHRAECoolingDesignCondition cannot be less than or equal to zero.")
        End If

        If args.MeanCoincidentWetBulbRange < 0 Then
            Throw New ArgumentException("The MeanCoincidentWetBulb property of the the ASHRAECoolingDesignCondition cannot be less than or equal to zero.")
        End If

        If args.tauB < 0 Then
            Throw New ArgumentException("TauB cannot be less than 0.")
        End If

        If args.tauD < 0 Then
            Throw New ArgumentException("TauD cannot be less than 0.")
        End If

        If weatherData.Longitude < -180 Or weatherData.Longitude > 180 Then
            Throw New ArgumentException(String.Format("The given longitude of {0} is outside of the allowable range of -180 oE to 180 oE.", weatherData.Longitude))
        End If

        If weatherData.Latitude < -90 Or weatherData.Latitude > 90 Then
            Throw New ArgumentException(String.Format("The given latitude of {0} is outside of the allowable range of -90 oN to 90 oN.", weatherData.Latitude))
        End If

        If weatherData.TimeZone < -12 Or weatherData.TimeZone > 14 Then
            Throw New ArgumentException(String.Format("The given timezone of {0} is outside the allowable range of -12 to 14.", weatherData.TimeZone))
        End If

        'After the checks have already taken place just set the local variables
        Me._DrybulbTemp = args.dryBulb
        Me._WetbulbTemp = args.wetbulb

        Me._MeanCoincidentDryBulbRange = args.MeanCoincidentDryBulbRange
        Me._MeanCoincidentWetBulbRange = args.MeanCoincidentWetBulbRange

        Me._BeamOpticalDepthTauB = args.tauB
        Me._DiffuseOpticalDepthTauD = args.tauD

        Me._Longitude = weatherData.Longitude
        Me._Latitude = weatherData.Latitude
        Me._TimeZone = weatherData.TimeZone

    End Sub
End Class

Public Class ASHRAECoolingDesignConditionConArgs

    Public dryBulb As Double
    Public wetbulb As Double
    Public MeanCoincidentDryBulbRange As Double
    Public MeanCoincidentWetBulbRange As Double
    Public tauB As Double
    Public tauD As Double

End Class
End Namespace

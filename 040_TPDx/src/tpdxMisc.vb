' The project's unit helpers, FmtStr and SetupASCtrl (taken from 005's tpdxMisc: the members 040 calls).
Imports System.Math

Module tpdxMisc


    'Gets the humidity ratio corresponding to the given dewpoint, where the units for
    'dewpoint and the returned value are degC and kg/kg.  Note that a dewpoint of
    '4.3 gives a return value of 0.00612.  The power of the TPD controller is that it
    'accepts a given control temperature and a given sensor temperature.  We use it
    'to sense the humidity of the source (e.g., exhaust air), say 0.012 kg/kg, and
    'dial in a control temperature corresponding to that humidity (4.3 deg in the
    'above cited case).

    'This version of the code for calculating humidity ration is verified against ASHRAE values at 40, 80, and 120
    Public PATMOS As Double = 101.325

    ''' <summary>
    ''' Humidity ratio W = 0.62197 * pws / (PATMOS - pws), both pressures in kPa. Example: a
    ''' dewpoint of 20 gives pws of about 2.339, so W = 0.62197 * 2.339 / 98.986, about 0.0147
    ''' kg/kg.
    ''' </summary>
    Public Function HumratFromDewpoint(ByVal dewpoint As Double) As Double
        Dim VPSAT, VP As Double
        VPSAT = SaturatedVapourPressure(dewpoint)
        VP = PATMOS - VPSAT 'Vapor Pressure
        ' The denominator reaches zero or goes negative once pws nears PATMOS (a dewpoint near 100
        ' C). The floor of 0.01 keeps the result finite and positive, though very large.
        If VP < 0.01 Then VP = 0.01
        Return (0.62197 * VPSAT / (VP))
    End Function

    'Returns the saturated vapor partial pressure in DB^2 corresponding to a given Temp in C.
    'In the TPD controller one can input H, the enthalpy of the outside air as well as the
    '  temperature of the outside air (which defines the plant temperature CO2).  If we are
    '  equipped with an outside air humidity sensor, that gives the relative humidity in
    '  percent.  For a given temperature in C, Relative Humidity = 100 * Partial_Pressure_Of_Vapor /
    '  SaturatedVapourPressure (this function).  Thus by sensing relative humidity and
    '  temperature, one can determine the Partial_Pressure_Of_Vapor.  Then one can solve the
    '  equation H = 1.006 * Temp + HRAT * (2501 + 1.805 * Temp) for H (this function).
    '  Hence as required one can measure temperature and humidity ratio to derive the enthalpy.
    '  REFERENCES
    ' 1. See page 6.2 of the 2001 ASHRAE Fundamentals Chapter.
    ' 2. See also:  http://www.comfortgroup.com/moistgas.html
    'This version of the code for calculating saturated vapor pressure is verified against ASHRAE values at 40, 80, and 120
    Public Function SaturatedVapourPressure(ByVal temp As Double) As Double
        ' temp is in degC and is converted to K below. Log is the natural log. Exp(Result) is in
        ' Pa, so the 0.001 factor returns kPa, matching PATMOS. Example: 20 C gives about 2.339
        ' kPa.
        Dim temp_Kelvin As Double
        Dim C1, C2, C3, C4, C5, C6 As Double
        Dim Result As Double
        C1 = -0.58002206 * 10 ^ 4
        C2 = 0.13914993 * 10 ^ 1
        C3 = -0.048640239 * 10 ^ 0
        C4 = 0.41764678 * 10 ^ -4
        C5 = -0.14452093 * 10 ^ -7
        C6 = 0.65459673 * 10 ^ 1
        temp_Kelvin = temp + 273.15
        Result = C1 / temp_Kelvin + C2 + temp_Kelvin * (C3 + temp_Kelvin * (C4 + C5 * temp_Kelvin)) + C6 * Log(temp_Kelvin)
        Return 0.001 * Exp(Result)
    End Function

    ''' <summary>
    ''' Example: 212 F gives 100 C and 32 F gives 0 C.
    ''' </summary>
    Public Function Temperature_CfromF(ByVal FTemp As Double) As Double
        'Conversion from F to C a temperature.  F and C refer to Fahrenheit and Celsius respectively.
        Return (FTemp - 32) * (5 / 9)
    End Function
    ''' <summary>
    ''' There is no 32 offset because this converts a difference. Example: a rise of 18 F gives 10
    ''' C.
    ''' </summary>
    Public Function DeltaT_CfromF(ByVal FDT As Double) As Double
        'Conversion from F to C a difference (or difference-squared) of temperatures.
        'This function serves to convert a deltaT in F to a delta-temperature in C
        'as well as a delta-T squared in F to a delta-T square in C
        Return FDT * (5 / 9)
    End Function
    ''' <summary>
    ''' Only the properties set in the chosen Case are written. Any other controller property keeps
    ''' its previous value, so Press and AlwaysReturnOne leave Gradient unchanged. A preset that has
    ''' no Case leaves the controller untouched. The return value is always 0.
    ''' </summary>
    Public Function SetupASCtrl(ByRef myCtrl As TPD.Controller, ByVal myPreset As CtrlSetup,
                           Optional ByVal extra1 As Double = 0, Optional ByVal extra2 As Double = 0)
        With myCtrl
            Select Case myPreset
                'Extra1 contains the setpoint and an optional extra2 contains a band,
                'unless otherwise stated in the prolog.
                Case CtrlSetup.ThermUL 'Thermostat Upper Limit
                    .Band = extra2
                    .ControlType = TPD.tpdControlType.CTRL_TYPE_LINEAR
                    .Gradient = 1
                    .Max = 1
                    .Min = 0
                    .SensorType = TPD.tpdSensorType.CONTROL_TEMPERATURE_UNIT_A
                    .SensorPresetType = TPD.tpdSensorPresetType.SENSOR_PRESET_CONTROL_Abs_LIMIT_HIGHALARM
                    .Setpoint = extra1
                Case CtrlSetup.ThermLL 'Thermostat Lower Limit
                    .Band = extra2
                    .ControlType = TPD.tpdControlType.CTRL_TYPE_LINEAR
                    .Gradient = -1
                    .Max = 1
                    .Min = 0
                    .SensorType = TPD.tpdSensorType.CONTROL_TEMPERATURE_UNIT_A
                    .SensorPresetType = TPD.tpdSensorPresetType.SENSOR_PRESET_CONTROL_Abs_LIMIT_LOWALARM
                    .Setpoint = extra1
                Case CtrlSetup.TempHighZero
                    .Band = extra2
                    .ControlType = TPD.tpdControlType.CTRL_TYPE_LINEAR
                    .Gradient = -1 'Reversed Relationship
                    .Max = 1
                    .Min = 0
                    .SensorType = TPD.tpdSensorType.CONTROL_TEMPERATURE
                    .Setpoint = extra1
                Case CtrlSetup.TempLowZero
                    .Band = extra2
                    .ControlType = TPD.tpdControlType.CTRL_TYPE_LINEAR
                    .Gradient = +1
                    .Max = 1
                    .Min = 0
                    .SensorType = TPD.tpdSensorType.CONTROL_TEMPERATURE
                    .Setpoint = extra1
                Case CtrlSetup.TempPassThrough
                    ' Only extra1 is used here. Band, Gradient, Max and Min keep their previous
                    ' values.
                    .ControlType = TPD.tpdControlType.CTRL_TYPE_DT_LOAD
                    .Setpoint = extra1
                    .SensorType = TPD.tpdSensorType.CONTROL_TEMPERATURE
                Case CtrlSetup.ThermBothL
                    .Band = extra2
                    .ControlType = TPD.tpdControlType.CTRL_TYPE_LINEAR
                    .Gradient = -1
                    .Max = 1
                    ' This preset breaks the general rule: extra1 goes to Min rather than
                    ' Setpoint, and Setpoint is forced to 0.
                    .Min = extra1
                    .SensorType = TPD.tpdSensorType.CONTROL_TEMPERATURE_UNIT_A
                    .SensorPresetType = TPD.tpdSensorPresetType.SENSOR_PRESET_CONTROL_Abs_LIMIT_BOTH
                    .Setpoint = 0
                Case CtrlSetup.Press
                    .ControlType = TPD.tpdControlType.CTRL_TYPE_LINEAR
                    .SensorType = TPD.tpdSensorType.PRESSURE
                    .Setpoint = extra1
                    .Band = extra2
                    .Min = 0
                    .Max = 1
                Case CtrlSetup.AlwaysReturnOne
                    .ControlType = TPD.tpdControlType.CTRL_TYPE_LINEAR
                    ' With Min and Max both 1 the output is pinned at 1 whatever the sensor reads.
                    ' No sensor type is set, and extra1 and extra2 are ignored.
                    .Min = 1
                    .Max = 1
                    .Setpoint = 0
                Case CtrlSetup.TempDifference
                    .ControlType = TPD.tpdControlType.CTRL_TYPE_DT
                    .SensorType = TPD.tpdSensorType.CONTROL_TEMPERATURE
                    .Setpoint = extra1 'Return a temp offset from control temperature.
                    .Band = extra2
                    .Gradient = +1 'increasing throttle ==> increasing temperature.
                    .Max = 1       'This is not vital for SETPOINT
                    .Min = 0       'This is not vital for SETPOINT
                Case CtrlSetup.EnthLowZero
                    .Band = extra2
                    .ControlType = TPD.tpdControlType.CTRL_TYPE_LINEAR
                    .Gradient = +1
                    .Max = 1
                    .Min = 0
                    .SensorType = TPD.tpdSensorType.ENTHALPY_CONTROL_OA
                    .Setpoint = extra1
            End Select
        End With
        Return 0
    End Function

    ''' <summary>
    ''' Converts a flow per floor area from cfm/ft2 to l/s/m2 (1 cfm/ft2 = 5.08 l/s/m2).
    ''' </summary>
    Public Function FlowPerArea_LSM2fromCFMft(ByVal cfmft As Double) As Double
        Return cfmft * 0.47194745 / 0.09290304
    End Function

    Dim RM As System.Resources.ResourceManager = My.Resources.ResourceManager

    ''' <summary>
    ''' The resource text must hold the {0}-style placeholders. String.Format throws FormatException
    ''' if it refers to more arguments than this overload passes.
    ''' </summary>
    Function FmtStr(ByVal ResourceString As String, ByVal InsertString1 As String) As String
        Return String.Format(RM.GetString(ResourceString), InsertString1)
    End Function

    Function FmtStr(ByVal ResourceString As String, ByVal InsertString1 As String, ByVal InsertString2 As String) As String
        Return String.Format(RM.GetString(ResourceString), InsertString1, InsertString2)
    End Function

    Function FmtStr(ByVal ResourceString As String, ByVal InsertString1 As String, ByVal InsertString2 As String,
        ByVal InsertString3 As String) As String
        Return String.Format(RM.GetString(ResourceString), InsertString1, InsertString2, InsertString3)
    End Function
End Module

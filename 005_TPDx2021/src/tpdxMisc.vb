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
    ''' Same pattern as SetupASCtrl for plant controllers. Properties outside the chosen Case are
    ''' kept, an unmatched preset changes nothing, and the return value is always 0.
    ''' </summary>
    Public Function SetupWSCtrl(ByRef myCtrl As TPD.PlantController, ByVal myPreset As WSCtrlSetup,
                           Optional ByVal extra1 As Double = 0, Optional ByVal extra2 As Double = 0)
        With myCtrl
            Select Case myPreset
                'Extra1 contains the setpoint and an optional extra2 contains a band,
                'unless otherwise stated in the prolog.
                Case WSCtrlSetup.Load
                    .Band = extra2
                    .ControlType = TPD.tpdControlType.CTRL_TYPE_LINEAR
                    .Gradient = 1
                    .Max = 1
                    .Min = 0
                    .SensorType = TPD.tpdSensorType.CONTROL_LOAD
                    .Setpoint = extra1
                Case WSCtrlSetup.TempLowZero
                    .Band = extra2
                    .ControlType = TPD.tpdControlType.CTRL_TYPE_LINEAR
                    .Gradient = +1 'Normal Relationship
                    .Max = 1
                    .Min = 0
                    .SensorType = TPD.tpdSensorType.CONTROL_TEMPERATURE
                    .Setpoint = extra1
                Case WSCtrlSetup.TempHighZero
                    .Band = extra2
                    .ControlType = TPD.tpdControlType.CTRL_TYPE_LINEAR
                    .Gradient = -1 'Reversed Relationship
                    .Max = 1
                    .Min = 0
                    .SensorType = TPD.tpdSensorType.CONTROL_TEMPERATURE
                    .Setpoint = extra1
                Case WSCtrlSetup.TempDifference
                    .ControlType = TPD.tpdControlType.CTRL_TYPE_DT
                    .SensorType = TPD.tpdSensorType.CONTROL_TEMPERATURE
                    .Setpoint = extra1 'Return a temp offset from control temperature.
                    .Band = extra2
                    .Gradient = +1 'increasing throttle ==> increasing temperature.
                    .Max = 1       'This is not vital for SETPOINT
                    .Min = 0       'This is not vital for SETPOINT
            End Select
        End With
        Return 0
    End Function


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

    ''' <summary>
    ''' True only when no other system in the project has the same type as mysystem.
    ''' </summary>
    Public Function MustClearSeparate(ByVal mysystem As HVACSystem)
        For Each sys As HVACSystem In mysystem.Project.Systems
            If sys IsNot mysystem Then
                If sys.Type = mysystem.Type Then
                    Return False
                End If
            End If
        Next
        Return True
    End Function
    ''' <summary>
    ''' False if NewType is itself one of the sharing types, or if any other system already has one
    ''' of them. An empty sharingTypes collection gives True.
    ''' </summary>
    Public Function MustClearShared(ByVal mySystem As HVACSystem, ByVal NewType As SystemType, ByVal sharingTypes As Collection) As Boolean
        Dim sys As HVACSystem
        For Each tsys As SystemType In sharingTypes
            If tsys = NewType Then Return False
        Next
        For Each tsys As SystemType In sharingTypes
            For Each sys In mySystem.Project.Systems
                If sys IsNot mySystem Then
                    If sys.Type = tsys Then Return False
                End If
            Next
        Next
        Return True
    End Function
    'This routine returns the list of systems which share the same group with the current NPO system.
    Public Function GetNPOSharedPlant(ByVal GrpType As GroupType) As Collection
        Dim returnCol As Collection
        returnCol = New Collection

        Select Case GrpType
            Case GroupType.Heating
                returnCol.Add(SystemType.sysBaseline1)
                returnCol.Add(SystemType.sysBaseline5)
                returnCol.Add(SystemType.sysBaseline7)
                returnCol.Add(SystemType.sysBaseline11)
                returnCol.Add(SystemType.sysBaseline12)
            Case GroupType.Cooling
                returnCol.Add(SystemType.sysBaseline7)
                returnCol.Add(SystemType.sysBaseline8)
                returnCol.Add(SystemType.sysBaseline12)
                returnCol.Add(SystemType.sysBaseline13)
            Case GroupType.Fuel
                returnCol.Add(SystemType.sysBaseline3)
                returnCol.Add(SystemType.sysBaseline9)
                returnCol.Add(SystemType.sysBaseline9Multi)
            Case GroupType.Electrical
                returnCol.Add(SystemType.sysBaseline6)
                returnCol.Add(SystemType.sysBaseline8)
                returnCol.Add(SystemType.sysBaseline10)
                returnCol.Add(SystemType.sysBaseline10Multi)
                returnCol.Add(SystemType.sysBaseline13)
            Case Else
                ' Callers loop over this result with For Each, so any group type outside these
                ' four would fail there.
                returnCol = Nothing
        End Select
        Return returnCol
    End Function

    ''' <summary>
    ''' The search runs over types in list order, then over systems in project order, and returns
    ''' the first match. Each matched system must be the class named in its Case, or DirectCast
    ''' throws InvalidCastException. The lookup reads only other systems' properties, not Plantroom
    ''' lists, so a created group is found later only after it is stored on a system. With CreateNew
    ''' False the result is Nothing when no other system matches.
    ''' </summary>
    Public Function GetNPOSharedElectricGroup(ByVal mySystem As HVACSystem, ByVal CreateNew As Boolean) As ElecGroup
        For Each sysNo As SystemType In GetNPOSharedPlant(GroupType.Electrical)
            For Each sys As HVACSystem In mySystem.Project.Systems
                If sys IsNot mySystem Then
                    If sys.Type = sysNo Then
                        Select Case sysNo
                            'Direct Electric Heating Group
                            Case SystemType.sysBaseline6 : Return DirectCast(sys, npoPackVAVPFP).HeatingCircuit
                            Case SystemType.sysBaseline8 : Return DirectCast(sys, npoVAVPFP).HeatingCircuit
                            Case SystemType.sysBaseline10 : Return DirectCast(sys, npoHeatingVentilation).HeatElec
                            Case SystemType.sysBaseline10Multi : Return DirectCast(sys, npoHeatingVentilationMulti).HeatElec
                            Case SystemType.sysBaseline13 : Return DirectCast(sys, npoSZCVER).ElecCircuit
                                'Misc Parts of Plant
                            Case SystemType.sysBaseline7
                            Case SystemType.sysBaseline9
                            Case Else : DBGMSG("DEBUG ERROR: Unexpected System Type")
                        End Select
                    End If
                End If
            Next
        Next
        If Not CreateNew Then
            Return Nothing
        End If
        ' The new group is added to Plantroom.ElectricGroups before it is returned to the caller.
        Dim grpelec As New ElecGroup(mySystem.Project.Plantroom)
        grpelec.Name = RM.GetString("LBL_ElectricalGroupDirectElectric")
        grpelec.ElectricalGroupType = TPD.tpdElectricalGroupType.ELEC_GROUP_NONE
        mySystem.Project.Plantroom.ElectricGroups.Add(grpelec)
        Return grpelec
    End Function

    ''' <summary>
    ''' Same search order and cast rule as GetNPOSharedElectricGroup. The new FuelGroup is added to
    ''' Plantroom.FuelGroups.
    ''' </summary>
    Public Function GetNPOSharedFuelGroup(ByVal mySystem As HVACSystem, ByVal CreateNew As Boolean) As FuelGroup
        For Each sysNo As SystemType In GetNPOSharedPlant(GroupType.Fuel)
            For Each sys As HVACSystem In mySystem.Project.Systems
                If sys IsNot mySystem Then
                    If sys.Type = sysNo Then
                        Select Case sysNo
                            Case SystemType.sysBaseline3 : Return DirectCast(sys, npoPSZAC).HeatCircuit
                            Case SystemType.sysBaseline9 : Return DirectCast(sys, npoHeatingVentilation).HeatFuel
                            Case SystemType.sysBaseline9Multi : Return DirectCast(sys, npoHeatingVentilationMulti).HeatFuel
                            Case Else : DBGMSG("DEBUG ERROR: Unexpected System Type")
                        End Select
                    End If
                End If
            Next
        Next
        If Not CreateNew Then
            Return Nothing
        End If
        Dim grp As New FuelGroup(mySystem.Project.Plantroom)
        mySystem.Project.Plantroom.FuelGroups.Add(grp)
        Return grp
    End Function

    ''' <summary>
    ''' The search returns the first other system whose type is in the Heating list, in list order.
    ''' With CreateNew False the result is Nothing when none is found.
    ''' </summary>
    Public Function GetNPOSharedHotWaterCircuit(ByVal mySystem As HVACSystem, ByVal CreateNew As Boolean) As npoHeating
        For Each sysNo As SystemType In GetNPOSharedPlant(GroupType.Heating)
            For Each sys As HVACSystem In mySystem.Project.Systems
                If sys IsNot mySystem Then
                    If sys.Type = sysNo Then
                        Select Case sysNo
                            Case SystemType.sysBaseline1 : Return DirectCast(sys, npoPTAC).HeatCircuit
                            Case SystemType.sysBaseline5 : Return DirectCast(sys, npoPackVAVReheat).HeatingCircuit
                            Case SystemType.sysBaseline7 : Return DirectCast(sys, npoVAVReheat).HeatingCircuit
                            Case SystemType.sysBaseline11 : Return DirectCast(sys, npoSZVAV).HeatCircuit
                            Case SystemType.sysBaseline12 : Return DirectCast(sys, npoSZCVHW).HeatCircuit
                            Case Else : DBGMSG("DEBUG ERROR: Unexpected System Type")
                        End Select
                    End If
                End If
            Next
        Next
        If Not CreateNew Then
            Return Nothing
        End If
        'Creates a new group and sets the not_plant_ownedelec/fuel circuit on it.
        Dim grpelec As New HeatGroup(mySystem.Project.Plantroom)
        ' Only the circuit is added to Plantroom.Circuits here. The HeatGroup is passed to the
        ' circuit and not added to any Plantroom list.
        Dim HeatingCircuit = New npoHeating(mySystem.Project.Plantroom, grpelec, 7)
        HeatingCircuit.Locked = True
        mySystem.Project.Plantroom.Circuits.Add(HeatingCircuit)
        Return HeatingCircuit
    End Function
    ''' <summary>
    ''' Same search as the hot-water version, using the Cooling list.
    ''' </summary>
    Public Function GetNPOSharedChilledWaterCircuit(ByVal mySystem As HVACSystem, ByVal CreateNew As Boolean) As npoCooling
        For Each sysNo As SystemType In GetNPOSharedPlant(GroupType.Cooling)
            For Each sys As HVACSystem In mySystem.Project.Systems
                If sys IsNot mySystem Then
                    If sys.Type = sysNo Then
                        Select Case sysNo
                            Case SystemType.sysBaseline7 : Return DirectCast(sys, npoVAVReheat).CoolingCircuit
                            Case SystemType.sysBaseline8 : Return DirectCast(sys, npoVAVPFP).CoolingCircuit
                            Case SystemType.sysBaseline12 : Return DirectCast(sys, npoSZCVHW).CoolCircuit
                            Case SystemType.sysBaseline13 : Return DirectCast(sys, npoSZCVER).CoolCircuit
                            Case Else : DBGMSG("DEBUG ERROR: Unexpected System Type")
                        End Select
                    End If
                End If
            Next
        Next
        If Not CreateNew Then
            Return Nothing
        End If
        'Creates a new group and sets the not_plant_ownedelec/fuel circuit on it.
        Dim CoolingGroup As New CoolGroup(mySystem.Project.Plantroom)
        ' Unlike npoHeating, this constructor takes no Plantroom argument. The circuit is still
        ' added to Plantroom.Circuits below.
        Dim CoolingCircuit = New npoCooling(CoolingGroup, 7)
        CoolingCircuit.Locked = True
        mySystem.Project.Plantroom.Circuits.Add(CoolingCircuit)
        Return CoolingCircuit
    End Function

    ''' <summary>
    ''' The body is empty, so an unexpected type is skipped without notice and the search goes on.
    ''' </summary>
    Public Sub DBGMSG(ByVal message As String)
    End Sub

    ''' <summary>
    ''' True only when LaunchClient is UKBRStudio.
    ''' </summary>
    Public Function LCUKBR() As Boolean
        Return LaunchClient = LaunchClientType.UKBRStudio
    End Function

    ''' <summary>
    ''' Returns the first design condition named "DHW Sizing", or creates one if none exists.
    ''' Indexes start at 1, and the scan stops at the first index that returns Nothing. Later
    ''' duplicates with the same name are ignored.
    ''' </summary>
    Public Function GetUKBRDHWDesignCondition(ByVal ec As TPD.EnergyCentre) As TPD.DesignConditionLoad
        Dim val As String = "DHW Sizing"
        Dim i As Integer = 1
        Dim dcl As TPD.DesignConditionLoad = Nothing
        Do
            dcl = ec.GetDesignCondition(i)
            If dcl Is Nothing Then
                Exit Do
            End If
            If dcl.Name = val Then
                Return dcl
            End If
            i += 1
        Loop
        dcl = ec.AddDesignCondition
        dcl.Name = val
        dcl.Type = TPD.tpdDesignConditionType.DCT_DHW
        dcl.PrecondHours = 0
        dcl.StartHour = 0
        ' Hours 0 to 239 span 240 hours.
        dcl.EndHour = 239
        Return dcl
    End Function

End Module

' Converts the thermostat and humidistat data of TBD zones into IDF objects stored in the project
' manager's IDF collections. ReadAllThermostats walks each zone list and maps each day type to the
' first internal condition (IC) active on it. A zone with one distinct IC goes to
' ReadSingleThermostat, and a zone with several goes to ReadMultipleThermostat, which picks a
' compact or annual builder separately for cooling and for heating. Setpoints come from thermostat
' profile 1 (cooling) and profile 2 (heating), and ReadSingleHumidistat reads profiles 5 and 6 the
' same way. Hourly or constant profiles become compact schedules of hour:value pairs, and
' day-based profiles become 8760-hour annual schedules. The thermostat and humidistat objects
' refer to these schedules by name, so the names must match; GetNorthAngle separately finds the
' building north angle from the first qualifying wall when the stored value is negative.
Partial Module modLoadTBD

    ''' <summary>
    ''' Builds one humidistat for the zone from a single IC. Profile 5 gives the dehumidification
    ''' schedule, used as the upper limit, and profile 6 gives the humidification schedule, used as
    ''' the lower limit. Both schedules are added to the IDF before the humidistat that names them.
    ''' </summary>
    Public Sub ReadSingleHumidistat(PM As clsProjectManager, TBDFileZone As TBD.zone, TBDFileIC As TBD.InternalCondition)
        Dim HeatTempOld As Single
        Dim HeatTemp As Single
        Dim MyTBDProfile As TBD.profile
        Dim schedule As clsIDFAnnualSchedule
        Dim schedule1 As clsIDFAnnualSchedule
        Dim compschedule As clsEXPCompactSchedule
        Dim myHourlyVals As HourValPairList
        Dim thisName As String = ""
        Dim thisName1 As String = ""
        Dim VALUES As Array = Array.CreateInstance(GetType(Single), 8760, 1)

        MyTBDProfile = TBDFileIC.GetThermostat.GetProfile(5)
        ' ByHour and AllHours profiles describe one day, so one compact period through 12/31
        ' repeats it all year. ByDay profiles are expanded by GetYearlyValues into one value per
        ' hour of the year and need a full annual schedule.
        Select Case MyTBDProfile.type
            Case TBD.ProfileTypes.tbdProfileByHour, TBD.ProfileTypes.tbdProfileAllHours
                compschedule = New clsEXPCompactSchedule
                compschedule.Name = HandlePunc(TBDFileZone.name) & " Dehumidification Schedule"
                compschedule.SchedTypeLimits = "RelativeHumidity"

                myHourlyVals = New HourValPairList

                ' Compresses the 24 hourly values into hour:value pairs, writing a pair only where
                ' the value changes and once more at 24:00.
                For hour As Integer = 1 To 24
                    ' An hour whose on/off schedule value is 0 takes the setback value in place of
                    ' the profile value. schedule.Values is indexed by hour of day, 1 to 24.
                    If MyTBDProfile.schedule IsNot Nothing AndAlso MyTBDProfile.schedule.Values(hour) = 0 Then
                        HeatTemp = MyTBDProfile.setbackValue
                    ElseIf MyTBDProfile.type = TBD.ProfileTypes.tbdProfileByHour Then
                        HeatTemp = MyTBDProfile.hourlyValues(hour)
                    ElseIf MyTBDProfile.type = TBD.ProfileTypes.tbdProfileAllHours Then
                        HeatTemp = MyTBDProfile.value
                    Else
                        ErrorOhHeckExport(PM, "5018")
                    End If
                    ' Seeding the previous value at hour 1 keeps the first hour from counting as a
                    ' change.
                    If hour = 1 Then
                        HeatTempOld = HeatTemp
                    End If

                    ' A change closes the run of the old value at the previous hour. For example,
                    ' 18 for hours 1-7 and 21 for hours 8-24 writes "7:00",18 at hour 8.
                    If HeatTempOld <> HeatTemp Then
                        myHourlyVals.Add(hour - 1 & ":00", HeatTempOld)
                    End If
                    ' Hour 24 always closes the last run, so the list ends at 24:00 and is never
                    ' empty. A constant day gives the single pair "24:00",value.
                    If hour = 24 Then
                        myHourlyVals.Add("24:00", HeatTemp)
                    End If
                    HeatTempOld = HeatTemp

                Next hour

                ' A single Through row ending 12/31 applies this one day pattern to every day of
                ' the year.
                compschedule.Through.Add("12/31")
                compschedule.HourInfo.Add(myHourlyVals)
                'Add To PM Schedule
                PM.IDF.EXPCompactSchedules.Add(compschedule)

                ' The humidistat's upper limit refers to this name. It is set only in the two
                ' recognised branches; in the Case Else branch it keeps its initial value.
                thisName = compschedule.Name
            Case TBD.ProfileTypes.tbdProfileByDay
                schedule = New clsIDFAnnualSchedule
                schedule.Name = HandlePunc(TBDFileZone.name) & " Dehumidification Schedule"
                Call schedule.Identifiers.Add(0)
                schedule.ASType = 3
                schedule.ScheduleTypeLimits = "RelativeHumidity"
                VALUES = MyTBDProfile.GetYearlyValues
                ' ((Timeofyear - 1) Mod 24) + 1 turns the hour of the year into an hour of the
                ' day, so hour 25 reads hour 1 of the on/off schedule. schedule.Item is
                ' zero-based, which is why Timeofyear - 1 is used.
                For Timeofyear = 1 To 8760
                    If MyTBDProfile.schedule IsNot Nothing Then
                        ' The same daily on/off schedule is applied to every day, and an off hour
                        ' takes the setback value in place of the yearly value.
                        If MyTBDProfile.schedule.Values(((Timeofyear - 1) Mod 24) + 1) = 0 Then
                            schedule.Item(Timeofyear - 1) = MyTBDProfile.setbackValue
                        Else
                            schedule.Item(Timeofyear - 1) = VALUES(Timeofyear)
                        End If
                    Else
                        schedule.Item(Timeofyear - 1) = VALUES(Timeofyear)
                    End If
                Next
                PM.IDF.AnnualSchedules.Add(schedule)
                thisName = schedule.Name
            Case Else
                ErrorOhHeckExport(PM, "5018")
        End Select

        ' Repeats the steps above for profile 6, the humidification side, and its name goes into
        ' thisName1.
        MyTBDProfile = TBDFileIC.GetThermostat.GetProfile(6)
        Select Case MyTBDProfile.type
            Case TBD.ProfileTypes.tbdProfileByHour, TBD.ProfileTypes.tbdProfileAllHours
                compschedule = New clsEXPCompactSchedule
                compschedule.Name = HandlePunc(TBDFileZone.name) & " Humidification Schedule"
                compschedule.SchedTypeLimits = "RelativeHumidity"

                myHourlyVals = New HourValPairList

                For hour As Integer = 1 To 24
                    If MyTBDProfile.schedule IsNot Nothing AndAlso MyTBDProfile.schedule.Values(hour) = 0 Then
                        HeatTemp = MyTBDProfile.setbackValue
                    ElseIf MyTBDProfile.type = TBD.ProfileTypes.tbdProfileByHour Then
                        HeatTemp = MyTBDProfile.hourlyValues(hour)
                    ElseIf MyTBDProfile.type = TBD.ProfileTypes.tbdProfileAllHours Then
                        HeatTemp = MyTBDProfile.value
                    Else
                        ErrorOhHeckExport(PM, "5018")
                    End If
                    If hour = 1 Then
                        HeatTempOld = HeatTemp
                    End If

                    If HeatTempOld <> HeatTemp Then
                        myHourlyVals.Add(hour - 1 & ":00", HeatTempOld)
                    End If
                    If hour = 24 Then
                        myHourlyVals.Add("24:00", HeatTemp)
                    End If
                    HeatTempOld = HeatTemp

                Next hour

                compschedule.Through.Add("12/31")
                compschedule.HourInfo.Add(myHourlyVals)
                'Add To PM Schedule
                PM.IDF.EXPCompactSchedules.Add(compschedule)

                thisName1 = compschedule.Name
            Case TBD.ProfileTypes.tbdProfileByDay
                schedule1 = New clsIDFAnnualSchedule
                schedule1.Name = HandlePunc(TBDFileZone.name) & " Humidification Schedule"
                Call schedule1.Identifiers.Add(0)
                schedule1.ASType = 3
                schedule1.ScheduleTypeLimits = "RelativeHumidity"
                VALUES = MyTBDProfile.GetYearlyValues
                For Timeofyear = 1 To 8760
                    ' Same hour-of-day setback rule as in the dehumidification branch, with both
                    ' tests joined by AndAlso.
                    If MyTBDProfile.schedule IsNot Nothing AndAlso MyTBDProfile.schedule.Values(((Timeofyear - 1) Mod 24) + 1) = 0 Then
                        schedule1.Item(Timeofyear - 1) = MyTBDProfile.setbackValue
                    Else
                        schedule1.Item(Timeofyear - 1) = VALUES(Timeofyear)
                    End If
                Next
                PM.IDF.AnnualSchedules.Add(schedule1)
                thisName1 = schedule1.Name
            Case Else
                ErrorOhHeckExport(PM, "5018")
        End Select


        ' The humidification schedule (profile 6) sets the lower limit and the dehumidification
        ' schedule (profile 5) sets the upper limit.
        Dim Relativehumidistat As New clsIDFHumidistat
        Relativehumidistat.Name = HandlePunc(TBDFileZone.name) & " Humidistat"
        Relativehumidistat.ZoneName = HandlePunc(TBDFileZone.name)
        Relativehumidistat.LowerLimSchedName = thisName1
        Relativehumidistat.UpperLimSchedName = thisName
        PM.IDF.Humidistats.Add(Relativehumidistat)
    End Sub

    ''' <summary>
    ''' Drives thermostat creation zone by zone. It decides per zone whether one IC or several ICs
    ''' govern the day types, and it updates the progress display as it goes.
    ''' </summary>
    Sub ReadAllThermostats(PM As clsProjectManager, DayTypes As List(Of TBD.DayType))
        ' generate unique IC/daytype combinations
        Dim ZoneCount As Long = 0
        Dim B As TBD.Building = PM.TBD.Building
        Dim ICCodeCount As Long
        Dim DiffRoomICCount As Long
        'convert to IDF
        Dim ICCodes As New List(Of Integer)
        Dim ICDayTypes As New List(Of TBD.dayType)
        ' Each zone list stands for one TBD zone, looked up by its first ZoneIndex. Only that
        ' zone's ICs are read.
        For Each zoneHolder As clsIDFZoneList In PM.IDF.ZoneLists
            ZoneCount += 1
            Dim tbdZone As TBD.zone = B.GetZone(zoneHolder.ZoneIndex(0))
            ICCodeCount = 0

            ICCodes.Clear()
            ICDayTypes.Clear()
            DiffRoomICCount = 0
            ' Zones skipped here also skip the progress update at the end of the loop body.
            If tbdZone.fixedConvectionCoefficient = -1 Then
                Continue For ' no internal gains in unconditioned zones
            End If
            ' ICs are counted by asking for rising indexes until GetIC returns Nothing, so indexes
            ' 0 to ICCodeCount - 1 are the ones checked below.
            While tbdZone.GetIC(ICCodeCount) IsNot Nothing
                ICCodeCount += 1
            End While
            ' The outer loop runs over DayTypes so that ICCodes and ICDayTypes stay in DayTypes
            ' order. Day types that no IC covers are left out of both lists.
            For Each DT As TBD.dayType In DayTypes
                For ICCode As Long = 0 To ICCodeCount - 1
                    If ICIsOnDayType(tbdZone.GetIC(ICCode), DT) Then
                        ' Only the first IC that covers a day type is kept, so ICCodes holds one
                        ' entry per matched day type, in DayTypes order, and ICDayTypes that day type.
                        ICCodes.Add(ICCode)
                        ICDayTypes.Add(DT)
                        Exit For
                    End If
                Next
            Next

            If ICCodes Is Nothing = False Then
                ' Counts the distinct IC indexes. For example, {0,0,1} gives 2 and goes to
                ' ReadMultipleThermostat, {2,2} gives 1 and uses IC 2, and an empty list gives 0
                ' and the zone is skipped.
                DiffRoomICCount = DiffNumsInIntList(ICCodes)
                If DiffRoomICCount = 0 Then
                    Continue For
                ElseIf DiffRoomICCount = 1 Then
                    ReadSingleThermostat(PM, tbdZone, tbdZone.GetIC(ICCodes.Item(0)))
                Else
                    ReadMultipleThermostat(PM, tbdZone, ICCodes, ICDayTypes)
                End If
            Else
                Continue For
            End If
            ' Progress is the share of zone lists reached so far; for example, zone 3 of 12 gives
            ' CInt(100 * 0.25) = 25.
            ProgStepValue(PM, CInt(100 * (CDbl(ZoneCount) / PM.IDF.ZoneLists.Count)))
            ProgRefresh(PM)

            ' Lets the UI process pending messages between zones during the long conversion.
            Application.DoEvents()
        Next

    End Sub

    ''' <summary>
    ''' Builds cooling and heating schedules for a zone whose day types are covered by more than one
    ''' IC, then joins them in a dual setpoint thermostat and its zone control. The
    ''' compact-or-annual choice is made independently for cooling and for heating.
    ''' </summary>
    Sub ReadMultipleThermostat(PM As clsProjectManager, TBDFileZone As TBD.zone, ICCodes As List(Of Integer), DayTypes As List(Of TBD.dayType))
        Dim IsFileLookup As Boolean = False
        Dim schedName1 As String 'heating
        Dim schedName2 As String 'cooling
        Dim dualThermostatSetpoint As clsIDFThermSetpoint
        Dim zoneThermostatControl As clsIDFThermostatZC

        '1. Creates two annual shedules - one for cooling setpoint creation and one for heating setpoint creation
        schedName2 = HandlePunc(TBDFileZone.name) & " Cooling Setpoint Schedule"
        schedName1 = HandlePunc(TBDFileZone.name) & " Heating Setpoint Schedule"
        ' A single schedule has to cover every IC. If any IC's cooling profile is ByDay, the whole
        ' cooling schedule is built as an annual file schedule, and Exit For stops at the first
        ' such IC.
        For ICcount = 0 To ICCodes.Count - 1
            'Cooling Profile Value
            '2. Determine whether or not the multiple thermostat schedule is yearly or compact
            Select Case TBDFileZone.GetIC(ICCodes.Item(ICcount)).GetThermostat.GetProfile(1).type
                Case TBD.ProfileTypes.tbdProfileByHour, TBD.ProfileTypes.tbdProfileAllHours
                    'compact - No additional actions needed
                Case TBD.ProfileTypes.tbdProfileByDay
                    IsFileLookup = True
                    Exit For
                Case Else
                    ErrorOhHeckExport(PM, "5016")
            End Select
        Next
        '3. Record annual schedule values at the level of internal condition and the room (if required) into the yearly objects
        If IsFileLookup = True Then
            ReadMultipleThermostatFileSched(PM, TBDFileZone, ICCodes, DayTypes, schedName2, True)
        Else
            ReadMultipleThermostatCompact(PM, TBDFileZone, ICCodes, DayTypes, schedName2, True)
        End If

        ' Resetting the flag keeps the cooling choice from carrying over to heating.
        IsFileLookup = False
        For ICcount = 0 To ICCodes.Count - 1
            ' heating Profile Value
            '2. Determine whether or not the multiple thermostat schedule is yearly or compact
            Select Case TBDFileZone.GetIC(ICCodes.Item(ICcount)).GetThermostat.GetProfile(2).type
                Case TBD.ProfileTypes.tbdProfileByHour, TBD.ProfileTypes.tbdProfileAllHours
                    'compact - No additional actions needed
                Case TBD.ProfileTypes.tbdProfileByDay
                    IsFileLookup = True
                    Exit For
                Case Else
                    ErrorOhHeckExport(PM, "5016")
            End Select
        Next


        '3. Record annual schedule values at the level of internal condition and the room (if required) into the yearly objects
        If IsFileLookup = True Then
            ReadMultipleThermostatFileSched(PM, TBDFileZone, ICCodes, DayTypes, schedName1, False)
        Else
            ReadMultipleThermostatCompact(PM, TBDFileZone, ICCodes, DayTypes, schedName1, False)
        End If

        '4. Create dual setpoint thermostat in IDF and corresponding zone control for this zone
        'A. Create the thermostat
        dualThermostatSetpoint = New clsIDFThermSetpoint
        dualThermostatSetpoint.Name = "Dual Setpoint - " & HandlePunc(TBDFileZone.name)
        dualThermostatSetpoint.HeatSetpointSchedName = schedName1
        dualThermostatSetpoint.CoolSetpointSchedName = schedName2
        dualThermostatSetpoint.TSType = 3
        PM.IDF.ThermSetpoints.Add(dualThermostatSetpoint)

        '5. Create the zone control necessary to enable that new thermostat
        zoneThermostatControl = New clsIDFThermostatZC
        zoneThermostatControl.Name = HandlePunc(TBDFileZone.name) & " Thermostat"
        zoneThermostatControl.ZoneName = HandlePunc(TBDFileZone.name)
        zoneThermostatControl.ControlTypeSchedName = "Yearly Thermostat"
        zoneThermostatControl.ControlName.Add(dualThermostatSetpoint.Name)
        zoneThermostatControl.ControlIndex.Add(PM.IDF.ThermSetpoints.Count - 1)
        PM.IDF.ThermostatZCs.Add(zoneThermostatControl)
    End Sub

    ''' <summary>
    ''' Builds one compact temperature schedule for the zone by walking the calendar day by day.
    ''' Each time the day's IC changes, it closes a Through row with the hourly pattern of the IC
    ''' that held until then. If a closed row has the same pattern as the row before it, the older
    ''' row's end date is moved forward and no new row is added.
    ''' </summary>
    Sub ReadMultipleThermostatCompact(PM As clsProjectManager, TBDFileZone As TBD.zone, ICCodes As List(Of Integer), DayTypes As List(Of TBD.dayType), SchedName As String, isCooling As Boolean)
        Dim YearlyCalendar As TBD.Calendar = PM.TBD.Building.GetCalendar
        Dim myDayType As TBD.dayType 'generic daytype
        Dim MyTBDIC As TBD.InternalCondition 'generic IC
        Dim MyTBDProfile As TBD.profile 'Cooling Profile
        Dim myHourly As HourValPairList 'object to hold hour:value pairs
        Dim Ictrack As Integer 'IC Code
        Dim RowStartNumber As Long 'earliest day with same IC code as same (or a later) IC with the same value for the ICcode..value table
        Dim HeatTemp As Single
        Dim HeatTempOld As Single
        Dim thrudate As String

        'Compact Schedule
        Dim compact As New clsEXPCompactSchedule
        compact.Name = SchedName
        compact.SchedTypeLimits = "Temperature"
        myHourly = New HourValPairList 'create new HourlyPair list


        ' Seeds the IC of the first period from day 1. If day 1's day type is not in DayTypes,
        ' Ictrack keeps its default of 0.
        myDayType = YearlyCalendar.days(1).dayType
        For Dtypecounter = 0 To DayTypes.Count - 1
            If DayTypes.Item(Dtypecounter) Is myDayType = True Then
                ' ICCodes is looked up by day type position. ReadAllThermostats passes only the
                ' day types it found an IC for, so the two lists line up.
                Ictrack = ICCodes.Item(Dtypecounter) 'Cooling Profile Value
                Exit For
            End If
        Next

        ' For example, IC 0 on days 1-100 and IC 1 on days 101-365 close a row through day 100
        ' with IC 0's pattern when day 101 is reached. The pass for day 366 then closes a row
        ' through day 365 with IC 1's pattern.
        For Daycounter As Short = 2 To 366
            myDayType = YearlyCalendar.days(Math.Min(Daycounter, 365)).dayType
            For Dtypecounter = 0 To DayTypes.Count - 1
                If DayTypes.Item(Dtypecounter) Is myDayType = True Then
                    ' A Through period is closed on the day before the IC changes, and always on
                    ' the pass after day 365 (which reads day 365 again) so the last period reaches
                    ' the end of the year. A day whose day type is not in DayTypes matches nothing
                    ' and is passed over.
                    If Daycounter <> 366 AndAlso Ictrack = ICCodes.Item(Dtypecounter) Then
                        Exit For
                    End If
                    ' compact.Length serves as the number of rows so far, so RowStartNumber - 1 is
                    ' the index of the last row.
                    RowStartNumber = compact.Length
                    ' The period ends on the day before the day now being read.
                    thrudate = DayNumberToMMDD(Daycounter - 1)
                    ' The period being closed belongs to Ictrack, the IC of the earlier days, and
                    ' not to the IC of the current day.
                    MyTBDIC = TBDFileZone.GetIC(Ictrack)
                    If isCooling Then
                        MyTBDProfile = MyTBDIC.GetThermostat.GetProfile(1)
                    Else
                        MyTBDProfile = MyTBDIC.GetThermostat.GetProfile(2)
                    End If
                    ' A new list is created for each period because the previous list is already
                    ' stored in HourInfo, and reusing it would change that stored row.
                    myHourly = New HourValPairList
                    For hour As Integer = 1 To 24
                        ' Same hour-of-day setback and compression rules as in
                        ' ReadSingleThermostat, applied to the selected cooling or heating
                        ' profile.
                        If MyTBDProfile.schedule IsNot Nothing AndAlso MyTBDProfile.schedule.Values(hour) = 0 Then
                            HeatTemp = MyTBDProfile.setbackValue
                        ElseIf MyTBDProfile.type = TBD.ProfileTypes.tbdProfileAllHours Then
                            HeatTemp = MyTBDProfile.value
                        ElseIf MyTBDProfile.type = TBD.ProfileTypes.tbdProfileByHour Then
                            HeatTemp = MyTBDProfile.hourlyValues(hour)
                        Else
                            ErrorOhHeck(PM, "5014")
                        End If
                        If hour = 1 Then
                            HeatTempOld = HeatTemp
                        End If

                        If HeatTempOld <> HeatTemp Then
                            myHourly.Add(hour - 1 & ":00", HeatTempOld)
                        End If
                        If hour = 24 Then
                            myHourly.Add("24:00", HeatTemp)
                        End If
                        HeatTempOld = HeatTemp

                    Next hour
                    ' If IC 0 and IC 1 in the example above give identical hourly pairs, the
                    ' day-365 pass only moves row 1's Through date to day 365 and leaves a single
                    ' row.
                    If RowStartNumber > 0 AndAlso myHourly.HasSameProfile(compact.HourInfo.Item(RowStartNumber - 1)) = True Then
                        compact.Through.Item(RowStartNumber - 1) = thrudate
                        RowStartNumber = RowStartNumber - 1
                    Else
                        compact.Through.Add(thrudate)
                        compact.HourInfo.Add(myHourly)
                    End If

                    ' From here on, the current day's IC is the one whose period is open.
                    Ictrack = ICCodes.Item(Dtypecounter)
                    Exit For
                End If
            Next
        Next Daycounter
        'Add To PM Schedule
        PM.IDF.EXPCompactSchedules.Add(compact)

    End Sub


    ''' <summary>
    ''' Counts the distinct values in the list by copying each new value once. For example, {3,1,3}
    ''' gives 2, and an empty list gives 0.
    ''' </summary>
    Function DiffNumsInIntList(myList As List(Of Integer)) As Integer
        Dim myIntList As New List(Of Integer)
        For Each myINT As Integer In myList
            If myIntList.Contains(myINT) = False Then myIntList.Add(myINT)
        Next
        Return myIntList.Count
    End Function
    ''' <summary>
    ''' Reads the IC's day types by rising index until GetDayType returns Nothing. The match uses
    ''' Is, so it succeeds only when the caller passes the same day type object the IC holds.
    ''' </summary>
    Function ICIsOnDayType(myIC As TBD.InternalCondition, daytype As TBD.dayType) As Boolean
        Dim daytypecounter As Integer = 0
        While myIC.GetDayType(daytypecounter) Is Nothing = False
            If myIC.GetDayType(daytypecounter) Is daytype Then
                ICIsOnDayType = True
                Exit Function
            End If
            daytypecounter += 1
        End While
        ICIsOnDayType = False

    End Function
    ''' <summary>
    ''' Builds the cooling schedule from profile 1 and the heating schedule from profile 2 of one
    ''' IC, using a compact schedule for hourly or constant profiles and an annual schedule for
    ''' ByDay profiles. It then adds a dual setpoint thermostat and a zone control that point to
    ''' them.
    ''' </summary>
    Sub ReadSingleThermostat(PM As clsProjectManager, TBDFileZone As TBD.zone, TBDFileIC As TBD.InternalCondition)
        Dim HeatTempOld As Single
        Dim HeatTemp As Single
        Dim MyTBDProfile As TBD.profile
        Dim schedule As clsIDFAnnualSchedule
        Dim schedule1 As clsIDFAnnualSchedule
        Dim dualThermostatSetpoint As clsIDFThermSetpoint
        Dim zoneThermostatControl As clsIDFThermostatZC
        Dim compschedule As clsEXPCompactSchedule
        Dim myHourlyVals As HourValPairList
        Dim thisName As String = ""
        Dim thisName1 As String = ""
        Dim VALUES As Array = Array.CreateInstance(GetType(Single), 8760, 1)

        ' The cooling result is stored in thisName, which becomes CoolSetpointSchedName further
        ' down.
        MyTBDProfile = TBDFileIC.GetThermostat.GetProfile(1)
        Select Case MyTBDProfile.type
            Case TBD.ProfileTypes.tbdProfileByHour, TBD.ProfileTypes.tbdProfileAllHours
                compschedule = New clsEXPCompactSchedule
                compschedule.Name = HandlePunc(TBDFileZone.name) & " Cooling Setpoint Schedule"
                compschedule.SchedTypeLimits = "Temperature"

                myHourlyVals = New HourValPairList

                For hour As Integer = 1 To 24
                    If MyTBDProfile.schedule IsNot Nothing AndAlso MyTBDProfile.schedule.Values(hour) = 0 Then
                        HeatTemp = MyTBDProfile.setbackValue
                    ElseIf MyTBDProfile.type = TBD.ProfileTypes.tbdProfileByHour Then
                        HeatTemp = MyTBDProfile.hourlyValues(hour)
                    ElseIf MyTBDProfile.type = TBD.ProfileTypes.tbdProfileAllHours Then
                        HeatTemp = MyTBDProfile.value
                    Else
                        ErrorOhHeckExport(PM, "5010")
                    End If
                    If hour = 1 Then
                        HeatTempOld = HeatTemp
                    End If

                    If HeatTempOld <> HeatTemp Then
                        myHourlyVals.Add(hour - 1 & ":00", HeatTempOld)
                    End If
                    If hour = 24 Then
                        myHourlyVals.Add("24:00", HeatTemp)
                    End If
                    HeatTempOld = HeatTemp

                Next hour

                compschedule.Through.Add("12/31")
                compschedule.HourInfo.Add(myHourlyVals)
                'Add To PM Schedule
                PM.IDF.EXPCompactSchedules.Add(compschedule)

                thisName = compschedule.Name
            Case TBD.ProfileTypes.tbdProfileByDay
                schedule = New clsIDFAnnualSchedule
                schedule.Name = HandlePunc(TBDFileZone.name) & " Cooling Setpoint Schedule"
                Call schedule.Identifiers.Add(0)
                schedule.ASType = 3
                schedule.ScheduleTypeLimits = "Temperature"
                VALUES = MyTBDProfile.GetYearlyValues
                For Timeofyear = 1 To 8760
                    If MyTBDProfile.schedule IsNot Nothing Then
                        If MyTBDProfile.schedule.Values(((Timeofyear - 1) Mod 24) + 1) = 0 Then
                            schedule.Item(Timeofyear - 1) = MyTBDProfile.setbackValue
                        Else
                            schedule.Item(Timeofyear - 1) = VALUES(Timeofyear)
                        End If
                    Else
                        schedule.Item(Timeofyear - 1) = VALUES(Timeofyear)
                    End If
                Next
                PM.IDF.AnnualSchedules.Add(schedule)
                thisName = schedule.Name
            Case Else
                ErrorOhHeckExport(PM, "5010")
        End Select

        ' The heating profile is handled the same way, and its name goes into thisName1 for
        ' HeatSetpointSchedName.
        MyTBDProfile = TBDFileIC.GetThermostat.GetProfile(2)
        Select Case MyTBDProfile.type
            Case TBD.ProfileTypes.tbdProfileByHour, TBD.ProfileTypes.tbdProfileAllHours
                compschedule = New clsEXPCompactSchedule
                compschedule.Name = HandlePunc(TBDFileZone.name) & " Heating Setpoint Schedule"
                compschedule.SchedTypeLimits = "Temperature"

                myHourlyVals = New HourValPairList

                For hour As Integer = 1 To 24
                    If MyTBDProfile.schedule IsNot Nothing AndAlso MyTBDProfile.schedule.Values(hour) = 0 Then
                        HeatTemp = MyTBDProfile.setbackValue
                    ElseIf MyTBDProfile.type = TBD.ProfileTypes.tbdProfileByHour Then
                        HeatTemp = MyTBDProfile.hourlyValues(hour)
                    ElseIf MyTBDProfile.type = TBD.ProfileTypes.tbdProfileAllHours Then
                        HeatTemp = MyTBDProfile.value
                    Else
                        ErrorOhHeckExport(PM, "5010")
                    End If
                    If hour = 1 Then
                        HeatTempOld = HeatTemp
                    End If

                    If HeatTempOld <> HeatTemp Then
                        myHourlyVals.Add(hour - 1 & ":00", HeatTempOld)
                    End If
                    If hour = 24 Then
                        myHourlyVals.Add("24:00", HeatTemp)
                    End If
                    HeatTempOld = HeatTemp

                Next hour

                compschedule.Through.Add("12/31")
                compschedule.HourInfo.Add(myHourlyVals)
                'Add To PM Schedule
                PM.IDF.EXPCompactSchedules.Add(compschedule)

                thisName1 = compschedule.Name
            Case TBD.ProfileTypes.tbdProfileByDay
                schedule1 = New clsIDFAnnualSchedule
                schedule1.Name = HandlePunc(TBDFileZone.name) & " Heating Setpoint Schedule"
                Call schedule1.Identifiers.Add(0)
                schedule1.ASType = 3
                schedule1.ScheduleTypeLimits = "Temperature"
                VALUES = MyTBDProfile.GetYearlyValues
                For Timeofyear = 1 To 8760
                    If MyTBDProfile.schedule IsNot Nothing AndAlso MyTBDProfile.schedule.Values(((Timeofyear - 1) Mod 24) + 1) = 0 Then
                        schedule1.Item(Timeofyear - 1) = MyTBDProfile.setbackValue
                    Else
                        schedule1.Item(Timeofyear - 1) = VALUES(Timeofyear)
                    End If
                Next
                PM.IDF.AnnualSchedules.Add(schedule1)
                thisName1 = schedule1.Name
            Case Else
                ErrorOhHeckExport(PM, "5010")
        End Select

        dualThermostatSetpoint = New clsIDFThermSetpoint
        dualThermostatSetpoint.Name = "Dual Setpoint - " & HandlePunc(TBDFileZone.name)
        dualThermostatSetpoint.HeatSetpointSchedName = thisName1
        dualThermostatSetpoint.CoolSetpointSchedName = thisName
        dualThermostatSetpoint.TSType = 3
        PM.IDF.ThermSetpoints.Add(dualThermostatSetpoint)

        zoneThermostatControl = New clsIDFThermostatZC
        zoneThermostatControl.Name = HandlePunc(TBDFileZone.name) & " Thermostat"
        zoneThermostatControl.ZoneName = HandlePunc(TBDFileZone.name)
        zoneThermostatControl.ControlTypeSchedName = "Yearly Thermostat"
        zoneThermostatControl.ControlName.Add(dualThermostatSetpoint.Name)
        ' Count - 1 indexes the setpoint added just above, so this depends on that Add running
        ' first.
        zoneThermostatControl.ControlIndex.Add(PM.IDF.ThermSetpoints.Count - 1)
        PM.IDF.ThermostatZCs.Add(zoneThermostatControl)


    End Sub

    ''' <summary>
    ''' Returns the building's north angle. A non-negative value stored on the building is returned
    ''' as it is. Otherwise the angle is derived from the first qualifying wall, and 0 is returned
    ''' when no wall qualifies.
    ''' </summary>
    Function GetNorthAngle(PM As clsProjectManager) As Single
        ' just a variable to keep a temporary angle in
        Dim TempAngle As Single

        ' initialize some variables
        GetNorthAngle = 0
        TempAngle = 0
        Dim ZoneIndex As Long = 0
        Dim RoomIndex As Long = 0
        Dim SurfaceIndex As Long = 0
        Dim VertexIndex As Long = 0
        Dim vertexholder As clsIDFVertexHolder = Nothing

        With PM.TBD.Building
            If .northAngle >= 0 Then
                GetNorthAngle = .northAngle
                Exit Function
            End If

            '*****************************************************************************
            '*   Loop through each zone grabbing each called wall that meet criteria      *
            '*   We are looking for the orientation only, so all walls will work.        *
            '*   While loops are used so that they exit as soon as a class is not found  *
            '*****************************************************************************
            Do While Not .GetZone(ZoneIndex) Is Nothing                                  ' cycle through each zone
                With .GetZone(ZoneIndex)
                    ' Only zones whose fixedConvectionCoefficient is not -1 are searched, the same
                    ' test ReadAllThermostats uses to skip zones.
                    If .fixedConvectionCoefficient <> -1 Then
                        '*****************************************************************************
                        '*   Do While  get each conditioned ROOM within that zone
                        '*****************************************************************************
                        RoomIndex = 0
                        Do While Not .GetRoom(RoomIndex) Is Nothing
                            With .GetRoom(RoomIndex)

                                ' Get each ROOMs surface within that ROOM
                                SurfaceIndex = 0
                                Do While Not .GetSurface(SurfaceIndex) Is Nothing
                                    With .GetSurface(SurfaceIndex)
                                        ' CHECK TO FILTER OUT SURFACES
                                        If Not .GetPerimeter Is Nothing AndAlso Not .GetPerimeter.GetFace Is Nothing Then
                                            ' Accepts only top-level surfaces (no parent surface)
                                            ' of wall type whose inclination is neither 0 nor 180.
                                            If .parentSurface Is Nothing AndAlso .zoneSurface.inclination <> 0 AndAlso .zoneSurface.inclination <> 180 AndAlso .zoneSurface.type = TBD.SurfaceType.tbdWall Then
                                                ' initialize the vertex reference object
                                                vertexholder = New clsIDFVertexHolder
                                                ' Get each vertex in this ROOM's surface  and store it in the specialized vertexholder object
                                                VertexIndex = 0
                                                ' Points are read by rising index until GetPoint
                                                ' returns Nothing.
                                                Do While Not .GetPerimeter.GetFace.GetPoint(VertexIndex) Is Nothing
                                                    With .GetPerimeter.GetFace.GetPoint(VertexIndex)
                                                        vertexholder(VertexIndex, 0) = .x
                                                        vertexholder(VertexIndex, 1) = .y
                                                        vertexholder(VertexIndex, 2) = .z
                                                    End With
                                                    VertexIndex += 1
                                                Loop

                                                'remove any consecutive zero length vertexes 
                                                vertexholder.PurgeRedundant()

                                                'is this surface a triangle minium (3+ sided)
                                                If vertexholder.NumVerts < 3 Then
                                                    SurfaceIndex += 1
                                                    GoTo SkipThisOne
                                                End If

                                                Dim wTemp(2) As Single                         ' used to get the surface angles for tilt and oreientation

                                                ' The first value from AnglesAndArea, minus the
                                                ' surface orientation, minus 180, is raised by 360
                                                ' until it is not negative. For example, 90 - 270 -
                                                ' 180 = -360 becomes 0.
                                                TempAngle = AnglesAndArea(PM, vertexholder, False)(0) - .zoneSurface.orientation - 180
                                                Do While TempAngle < 0
                                                    TempAngle += 360
                                                Loop

                                                GetNorthAngle = TempAngle

                                                ' The first wall that gets this far decides the
                                                ' result, and no further surfaces are read.
                                                Exit Function
                                            End If
                                        End If
                                    End With
                                    SurfaceIndex += 1
SkipThisOne:
                                Loop
                            End With
                            RoomIndex += 1
                        Loop
                    End If
                End With
                ZoneIndex += 1
            Loop
        End With
    End Function

    ''' <summary>
    ''' File-schedule counterpart of ReadMultipleThermostatCompact: one annual temperature schedule of 8760
    ''' hours from profile 1 (isCooling) or 2 (heating) of each day's IC.
    ''' </summary>
    Sub ReadMultipleThermostatFileSched(PM As clsProjectManager, TBDFileZone As TBD.zone, ICCodes As List(Of Integer), DayTypes As List(Of TBD.dayType), SchedName As String, isCooling As Boolean)
        ' The lambda maps an IC, day and hour to one value. It captures PM and isCooling, so every
        ' value in the schedule comes from the same profile number.
        PM.IDF.AnnualSchedules.Add(BuildFileSchedule(PM, TBDFileZone, ICCodes, DayTypes, SchedName, "Temperature",
            Function(ic As TBD.InternalCondition, intDay As Integer, intHour As Integer) ProfileHourValue(PM, ic.GetThermostat.GetProfile(If(isCooling, 1, 2)), intDay, intHour, False)))
    End Sub

End Module

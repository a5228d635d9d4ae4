Option Strict Off
Option Explicit On

Partial Module modLoadTBD
    ''' <summary>
    ''' Turns one zone gain profile into a Fraction schedule plus the object that uses it. The
    ''' object carries the peak level, and the schedule scales it hour by hour.
    ''' </summary>
    Public Sub ReadSingleGain(ByVal PM As clsProjectManager, ByVal TBDFileZone As TBD.zone, ByVal TBDFileIC As TBD.InternalCondition, ByVal myProfType As IDFGainEnum)
        '-------------------------------------------------------------------------------------------------------
        '   Description:    Handles a Single Gain (Lights, Equip, People).
        '                   THIS MIGHT BE A SCHEDULE CALLED NEAR THE GAIN SINCE THEY ARE NEARLY IDENTICAL ALL
        '                   EXCEPT FOR THE "GAIN-ING" PART OF CODE.
        '   Algorithm:      Classes (IDF side) are based on Gains (TBD side) (in IDF where you enter actual watts).
        '                   Screens (TBD side) and Classes (IDF side) are radically different.  Therefore must
        '                   "boldly walk through" waters of converting TBD Gain side into IDF Class side.
        '                   THOUGHTS: - GAIN = # that is in TBD that is nearly straight from File
        '                             - GAIN = # 1. That user enters
        '                             -      = # 2. This is what is printed in IDF
        '                             - A gain, like lights, has the IDF print one value, but TBD needs many values
        '                               in the form of schedules that say "how much to use of the varius levels"
        '   Parameter(s):   TBDFileZone ==> Zone Object where Gain is
        ' Change/Modify:    04/01/03
        '       ErrorOhHeck changed to ErrorOhHeckExport
        '                   07/22/2010 -- Created Specific Heading Method
        '-------------------------------------------------------------------------------------------------------
        Dim TBDFileProfile As TBD.profile
        Dim IDFFileASched As clsIDFAnnualSchedule
        Dim IDFFileECSched As clsEXPCompactSchedule
        Dim IDFFileHVPList As HourValPairList
        Dim sngPrevValue As Single   '= temp variable that keeps previous hour's value
        Dim sngValue As Single          '= temp variable that is working on current hour value
        Dim sngMaxValue As Single       '= Maximum value (so as to factor everything down)
        Dim sngPersonGain As Single     '= gain per person
        Dim sngFractPerson As Single    '= fraction of people that are sensible
        Dim sngMaxPerson As Single      '= Maximum People (helps to get people density) (to get floor/person)
        Dim sngFactorT As Single
        Dim strASahedName As String = ""    'Name of new AnnSched file
        Dim strActSched As String = ""
        Dim sngAandFRHo As System.Array = System.Array.CreateInstance(GetType(Single), 8760, 1)
        Dim strProfileName As String '= Name of Profile (for Warnings only)
        Dim intHour As Integer
        Dim TBDProfileType As TBD.Profiles
        Dim TBDFileZoneRadProp As Single

        '&&&&& -- Had to be written before Prog bar rendered -- &&&&&&
        sngMaxValue = 0


        '------- AND GRAB THE APPROPRIATE PROFILES AND "HOW MUCH" STUFF ----
        strProfileName = ""
        Select Case myProfType
            Case IDFGainEnum.Infiltration
                strProfileName = " Infiltration Schedule"
                TBDProfileType = TBD.Profiles.ifInfiltration
            Case IDFGainEnum.Lighting
                strProfileName = " Lighting Schedule"
                TBDProfileType = TBD.Profiles.ifLights
                TBDFileZoneRadProp = TBDFileIC.GetInternalGain.lightingRadProp
            Case IDFGainEnum.EquipmentSensible
                strProfileName = " Equip. Sens. Schedule"
                TBDProfileType = TBD.Profiles.ifEquipSens
                TBDFileZoneRadProp = TBDFileIC.GetInternalGain.equipmentRadProp
            Case IDFGainEnum.EquipmentLatent
                strProfileName = " Equip. Lat. Schedule"
                TBDProfileType = TBD.Profiles.ifEquipLat
                TBDFileZoneRadProp = TBDFileIC.GetInternalGain.equipmentRadProp
            Case IDFGainEnum.Occupancy
                strProfileName = " Occupancy Schedule"
                TBDProfileType = TBD.Profiles.ifOccupant
                TBDFileZoneRadProp = TBDFileIC.GetInternalGain.occupantRadProp
            Case Else
                ErrorOhHeckExport(PM, "5011")
        End Select
        TBDFileProfile = TBDFileIC.GetInternalGain.GetProfile(TBDProfileType)
        sngMaxValue = TBDFileProfile.GetExtremeValue(True)

        '       Occupancy (as you may have guessed) just ain't so straigh-forward
        If myProfType = IDFGainEnum.Occupancy Then              '<--- if occupancy
            sngPersonGain = TBDFileIC.GetInternalGain.personGain
            ' The people total is the occupant extreme plus the occupant rad-to-node extreme.
            sngMaxPerson = sngMaxValue + TBDFileIC.GetInternalGain.GetProfile(TBD.Profiles.ifOccupantRadToNode).GetExtremeValue(True)
            If sngMaxPerson > 0 Then
                ' This is the share of the people total from the occupant profile. For example, 60
                ' and 40 give 0.6. It becomes SensHeatFraction below, and -1 marks a zero total.
                sngFractPerson = sngMaxValue / sngMaxPerson
            Else
                sngFractPerson = -1
            End If
        Else
            ' -1 marks these as not in use for gains other than occupancy.
            sngPersonGain = -1
            sngMaxPerson = -1
        End If


        '-------------------------------------------------------
        '  MAKE AN ANNUAL, COMPACT, OR NOTHING  SCHEDULE
        '-------------------------------------------------------
        sngFactorT = TBDFileProfile.factor
        ' The profile type chooses the output. Annual and doc schedules become 8760-hour annual
        ' schedules. Hourly, constant and their doc forms become one-day compact schedules.
        Select Case TBDFileProfile.type
            Case TBD.ProfileTypes.ifAnnSched
                '         MAKE ANN SCHED (ONLY NEED TO CONVERT ONE SET)
                IDFFileASched = New clsIDFAnnualSchedule
                With IDFFileASched
                    .Name = HandlePunc(TBDFileZone.name) & strProfileName
                    .ScheduleTypeLimits = "Fraction"
                    .Identifiers.Add(0)
                    .ASType = 3
                    sngAandFRHo = TBDFileProfile.GetYearlyValues
                    For intHour = 1 To 8760
                        ' A zero maximum gives an all-zero schedule and avoids dividing by zero.
                        If sngMaxValue = 0 Then
                            .Item(intHour - 1) = 0
                        ElseIf Not TBDFileProfile.schedule Is Nothing AndAlso TBDFileProfile.schedule.values(((intHour - 1) Mod 24) + 1) = 0 Then
                            .Item(intHour - 1) = sngFactorT * TBDFileProfile.setbackValue / sngMaxValue
                        Else
                            ' Each hour is the factored value over the profile's extreme, so the
                            ' schedule stays a fraction. For example, factor 1, value 4 and
                            ' extreme 10 give 0.4, and 0.4 × 10 written on the object restores 4.
                            .Item(intHour - 1) = sngFactorT * sngAandFRHo(intHour) / sngMaxValue
                        End If
                    Next
                End With
                PM.IDF.AnnualSchedules.Add(IDFFileASched)
                strASahedName = IDFFileASched.Name

            Case TBD.ProfileTypes.ifHourly, TBD.ProfileTypes.ifNone
                '       MAKE COMPACT SCHED
                IDFFileECSched = New clsEXPCompactSchedule
                With IDFFileECSched
                    .Name = HandlePunc(TBDFileZone.name) & strProfileName
                    .SchedTypeLimits = "Fraction"
                    IDFFileHVPList = New HourValPairList
                    For intHour = 1 To 24
                        If sngMaxValue = 0 Then
                            sngValue = 0
                        ElseIf Not TBDFileProfile.schedule Is Nothing AndAlso TBDFileProfile.schedule.values(intHour) = 0 Then
                            sngValue = TBDFileProfile.setbackValue * sngFactorT / sngMaxValue
                        ElseIf TBDFileProfile.type = TBD.ProfileTypes.ifHourly Then
                            sngValue = TBDFileProfile.hourlyValues(intHour) * sngFactorT / sngMaxValue
                        ElseIf TBDFileProfile.type = TBD.ProfileTypes.ifNone Then
                            sngValue = TBDFileProfile.value * sngFactorT / sngMaxValue
                        Else
                            ErrorOhHeckExport(PM, "5011")
                        End If
                        ' Seeding on hour 1 means the first hour never produces an entry by
                        ' itself.
                        If intHour = 1 Then
                            sngPrevValue = sngValue
                        End If
                        ' Writes "H:00" with the value held up to hour H only when the value
                        ' changes. For example, 0 for hours 1-8 and 1 for 9-24 gives 8:00 0, 24:00
                        ' 1.
                        If sngPrevValue <> sngValue Then
                            IDFFileHVPList.Add(CStr(intHour - 1) & ":00", sngPrevValue)
                        End If
                        ' 24:00 is always written so the day is closed, even when the value never
                        ' changes.
                        If intHour = 24 Then
                            IDFFileHVPList.Add("24:00", sngValue)
                        End If
                        sngPrevValue = sngValue
                    Next intHour
                    ' A single Through of 12/31 applies the one day profile to the whole year.
                    .Through.Add("12/31")
                    .HourInfo.Add(IDFFileHVPList)
                End With
                PM.IDF.EXPCompactSchedules.Add(IDFFileECSched)
                strASahedName = IDFFileECSched.Name
            Case TBD.ProfileTypes.ifDocSched
                '       MAKE ANN SCHED
                If myProfType <> IDFGainEnum.Lighting Then
                    ErrorOhHeckExport(PM, "5011")
                End If

                ' For doc lighting, the level is the target light level over 100 times the light
                ' efficiency. For example, 500 and 3 give 15. The schedule below then only
                ' switches this level on or off.
                sngMaxValue = CSng((GetTargetLightLevelFromFunc(PM, TBDFileProfile) / 100) * GetLightEffFromFunc(PM, TBDFileProfile, TBDFileZone))
                IDFFileASched = New clsIDFAnnualSchedule
                With IDFFileASched
                    .Name = HandlePunc(TBDFileZone.name) & strProfileName
                    .ScheduleTypeLimits = "Fraction"
                    .Identifiers.Add(0)
                    .ASType = 3
                    .FlagExtra = 1
                    sngAandFRHo = TBDFileProfile.GetYearlyValues
                    For intHour = 1 To 8760
                        If sngMaxValue = 0 Then
                            .Item(intHour - 1) = 0
                        ElseIf Not TBDFileProfile.schedule Is Nothing AndAlso TBDFileProfile.schedule.values(((intHour - 1) Mod 24) + 1) = 0 Then
                            .Item(intHour - 1) = sngFactorT * TBDFileProfile.setbackValue / sngMaxValue
                        ElseIf sngAandFRHo(intHour) = 0 Then
                            .Item(intHour - 1) = 0
                        Else
                            .Item(intHour - 1) = 1
                        End If
                    Next
                End With
                PM.IDF.AnnualSchedules.Add(IDFFileASched)
                strASahedName = IDFFileASched.Name
            Case TBD.ProfileTypes.ifDocHourly, TBD.ProfileTypes.ifDocNone
                '       MAKE COMPACT SCHED
                If myProfType <> IDFGainEnum.Lighting Then
                    ErrorOhHeckExport(PM, "5011")
                End If
                ' Same doc lighting level as the annual case. It is worked out once here for all
                ' 24 hours.
                sngMaxValue = CSng((GetTargetLightLevelFromFunc(PM, TBDFileProfile) / 100) * GetLightEffFromFunc(PM, TBDFileProfile, TBDFileZone))
                IDFFileECSched = New clsEXPCompactSchedule
                With IDFFileECSched
                    .Name = HandlePunc(TBDFileZone.name) & strProfileName
                    .SchedTypeLimits = "Fraction"
                    .FlagExtra = 1
                    IDFFileHVPList = New HourValPairList
                    For intHour = 1 To 24
                        If sngMaxValue = 0 Then
                            sngValue = 0
                        ElseIf Not TBDFileProfile.schedule Is Nothing AndAlso TBDFileProfile.schedule.values(intHour) = 0 Then
                            sngValue = TBDFileProfile.setbackValue * sngFactorT / sngMaxValue
                        ElseIf TBDFileProfile.type = TBD.ProfileTypes.ifDocHourly Then
                            ' A nonzero doc hour is fully on and a zero hour is off. The level
                            ' itself is on the object below.
                            If TBDFileProfile.hourlyValues(intHour) = 0 Then
                                sngValue = 0
                            Else
                                sngValue = 1
                            End If
                        ElseIf TBDFileProfile.type = TBD.ProfileTypes.ifDocNone Then
                            sngValue = 1
                        Else
                            ErrorOhHeckExport(PM, "5011")
                        End If
                        ' Seeding on hour 1 means the first hour never produces an entry by
                        ' itself.
                        If intHour = 1 Then
                            sngPrevValue = sngValue
                        End If
                        ' Writes a change point only where the on/off state changes.
                        If sngPrevValue <> sngValue Then
                            IDFFileHVPList.Add(CStr(intHour - 1) & ":00", sngPrevValue)
                        End If
                        If intHour = 24 Then
                            IDFFileHVPList.Add("24:00", sngValue)
                        End If
                        sngPrevValue = sngValue
                    Next intHour
                    .Through.Add("12/31")
                    .HourInfo.Add(IDFFileHVPList)
                End With
                PM.IDF.EXPCompactSchedules.Add(IDFFileECSched)
                strASahedName = IDFFileECSched.Name
            Case Else
                ErrorOhHeckExport(PM, "5011")
        End Select

        '-------------------------------------------------------
        '  MAKE THE CLASS THAT USES THE NEWLY CREATED SCHEDULE
        '-------------------------------------------------------
        '     GRAB VARIABLE STUFF
        Select Case myProfType
            Case IDFGainEnum.Infiltration
                Dim IDFFileInfil As New clsIDFInfiltration
                With IDFFileInfil
                    .Name = HandlePunc(TBDFileZone.name) & " Infiltration"
                    .ZoneName = HandlePunc(TBDFileZone.name)
                    .SchedName = strASahedName
                    ' The peak from the profile becomes the air change rate, and the schedule
                    ' scales it.
                    .AirChangesPerHour = sngMaxValue
                End With
                PM.IDF.Infiltrations.Add(IDFFileInfil)
            Case IDFGainEnum.Lighting
                Dim IDFFileLights As New clsIDFLights
                With IDFFileLights
                    .Name = HandlePunc(TBDFileZone.name) & " Lights"
                    .ZoneName = HandlePunc(TBDFileZone.name)
                    .SchedName = strASahedName
                    ' The object carries the peak so that the peak times the fraction schedule
                    ' reproduces the profile.
                    .WattsPerFloorArea = sngMaxValue
                    .FractionRadiant = TBDFileZoneRadProp
                End With
                PM.IDF.Lights.Add(IDFFileLights)
            Case IDFGainEnum.EquipmentSensible
                Dim IDFFileEquip As New clsIDFEquipment
                With IDFFileEquip
                    .Name = HandlePunc(TBDFileZone.name) & " Equipment Sensible"
                    .ZoneName = HandlePunc(TBDFileZone.name)
                    .SchedName = strASahedName
                    .WattsPerFloorArea = sngMaxValue
                    ' Sensible and latent equipment come from separate profiles. They become two
                    ' objects, told apart by FractionLatent 0 and 1.
                    .FractionLatent = 0.0#
                    .FractionRadiant = TBDFileZoneRadProp
                End With
                PM.IDF.Equipments.Add(IDFFileEquip)
            Case IDFGainEnum.EquipmentLatent
                Dim IDFFileEquip As New clsIDFEquipment
                With IDFFileEquip
                    .Name = HandlePunc(TBDFileZone.name) & " Equipment Latent"
                    .ZoneName = HandlePunc(TBDFileZone.name)
                    .SchedName = strASahedName
                    .WattsPerFloorArea = sngMaxValue
                    .FractionLatent = 1.0#
                    .FractionRadiant = TBDFileZoneRadProp
                End With
                PM.IDF.Equipments.Add(IDFFileEquip)
            Case IDFGainEnum.Occupancy
                Dim IDFFilePeople As New clsIDFPeople
                With IDFFilePeople
                    .Name = HandlePunc(TBDFileZone.name) & " People"
                    .ZoneName = HandlePunc(TBDFileZone.name)
                    .NOPSchedName = strASahedName
                    ' The activity schedule name is built from the same person gain that is passed
                    ' to CreateActivitySched.
                    strActSched = "Activity " & sngPersonGain & " Schedule"
                    CreateActivitySched(PM, sngPersonGain)
                    .ActLevelSchedName = strActSched
                    .SensHeatFraction = sngFractPerson
                    .FractionRadiant = TBDFileZoneRadProp
                    ' A zero people total gives 0 here rather than dividing by zero.
                    If sngMaxPerson = 0 Then
                        .FloorAreaPerPerson = 0 'DON'T THINK THIS CAN EVER HAPPEN
                    Else
                        .FloorAreaPerPerson = sngPersonGain / sngMaxPerson
                    End If
                End With
                PM.IDF.People.Add(IDFFilePeople)

            Case Else
                ErrorOhHeckExport(PM, "5011")
        End Select
    End Sub
    ''' <summary>
    ''' Builds one year-long compact schedule from the day-by-day conditions. ICCodes(i) is the
    ''' condition for DayTypes(i), so the two lists must line up by index. The hourly values are
    ''' scaled to fractions of the yearly peak, and the unscaled peak is handed back through maxVal.
    ''' </summary>
    Public Sub ReadMultipleGainCompact(ByVal PM As clsProjectManager, ByVal TBDFileZone As TBD.zone, ByVal ICCodes As List(Of Integer), ByVal DayTypes As List(Of TBD.dayType), ByVal SchedName As String, ByVal myProfType As IDFGainEnum, ByRef maxVal As Single)
        '-------------------------------------------------------------------------------------------------------
        '   Description:    Sub that does the following: ( <--- all from dialog box)
        '                       * converts ICCodes( ) to DKACodes( ), and TBDFileZone( ) to IDFFileZone( )
        '                       * Needs to make a class using IDFFileZone( )
        '                       * Does VAR differently...each item in array uses "TBDFileZone(X)" vs.
        '                         using "TBDFileZone(MyX)".  This is handled by "ZoneOffset" and "DKACodeOffset"
        '   Parameter(s):   None
        ' Change/Modify:    04/01/03
        '       ErrorOhHeckExport changed to ErrorOhHeck...and added item (info already exists)
        '                   07/22/2010 -- Created Specific Heading Method
        '-------------------------------------------------------------------------------------------------------
        Dim IDFFileECSched As clsEXPCompactSchedule
        Dim IDFFileHVPList As HourValPairList
        Dim TBDFileSchedule As TBD.Calendar
        Dim TBDFileDayType As TBD.dayType
        Dim intPrevICCode As Integer      '= what was the last day type
        Dim TBDFileCondition As TBD.InternalCondition
        Dim TBDFileProfile As TBD.profile
        Dim TBDFileProfilePeople As TBD.profile
        Dim TBDFileProfType As TBD.Profiles
        Dim i As Integer                    '= i (very creative)
        Dim intDay As Short                 '= day of the year
        Dim j As Long                       '= For filling the compact schedule
        Dim intHour As Integer              '= hour of the day
        Dim ScheduleEnd As String       '= For filling the compact Schedule (particular day)
        Dim sngPrevValue As Single   '= temp variable that keeps previous hour's value
        Dim sngValue As Single          '= temp variable that is working on current hour value


        '----- INITALIZE ALL MAIN VARIABLES -----
        '       GALDAVIA AND TBD VARIABLES
        TBDFileSchedule = PM.TBD.Building.GetCalendar
        '       COMPACT AND FILE VARIABLES
        IDFFileECSched = New clsEXPCompactSchedule
        With IDFFileECSched
            .Name = SchedName
            .SchedTypeLimits = "Fraction"
        End With
        IDFFileHVPList = New HourValPairList    'This variable assigned to file one time
        ' Takes the code of the first day type that is the same object as day 1's. If none
        ' matches, intPrevICCode stays 0.
        TBDFileDayType = TBDFileSchedule.days(1).dayType
        For i = 0 To DayTypes.Count - 1
            If Not DayTypes.Item(i) Is TBDFileDayType Then
            Else
                intPrevICCode = ICCodes.Item(i)
                Exit For
            End If
        Next i


        '----- ASSIGN THE PROFILE TYPE AS IT IS USED AT EVERY DAY -----
        '       ...thus saving hundreds of Select Cases
        Select Case myProfType
            Case IDFGainEnum.Infiltration
                TBDFileProfType = TBD.Profiles.ifInfiltration
            Case IDFGainEnum.Lighting
                TBDFileProfType = TBD.Profiles.ifLights
            Case IDFGainEnum.EquipmentSensible
                TBDFileProfType = TBD.Profiles.ifEquipSens
            Case IDFGainEnum.EquipmentLatent
                TBDFileProfType = TBD.Profiles.ifEquipLat
            Case IDFGainEnum.Occupancy
                TBDFileProfType = TBD.Profiles.ifOccupant
            Case Else
                ErrorOhHeckExport(PM, "5009")
        End Select


        '----- NOW READ IN THE DAMN THING (WITH A LITTLE HELP FROM SOME PROG BAR CALLS) -----
        maxVal = -9999
        ' Day 1's condition code is seeded into intPrevICCode above, so this loop starts at day 2
        ' and only compares against it.
        For intDay = 2 To 366                    '<---- Don't need first value since it was stored before call
            '       GET CURRENT PROFILE TYPE AND COMPARE WITH PREVIOUS PROFILE TYPE
            '       (IT IS ASSUMED THAT ALL PROFILES ARE THE SAME TYPE AS DAY 1 (EG. COMPACT))
            TBDFileDayType = TBDFileSchedule.days(Math.Min(intDay, 365)).dayType
            For i = 0 To DayTypes.Count - 1
                If Not DayTypes.Item(i) Is TBDFileDayType Then
                    'NON-MATCH
                Else
                    ' A run of days on the same condition writes nothing until the condition
                    ' changes. The pass after day 365 (which reads day 365 again) always falls
                    ' through, so the block in force at year end is written with its closing date.
                    If intDay <> 366 AndAlso intPrevICCode = ICCodes.Item(i) Then
                        '-->EXIT "FOR I" BECAUSE PROFILE IS SAME AS LAST ONE
                        Exit For
                    End If

                    '       SET CURRENT PROFILE VARIABLE TO BE CHECKED AS SAMPLE (SINCE DIFFERENT)
                    j = IDFFileECSched.Length
                    ' The block built here is for intPrevICCode, the condition in force before
                    ' intDay, and it is closed with the date of the day before intDay.
                    ScheduleEnd = DayNumberToMMDD(intDay - 1)
                    TBDFileCondition = TBDFileZone.GetIC(intPrevICCode)
                    TBDFileProfile = TBDFileCondition.GetInternalGain.GetProfile(TBDFileProfType)
                    If myProfType = IDFGainEnum.Occupancy Then
                        TBDFileProfilePeople = TBDFileCondition.GetInternalGain.GetProfile(TBD.Profiles.ifOccupantRadToNode)
                    End If
                    IDFFileHVPList = New HourValPairList
                    For intHour = 1 To 24
                        '-- GET THE LIGHT OR PEOPLE VALUE
                        If Not TBDFileProfile.schedule Is Nothing AndAlso TBDFileProfile.schedule.values(intHour) = 0 Then
                            sngValue = TBDFileProfile.setbackValue * TBDFileProfile.factor
                        ElseIf TBDFileProfile.type = TBD.ProfileTypes.ifNone Then
                            sngValue = TBDFileProfile.value * TBDFileProfile.factor
                        ElseIf TBDFileProfile.type = TBD.ProfileTypes.ifHourly Then
                            sngValue = TBDFileProfile.hourlyValues(intHour) * TBDFileProfile.factor
                        ElseIf TBDFileProfile.type = TBD.ProfileTypes.ifDocHourly Then
                            If myProfType <> IDFGainEnum.Lighting Then
                                'Adding this here will just save time and not allow certain situations to occur
                                ErrorOhHeckExport(PM, "5009")
                            End If
                            ' Marks the schedule as holding lighting levels taken directly from
                            ' the target level and efficiency, rather than fractions of a maximum.
                            IDFFileECSched.FlagExtra = 1 'Doc Schedules are not factors of a max number.
                            If TBDFileProfile.hourlyValues(intHour) = 0 Then
                                sngValue = 0
                            Else
                                sngValue = CSng((GetTargetLightLevelFromFunc(PM, TBDFileProfile) / 100) * GetLightEffFromFunc(PM, TBDFileProfile, TBDFileZone))
                            End If
                        ElseIf TBDFileProfile.type = TBD.ProfileTypes.ifDocNone Then
                            If myProfType <> IDFGainEnum.Lighting Then
                                'Adding this here will just save time and not allow certain situations to occur
                                ErrorOhHeckExport(PM, "5009")
                            End If
                            IDFFileECSched.FlagExtra = 1 'Doc Schedules are not factors of a max number.

                            sngValue = CSng((GetTargetLightLevelFromFunc(PM, TBDFileProfile) / 100) * GetLightEffFromFunc(PM, TBDFileProfile, TBDFileZone))
                        Else
                            ErrorOhHeck(PM, "5009")
                        End If
                        '-- NOW GET THE PEOPLE MODIFICATION (IF PEOPLE GAIN)
                        If myProfType = IDFGainEnum.Occupancy Then
                            If Not TBDFileProfilePeople.schedule Is Nothing AndAlso TBDFileProfilePeople.schedule.values(intHour) = 0 Then
                                sngValue = sngValue + TBDFileProfilePeople.setbackValue * TBDFileProfilePeople.factor
                            ElseIf TBDFileProfilePeople.type = TBD.ProfileTypes.ifNone Then
                                sngValue = sngValue + TBDFileProfilePeople.value * TBDFileProfilePeople.factor
                            ElseIf TBDFileProfilePeople.type = TBD.ProfileTypes.ifHourly Then
                                sngValue = sngValue + TBDFileProfilePeople.hourlyValues(intHour) * TBDFileProfilePeople.factor
                            Else
                                ErrorOhHeck(PM, "5009")
                            End If
                        End If
                        '-- NOW SEE IF VALUE NEEDS TO BE PUT IN COMPACT SCHEDULE OR NOT
                        If intHour = 1 Then sngPrevValue = sngValue
                        ' Only change points are stored: "H:00" with the value that held up to
                        ' hour H. For example, 0 for hours 1-8, 1 for 9-17 and 0 for 18-24 gives
                        ' 8:00 0, 17:00 1, 24:00 0.
                        If sngPrevValue <> sngValue Then
                            IDFFileHVPList.Add(CStr(intHour - 1) & ":00", sngPrevValue)
                        End If
                        ' 24:00 is always written so every day is closed, even a constant day that
                        ' has only this one entry.
                        If intHour = 24 Then
                            IDFFileHVPList.Add("24:00", sngValue)
                        End If
                        ' Both values are checked because the previous value is the one written
                        ' for the hour range just closed.
                        If sngPrevValue > maxVal Then maxVal = sngPrevValue
                        If sngValue > maxVal Then maxVal = sngValue
                        sngPrevValue = sngValue
                    Next intHour


                    '       NOW DO FILE STUFF -->WARN ABOUT NEW FUNCTION
                    If j > 0 AndAlso IDFFileHVPList.HasSameProfile(IDFFileECSched.HourInfo.Item(CInt(j - 1))) Then
                        IDFFileECSched.Through(CInt(j - 1)) = ScheduleEnd
                        j = j - 1
                    Else
                        IDFFileECSched.Through.Add(ScheduleEnd)
                        IDFFileECSched.HourInfo.Add(IDFFileHVPList)
                    End If
                    intPrevICCode = ICCodes.Item(i)
                    Exit For
                End If
            Next i
        Next intDay
        ' Scaling by 1/maxVal makes the peak hour 1 and every other hour a fraction of it. For
        ' example, a peak of 12 turns an hour of 6 into 0.5. A zero peak zeros everything instead
        ' of dividing by zero.
        If maxVal = 0 Then
            IDFFileECSched.ZeroAllValues()
        Else
            IDFFileECSched.ApplyFactorToAllValues(1 / maxVal)
        End If
        PM.IDF.EXPCompactSchedules.Add(IDFFileECSched)

    End Sub
    ''' <summary>
    ''' Adds humidistats for each zone list whose zone has conditions varying by day type. Progress
    ''' is reported after each zone that is handled.
    ''' </summary>
    Public Sub ReadAllHumidistats(ByVal PM As clsProjectManager, ByVal DayTypes As List(Of TBD.dayType))
        '-------------------------------------------------------------------------------------------------------
        '   Description:    Parallel to "ReadAllThermos"
        '                   Same assumptions as ReadAllThermos (both point to same wrapper too
        '   Parameter(s):   DayTypes As VariantArray
        ' Change/Modify:    07/22/2010 -- Created Specific Heading Method
        '-------------------------------------------------------------------------------------------------------
        'DIM's
        Dim i As Long                       ' = (or j, or k, or ii...)
        Dim TBDFileZone As TBD.zone
        Dim t As Long                           '= temp T variable
        Dim AllICFound As List(Of Integer) = New List(Of Integer)
        Dim ICDayTypes As List(Of TBD.dayType) = New List(Of TBD.dayType)
        Dim n As Long
        Dim k As Long                       '= how many Diff Aspects to a Zone  
        Dim TBDFileBuilding As TBD.Building
        Dim ZoneList As clsIDFZoneList
        'Body
        i = 0                           '<-- this'll be updated when it is used (zones = 0, condzones = 1...)
        TBDFileBuilding = PM.TBD.Building

        For Each ZoneList In PM.IDF.ZoneLists
            ' - Cycle through zones (only "cond" zones when you get to them
            i = i + 1
            ' The first zone of each list stands for the whole list.
            TBDFileZone = TBDFileBuilding.GetZone(ZoneList.ZoneIndex.Item(0))

            'MAKE SURE IT IS "COND" TYPE
            t = 0
            AllICFound.Clear()
            ICDayTypes.Clear()
            k = 0
            ' Zones with fixedConvectionCoefficient of -1 are skipped, and no progress is reported
            ' for them.
            If TBDFileZone.fixedConvectionCoefficient = -1 Then
                '--    MAKE SURE IS A CONDITIONED TYPE
                '--    THE CONVECTION WILL EQUAL -1
                '       (this should be skipped 99% of the time)
            Else
                ' GetIC is probed until it returns Nothing, leaving t as the number of conditions.
                Do While Not TBDFileZone.GetIC(t) Is Nothing
                    t = t + 1
                Loop
                '--    GET THE IDF CONDITIONS FOR IDF FIDDLEING
                For Each DayType As TBD.dayType In DayTypes
                    ' For each day type, only the first matching condition is kept. AllICFound
                    ' therefore holds at most one code per day type, in day type order, and
                    ' ICDayTypes the day types found.
                    For n = 0 To t - 1

                        '        IF THIS ZONE IS THIS DAYTYPE THEN GET THE DAYTYPE CODE (VIA INDEX)
                        If ICIsOnDayType(TBDFileZone.GetIC(n), DayType) Then
                            AllICFound.Add(CInt(n))
                            ICDayTypes.Add(DayType)
                            Exit For
                        End If
                    Next n
                Next

                '       NOW SEE IF THERE WAS MORE THAN ONE AND IF SO THEN GRAB THEM
                If Not AllICFound Is Nothing Then
                    k = DiffNumsInIntList(AllICFound)
                    If k = 0 Then
                        '(there is no variance to read in, and no need to change entries either)
                    Else
                        ' A count of 1 means one condition serves every day type, so a single
                        ' humidistat is enough. More than one means day-by-day schedules are
                        ' needed.
                        If k = 1 Then  '<-- it was a multiple gain w/ no change
                            ReadSingleHumidistat(PM, TBDFileZone, TBDFileZone.GetIC(AllICFound.Item(0)))
                        Else  '< -- more than one change
                            ReadMultipleHumidistat(PM, TBDFileZone, AllICFound, ICDayTypes)
                        End If

                        ' This is the percentage of zone lists done. For example, the 3rd of 12
                        ' gives 25. DoEvents lets the form repaint while this loop holds the UI
                        ' thread.
                        ProgStepValue(PM, CInt(100 * (i / PM.IDF.ZoneLists.Count)))
                        ProgRefresh(PM)
                        System.Windows.Forms.Application.DoEvents()
                    End If
                End If
            End If

        Next
    End Sub
    ''' <summary>
    ''' Builds separate dehumidification and humidification setpoint schedules for a zone, then a
    ''' humidistat that points at both.
    ''' </summary>
    Public Sub ReadMultipleHumidistat(ByVal PM As clsProjectManager, ByVal TBDFileZone As TBD.zone, ByVal ICCodes As List(Of Integer), ByVal DayTypes As List(Of TBD.dayType))
        '-------------------------------------------------------------------------------------------------------
        '   Description:    Sub that handles if there are multiple thermo's in a zone
        '                   Called by ReadAllThermos since ReadSingle differs enough from this guy that it was
        '                       far easier to have a separate Sub
        ' Change/Modify:    04/01/03
        '       ErrorOhHeckExport changed to ErrorOhHeckExport...and added item (info already exists)
        '       07/22/2010 -- Created Specific Heading Method
        '-------------------------------------------------------------------------------------------------------
        Dim IsCompact As Boolean
        Dim i As Integer
        Dim HumidificationProfile As TBD.ProfileTypes
        Dim DehumidificationProfile As TBD.ProfileTypes
        Dim TBDFileScheduleName As String
        Dim STPName As String ' = Schedule name
        Dim IDFFileHum As clsIDFHumidistat


        IsCompact = False
        TBDFileScheduleName = HandlePunc(TBDFileZone.name) & " Humidification Schedule"
        STPName = HandlePunc(TBDFileZone.name) & " Dehumidification Schedule"
        ' IsCompact becomes True if any condition's dehumidification setpoint is an annual
        ' schedule. That sends all conditions to the file-schedule reader; otherwise the compact
        ' reader is used.
        For i = 0 To ICCodes.Count - 1

            DehumidificationProfile = TBDFileZone.GetIC(ICCodes.Item(i)).GetThermostat.GetProfile(TBD.Profiles.ifDehumidSP).type
            Select Case DehumidificationProfile
                '       If variable then set flag to read many as annual sched's
                Case TBD.ProfileTypes.ifHourly, TBD.ProfileTypes.ifNone
                    '          DO COMPACT HERE

                Case TBD.ProfileTypes.ifAnnSched
                    '          DO FILE HERE
                    IsCompact = True
                    Exit For

                Case Else
                    ErrorOhHeckExport(PM, "5013")
            End Select

        Next i


        If IsCompact Then
            ' The last argument is isDehum and chooses which thermostat profile is read.
            ReadMultipleHumidistatFileSched(PM, TBDFileZone, ICCodes, DayTypes, STPName, True)
        Else
            ReadMultipleHumidistatCompact(PM, TBDFileZone, ICCodes, DayTypes, STPName, True)
        End If
        ' Reset so the humidification choice is made independently of the dehumidification one.
        IsCompact = False
        For i = 0 To ICCodes.Count - 1
            HumidificationProfile = TBDFileZone.GetIC(ICCodes.Item(i)).GetThermostat.GetProfile(TBD.Profiles.ifHumidSP).type
            Select Case HumidificationProfile
                '       If variable then set flag to read many as annual sched's
                Case TBD.ProfileTypes.ifHourly, TBD.ProfileTypes.ifNone
                    '          DO COMPACT HERE

                Case TBD.ProfileTypes.ifAnnSched
                    '          DO FILE HERE
                    IsCompact = True
                    Exit For

                Case Else
                    ErrorOhHeckExport(PM, "5013")
            End Select

        Next i

        If IsCompact Then
            ReadMultipleHumidistatFileSched(PM, TBDFileZone, ICCodes, DayTypes, TBDFileScheduleName, False)
        Else
            ReadMultipleHumidistatCompact(PM, TBDFileZone, ICCodes, DayTypes, TBDFileScheduleName, False)
        End If

        IDFFileHum = New clsIDFHumidistat
        With IDFFileHum
            .Name = HandlePunc(TBDFileZone.name) & " Humidistat"
            .ZoneName = HandlePunc(TBDFileZone.name)
            ' The humidification setpoint is the lower limit and the dehumidification setpoint is
            ' the upper limit.
            .LowerLimSchedName = TBDFileScheduleName
            .UpperLimSchedName = STPName
        End With
        PM.IDF.Humidistats.Add(IDFFileHum)

    End Sub
    ''' <summary>
    ''' Builds a year-long compact setpoint schedule from the day-by-day conditions. ICCodes(i) goes
    ''' with DayTypes(i). Values are written as read, with no scaling to a peak.
    ''' </summary>
    Public Sub ReadMultipleHumidistatCompact(ByVal PM As clsProjectManager, ByVal TBDFileZone As TBD.zone, ByVal ICCodes As List(Of Integer), ByVal DayTypes As List(Of TBD.dayType), ByVal SchedName As String, ByVal isDehum As Boolean)
        '-------------------------------------------------------------------------------------------------------
        '   Description:    Sub that does the following: ( <--- all from dialog box)
        '                       * converts ICCodes( ) to DKACodes( ), and TBDFileZone( ) to IDFFileZone( )
        '                       * Needs to make a class using IDFFileZone( )
        '                       * Does VAR differently...each item in array uses "TBDFileZone(X)" vs.
        '                         using "TBDFileZone(MyX)".  This is handled by "ZoneOffset" and "DKACodeOffset"
        '                   Parameter(s):   None
        ' Change/Modify:    04/01/03
        '       ErrorOhHeckExport changed to ErrorOhHeck...and added item (info already exists)
        '                   04/08/03
        '       changed "ZoneOffset and DKACodeOffset" var title to "TBDNextCode"
        '                   11/25/2009
        '       pulled out of "ReadMultipleGains" and placed here
        '       11/134/08
        '       Changed "CHECK IT AGAINST LAST VALUE BUSINESS" b/c it did not properly compare
        '       substantially different setpoint schedules and irron in a non-existant file schedule
        '       07/22/2010
        '       Created Specific Heading Method
        '-------------------------------------------------------------------------------------------------------
        'DIM's
        Dim IDFFileECSched As clsEXPCompactSchedule
        Dim IDFFileHVPList As HourValPairList
        Dim TBDFileSchedule As TBD.Calendar
        Dim TBDFileDayType As TBD.dayType
        Dim intPrevICCode As Integer      '= what was the last day type
        Dim TBDFileCondition As TBD.InternalCondition
        Dim TBDFileProfile As TBD.profile
        Dim i As Integer                    '= i (very creative)
        Dim intDay As Short                 '= day of the year
        Dim j As Long                       '= For filling the compact schedule
        Dim intHour As Integer              '= hour of the day
        Dim ScheduleEnd As String       '= For filling the compact Schedule (particular day)
        Dim sngPrevValue As Single   '= temp variable that keeps previous hour's value
        Dim sngValue As Single          '= temp variable that is working on current hour value
        'BODY
        '----- INITALIZE ALL MAIN VARIABLES -----
        '       GALDAVIA AND TBD VARIABLES
        TBDFileSchedule = PM.TBD.Building.GetCalendar
        '       COMPACT AND FILE VARIABLES
        IDFFileECSched = New clsEXPCompactSchedule
        With IDFFileECSched
            .Name = SchedName
            ' Setpoints stay in their own units, so the limits are RelativeHumidity rather than
            ' Fraction.
            .SchedTypeLimits = "RelativeHumidity"
        End With
        IDFFileHVPList = New HourValPairList    'This variable assigned to file one time
        ' Takes the code of the first day type that is the same object as day 1's. If none
        ' matches, intPrevICCode stays 0.
        TBDFileDayType = TBDFileSchedule.days(1).dayType
        For i = 0 To DayTypes.Count - 1
            If Not DayTypes.Item(i) Is TBDFileDayType Then
            Else
                intPrevICCode = ICCodes.Item(i)
                Exit For
            End If
        Next i


        '----- NOW READ IN THE DAMN THING (WITH A LITTLE HELP FROM SOME PROG BAR CALLS) -----
        For intDay = 2 To 366                    '<---- Don't need first value since it was stored before call
            '       GET CURRENT PROFILE TYPE AND COMPARE WITH PREVIOUS PROFILE TYPE
            '       (IT IS ASSUMED THAT ALL PROFILES ARE THE SAME TYPE AS DAY 1 (EG. COMPACT))
            TBDFileDayType = TBDFileSchedule.days(Math.Min(intDay, 365)).dayType
            For i = 0 To DayTypes.Count - 1
                If Not DayTypes.Item(i) Is TBDFileDayType Then
                    'NON-MATCH
                Else
                    ' Days on the same condition write nothing until it changes. The pass after
                    ' day 365 always falls through, so the last block is closed at year end.
                    If intDay <> 366 AndAlso intPrevICCode = ICCodes.Item(i) Then
                        '-->EXIT "FOR I" BECAUSE PROFILE IS SAME AS LAST ONE
                        Exit For
                    End If

                    '       SET CURRENT PROFILE VARIABLE TO BE CHECKED AS SAMPLE (SINCE DIFFERENT)
                    j = IDFFileECSched.Length
                    ScheduleEnd = DayNumberToMMDD(intDay - 1)
                    TBDFileCondition = TBDFileZone.GetIC(intPrevICCode)
                    ' isDehum picks the dehumidification or the humidification setpoint profile.
                    If isDehum Then
                        TBDFileProfile = TBDFileCondition.GetThermostat.GetProfile(TBD.Profiles.ifDehumidSP)
                    Else
                        TBDFileProfile = TBDFileCondition.GetThermostat.GetProfile(TBD.Profiles.ifHumidSP)
                    End If
                    IDFFileHVPList = New HourValPairList
                    For intHour = 1 To 24
                        'N.B.-- Does not include possible exhaust set point
                        '      GET THE THERMO VALUE
                        If Not TBDFileProfile.schedule Is Nothing AndAlso TBDFileProfile.schedule.values(intHour) = 0 Then
                            ' When the hourly schedule is 0, the setback replaces the profile
                            ' value. No factor is applied to setpoints.
                            sngValue = TBDFileProfile.setbackValue
                        ElseIf TBDFileProfile.type = TBD.ProfileTypes.ifNone Then
                            sngValue = TBDFileProfile.value
                        ElseIf TBDFileProfile.type = TBD.ProfileTypes.ifHourly Then
                            sngValue = TBDFileProfile.hourlyValues(intHour)
                        Else
                            ErrorOhHeck(PM, "5019")
                        End If
                        '      SEE IF NEEDS TO BE PUT IN COMPACT SCHEDULE OR NOT
                        If intHour = 1 Then
                            sngPrevValue = sngValue
                        End If
                        ' Writes "H:00" with the setpoint held up to hour H only when the setpoint
                        ' changes.
                        If sngPrevValue <> sngValue Then
                            IDFFileHVPList.Add(CStr(intHour - 1) & ":00", sngPrevValue)
                        End If
                        If intHour = 24 Then
                            IDFFileHVPList.Add("24:00", sngValue)
                        End If

                        sngPrevValue = sngValue
                    Next intHour


                    '       NOW DO FILE STUFF -->WARN ABOUT NEW FUNCTION
                    If j > 0 AndAlso IDFFileHVPList.HasSameProfile(IDFFileECSched.HourInfo.Item(CInt(j - 1))) Then
                        IDFFileECSched.Through(CInt(j - 1)) = ScheduleEnd
                        j = j - 1
                    Else
                        IDFFileECSched.Through.Add(ScheduleEnd)
                        IDFFileECSched.HourInfo.Add(IDFFileHVPList)
                    End If
                    intPrevICCode = ICCodes.Item(i)
                    Exit For
                End If
            Next i
        Next intDay


        PM.IDF.EXPCompactSchedules.Add(IDFFileECSched)
    End Sub

    ''' <summary>
    ''' File-schedule counterpart of ReadMultipleHumidistatCompact: one annual relative-humidity schedule
    ''' of 8760 hours from the dehumidification (isDehum) or humidification setpoint profile of each day's IC.
    ''' </summary>
    Public Sub ReadMultipleHumidistatFileSched(ByVal PM As clsProjectManager, ByVal TBDFileZone As TBD.zone, ByVal ICCodes As List(Of Integer), ByVal DayTypes As List(Of TBD.dayType), ByVal SchedName As String, ByVal isDehum As Boolean)
        PM.IDF.AnnualSchedules.Add(BuildFileSchedule(PM, TBDFileZone, ICCodes, DayTypes, SchedName, "RelativeHumidity",
            Function(ic As TBD.InternalCondition, intDay As Integer, intHour As Integer) ProfileHourValue(PM, ic.GetThermostat.GetProfile(If(isDehum, TBD.Profiles.ifDehumidSP, TBD.Profiles.ifHumidSP)), intDay, intHour, False)))
    End Sub

End Module

' Reads the internal conditions (ICs) and zones of a TBD building and turns them into IDF zone
' lists, gain objects and their schedules. ReadICData gathers the distinct day types from the
' 365-day calendar and wraps each IC and zone. It then calls CreateZoneLists, the thermostat and
' humidistat readers, and ReadAllGains once per gain type, updating progress between steps.
' CreateZoneLists must run first, because ReadAllGains walks PM.IDF.ZoneLists and reads only the
' first zone of each list. For each list, a day type is mapped to an IC index, and either
' ReadSingleGain or ReadMultipleGain builds the IDF object; the latter writes an annual file
' schedule through BuildFileSchedule and ProfileHourValue, or a compact one.
Imports System.Collections.ObjectModel
Imports IDF_Wizard.modMisc

Partial Module modLoadTBD

    ''' <summary>
    ''' Drives the whole IC import. The day-type list built here is the shared input for every later
    ''' thermostat, humidistat and gain pass.
    ''' </summary>
    Public Sub ReadICData(ByVal PM As clsProjectManager)

        Dim TBDCalendar As TBD.Calendar
        Dim AllTBDDayTypes As List(Of TBD.dayType)
        Dim DayTypeCount As Integer = 0
        Dim DayTypeMatch As TBD.dayType
        Dim TestDayType As TBD.dayType
        Dim bIsInList As Boolean = False
        Dim iDayIndex As Short
        Dim iIndex As Integer
        Dim iNumDayTypes As Integer
        Dim DummyICs As Collection(Of clsEXPDummyIC)
        Dim DummyZones As Collection(Of clsEXPDummyZone)
        Dim iNumResidualICs As Integer

        ' The calendar's days are indexed 1 to 365, and each one gives that day's day type.
        TBDCalendar = PM.TBD.Building.GetCalendar()

        AllTBDDayTypes = New List(Of TBD.dayType)

        'Built list of day types to create schedules from
        For iDayIndex = 1 To 365
            ' Day types are compared by reference (Is), so each distinct day type object is kept
            ' once, in order of first appearance. For example, a calendar whose day 1 is a weekday
            ' and day 6 a weekend gives [weekday, weekend].
            DayTypeMatch = TBDCalendar.days(iDayIndex).dayType
            bIsInList = False
            ' DayTypeCount mirrors AllTBDDayTypes.Count, so the scan is skipped only while the
            ' list is still empty.
            If DayTypeCount > 0 Then
                For Each TestDayType In AllTBDDayTypes
                    If TestDayType Is DayTypeMatch Then
                        bIsInList = True
                        Exit For
                    End If
                Next TestDayType
            End If
            If Not bIsInList Then
                AllTBDDayTypes.Add(DayTypeMatch)
                DayTypeCount += 1
            End If
        Next iDayIndex

        'Set up the ICs and read the dummy zones from the TBD file
        DummyICs = New Collection(Of clsEXPDummyIC)
        DummyZones = New Collection(Of clsEXPDummyZone)


        'Get the ICs
        iIndex = 0
        ' ICs are fetched by increasing index until GetIC returns Nothing, so the loop sees only
        ' ICs with contiguous indices from 0.
        Do While PM.TBD.Building.GetIC(iIndex) IsNot Nothing

            Dim InternalConditiontTBD As TBD.InternalCondition
            Dim NewDummyIC As clsEXPDummyIC

            InternalConditiontTBD = PM.TBD.Building.GetIC(iIndex)
            NewDummyIC = New clsEXPDummyIC(InternalConditiontTBD.name)

            iNumDayTypes = 0
            ' The IC's day types are collected with the same scan-until-Nothing pattern.
            Do While InternalConditiontTBD.GetDayType(iNumDayTypes) IsNot Nothing
                NewDummyIC.DayTypes.Add(InternalConditiontTBD.GetDayType(iNumDayTypes))
                iNumDayTypes += 1
            Loop
            DummyICs.Add(NewDummyIC)

            iIndex += 1

        Loop

        'Read the zones
        iIndex = 0
        Do While PM.TBD.Building.GetZone(iIndex) IsNot Nothing

            Dim ZoneTBD As TBD.zone
            Dim NewDummyZone As clsEXPDummyZone
            ZoneTBD = PM.TBD.Building.GetZone(iIndex)
            ' iIndex is stored as the zone's index so that ReadAllGains can fetch the same zone
            ' again with GetZone(ZoneList.ZoneIndex(0)).
            NewDummyZone = New clsEXPDummyZone(ZoneTBD, iIndex)

            'Get the zone ICs
            iNumResidualICs = 0
            Do While ZoneTBD.GetIC(iNumResidualICs) IsNot Nothing

                Dim InternalConditiontTBD As TBD.InternalCondition
                Dim IntCondFoundAlready As Boolean = False
                InternalConditiontTBD = ZoneTBD.GetIC(iNumResidualICs)

                ' The match is by name, and the shared building-level wrapper is added, not a new
                ' one. This sharing lets CreateZoneLists test membership with Contains on object
                ' references.
                For Each ExistingInternalCondition As clsEXPDummyIC In DummyICs
                    If InternalConditiontTBD.name = ExistingInternalCondition.Name Then
                        NewDummyZone.DummyICs.Add(ExistingInternalCondition)
                        IntCondFoundAlready = True
                        Exit For
                    End If
                Next

                If Not IntCondFoundAlready Then
                    ' Error 5023 is raised when a zone uses an IC whose name is not among the
                    ' building's ICs.
                    ErrorOhHeckExport(PM, "5023")
                End If

                iNumResidualICs += 1

            Loop

            DummyZones.Add(NewDummyZone)

            iIndex += 1

        Loop

        'Group the zones into zone lists by their internal conditions
        CreateZoneLists(PM, DummyZones, DummyICs)

        'Start reading the Gains
        ProgStageValue(PM, 40)
        ' Each later reading pass advances the stage from 40 to 90 and shows its label before it
        ' starts. DoEvents keeps the window responsive during the long reads.
        ProgStatusText2(PM, FmtStr("FMT_ReadingICData", FmtStr("LBL_Thermostats")))
        ProgRefresh(PM)
        Application.DoEvents()

        ' Thermostats and humidistats are read before any gains, and every pass receives the same
        ' list of distinct day types.
        ReadAllThermostats(PM, AllTBDDayTypes)

        ProgStageValue(PM, 50)
        ProgStatusText2(PM, FmtStr("FMT_ReadingICData", FmtStr("LBL_Humidistats")))
        ProgRefresh(PM)
        Application.DoEvents()

        ReadAllHumidistats(PM, AllTBDDayTypes)

        ProgStageValue(PM, 60)
        ProgStatusText2(PM, FmtStr("FMT_ReadingICData", FmtStr("LBL_Infiltration")))
        ProgRefresh(PM)
        Application.DoEvents()

        ReadAllGains(PM, AllTBDDayTypes, IDFGainEnum.Infiltration)

        ProgStageValue(PM, 70)
        ProgStatusText2(PM, FmtStr("FMT_ReadingICData", FmtStr("LBL_Lighting")))
        ProgRefresh(PM)
        Application.DoEvents()

        ReadAllGains(PM, AllTBDDayTypes, IDFGainEnum.Lighting)

        ProgStageValue(PM, 80)
        ProgStatusText2(PM, FmtStr("FMT_ReadingICData", FmtStr("LBL_Equipment")))
        ProgRefresh(PM)
        Application.DoEvents()

        ' Sensible and latent equipment share the Equipment stage (80) but make separate IDF
        ' equipment objects.
        ReadAllGains(PM, AllTBDDayTypes, IDFGainEnum.EquipmentSensible)
        Application.DoEvents()

        ReadAllGains(PM, AllTBDDayTypes, IDFGainEnum.EquipmentLatent)


        ProgStageValue(PM, 90)
        ProgStatusText2(PM, FmtStr("FMT_ReadingICData", FmtStr("LBL_Occupancy")))
        ProgRefresh(PM)
        Application.DoEvents()

        ReadAllGains(PM, AllTBDDayTypes, IDFGainEnum.Occupancy)
    End Sub

    ''' <summary>
    ''' Groups zones by a key made of IC names joined with "_", taken in the order of DummyICs, not
    ''' the zone's own order. For example, a zone with ICs Store and Office, where the building
    ''' lists Office first, gets the key "Office_Store_".
    ''' </summary>
    Public Sub CreateZoneLists(ByVal PM As clsProjectManager, ByVal DummyZones As Collection(Of clsEXPDummyZone), ByVal DummyICs As Collection(Of clsEXPDummyIC))
        Dim ZoneList As clsIDFZoneList
        Dim ListFound As Boolean
        Dim ListName As String

        'For each dummy zone
        For Each Zone As clsEXPDummyZone In DummyZones

            ' Only zones whose fixedConvectionCoefficient is not -1 are placed in a list. Other
            ' zones get no zone list, so ReadAllGains never visits them.
            If Zone.Zone.fixedConvectionCoefficient <> -1 Then  'specified convective coefficients on interior mass surfaces... obviously not controlled by HVAC.
                ListName = ""
                'check for each IC
                For Each Internalcondition As clsEXPDummyIC In DummyICs
                    If Zone.DummyICs.Contains(Internalcondition) Then
                        ListName = ListName & Internalcondition.Name & "_"
                    End If
                Next

                ' Same zone list name means same ICs.  So any zone with no ICs will be lumped together.
                'Look to see if a suitable ZoneList has been created
                ListFound = False
                ' This is a linear search over the existing lists, matching on Details, which
                ' holds the raw key.
                For Ind As Long = 0 To PM.IDF.ZoneLists.Count - 1
                    ZoneList = PM.IDF.ZoneLists.Item(Ind)

                    If ZoneList.Details = ListName Then
                        ListFound = True
                        ' The zone name goes through HandlePunc, but the TBD index is kept as is,
                        ' because ReadAllGains uses it to look the zone up again.
                        ZoneList.ZoneNames.Add(HandlePunc(Zone.Name))
                        ZoneList.ZoneIndex.Add(Zone.ZoneIndex)
                        Exit For
                    End If

                Next
                If ListFound = False Then
                    'Create a new ZoneList and add it to the collection
                    ZoneList = New clsIDFZoneList
                    ' The list name is the prefix plus the key. A zone with no ICs has key "", so
                    ' all such zones share the list "ZL UNCHANGED ".
                    ZoneList.Name = "ZL UNCHANGED " & ListName
                    ZoneList.ZoneNames.Add(HandlePunc(Zone.Name))
                    ZoneList.ZoneIndex.Add(Zone.ZoneIndex)
                    ZoneList.Details = ListName
                    PM.IDF.ZoneLists.Add(ZoneList)
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' For one gain type, processes every zone list through its first zone only, then chooses the
    ''' single-IC or multiple-IC writer.
    ''' </summary>
    Public Sub ReadAllGains(ByVal PM As clsProjectManager, ByVal DayTypes As List(Of TBD.dayType), ByVal myProfType As IDFGainEnum)

        Dim bldg As TBD.Building = PM.TBD.Building

        Dim ZoneListIndex As Long
        Dim ICSetCount As Long
        Dim ICIndices As List(Of Integer) = New List(Of Integer)
        Dim ICDayTypes As List(Of TBD.dayType) = New List(Of TBD.dayType)
        Dim ZoneListCounter As Integer = 0

        For Each ZoneList As clsIDFZoneList In PM.IDF.ZoneLists

            ZoneListCounter = ZoneListCounter + 1

            ' ZoneIndex(0) always exists for lists made by CreateZoneLists, since each list is
            ' created holding one zone.
            Dim zoneTbd As TBD.zone = bldg.GetZone(ZoneList.ZoneIndex(0))

            ZoneListIndex = 0

            'Initialization
            ICIndices.Clear()
            ICDayTypes.Clear()

            ICSetCount = 0

            'We only have detailed gains for FB in TBD.
            If zoneTbd.fixedConvectionCoefficient <> -1 Then

                ' Read the Ics once since the Ics in the first zone which is tbd zone, will be the same with other zones
                ' As the ZoneIndex is based on the TBD bldg.
                Do While zoneTbd.GetIC(ZoneListIndex) IsNot Nothing : ZoneListIndex = ZoneListIndex + 1 : Loop

                ' For each Day Type.
                For Each DayType As TBD.dayType In DayTypes
                    ' Each day type adds at most one entry: the lowest-index IC active on it. A
                    ' day type no IC covers adds nothing, so ICIndices can be shorter than
                    ' DayTypes; ICDayTypes holds the day types found, in line with ICIndices.
                    For IntCondIndex As Long = 0 To ZoneListIndex - 1
                        If ICIsOnDayType(zoneTbd.GetIC(IntCondIndex), DayType) Then
                            ICIndices.Add(IntCondIndex)
                            ICDayTypes.Add(DayType)
                            Exit For
                        End If
                    Next
                Next

                'ICIndices contains now the ics in the zone with specific daytype.
                If ICIndices IsNot Nothing Then

                    ' The branch depends on this count: zero skips the list, 1 takes the single-IC
                    ' path with the first entry of ICIndices, and anything larger passes both
                    ' parallel lists on.
                    ICSetCount = DiffNumsInIntList(ICIndices)

                    If ICSetCount <> 0 Then

                        If ICSetCount = 1 Then
                            'More ICs than one day types in a zone but same in gain
                            ReadSingleGain(PM, zoneTbd, zoneTbd.GetIC(ICIndices.Item(0)), myProfType)
                        Else
                            ReadMultipleGain(PM, zoneTbd, ICIndices, ICDayTypes, myProfType)
                        End If

                        ' Progress is the share of lists visited. For example, the 3rd of 4 lists
                        ' gives CInt(75.0) = 75. It updates only for lists that produced a gain.
                        ProgStepValue(PM, CInt(100.0 * (ZoneListCounter / PM.IDF.ZoneLists.Count)))
                        ProgRefresh(PM)
                        Application.DoEvents()
                    End If
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Writes one IDF gain object for a zone whose day types use different ICs. ICCodes(i) is the
    ''' IC index for DayTypes(i). It first decides between a file and a compact schedule, then
    ''' derives radiant fraction, sensible fraction and design-level name.
    ''' </summary>
    Public Sub ReadMultipleGain(ByVal PM As clsProjectManager, ByVal TBDFileZone As TBD.zone, ByVal ICCodes As List(Of Integer), ByVal DayTypes As List(Of TBD.dayType), ByVal myProfType As IDFGainEnum)

        Dim MyProfile As TBD.Profiles
        Dim bUseFileSched As Boolean = False
        Dim SchedName As String = ""
        Dim ActivitySchedName As String
        Dim ZoneGainValue As Single
        Dim RadiantFraction As Single = -1
        Dim ProfileValue As Single
        Dim ProfileInterimValue As Single
        Dim ZoneIC As TBD.InternalCondition
        Dim ICMaxPeoplePerArea As Single = 0
        Dim DesLvlCalcMethodName As String
        Dim SensibleHeatFraction As Single
        Dim iIndex As Integer

        ' E.g. Conditioned : awake From TBD, Occupany -> (occupant, sensible gain) and activity
        ' People Activity sched name from TBD name was not unique "awake"

        Select Case myProfType
            ' Each gain type gets a zone-specific schedule name and the TBD profile (tic*) that is
            ' checked for its type.
            Case IDFGainEnum.Infiltration
                SchedName = HandlePunc(TBDFileZone.name) & " Infiltration Schedule"
                MyProfile = TBD.Profiles.ticI
            Case IDFGainEnum.Lighting
                SchedName = HandlePunc(TBDFileZone.name) & " Lighting Schedule"
                MyProfile = TBD.Profiles.ticLG
            Case IDFGainEnum.EquipmentSensible
                SchedName = HandlePunc(TBDFileZone.name) & " Equip. Sens. Schedule"
                MyProfile = TBD.Profiles.ticESG
            Case IDFGainEnum.EquipmentLatent
                SchedName = HandlePunc(TBDFileZone.name) & " Equip. Lat. Schedule"
                MyProfile = TBD.Profiles.ticELG
            Case IDFGainEnum.Occupancy
                SchedName = HandlePunc(TBDFileZone.name) & " Occupancy Schedule"
                MyProfile = TBD.Profiles.ticOSG
            Case Else
                ' For any other gain type, MyProfile is left unset.
                ErrorOhHeckExport(PM, "5008")
        End Select

        'If a profile is present but the schedule is always off, send back an empty string.
        'If the zone has no internal gains, also send back an empty string.
        For iIndex = 0 To ICCodes.Count - 1

            ' ZoneIC is fetched by the zone-local IC index taken from ICCodes.
            ZoneIC = TBDFileZone.GetIC(ICCodes(iIndex))

            If myProfType = IDFGainEnum.Occupancy Then
                ZoneGainValue = ZoneIC.GetInternalGain().personGain
                ' ICMaxPeoplePerArea keeps the largest personGain across the zone's ICs. For
                ' example, 0.05 and 0.1 give 0.1.
                If ZoneGainValue > ICMaxPeoplePerArea Then ICMaxPeoplePerArea = ZoneGainValue
            End If

            ' Only yearly or schedule profiles force a file schedule. Non-occupancy gains stop at
            ' the first such IC, while occupancy keeps looping so that the person-gain maximum
            ' covers every IC.
            Select Case ZoneIC.GetInternalGain.GetProfile(MyProfile).type
                Case TBD.ProfileTypes.ticValueProfile
                Case TBD.ProfileTypes.ticHourlyProfile
                Case TBD.ProfileTypes.ticFunctionProfile
                Case TBD.ProfileTypes.ticNoProfile
                Case TBD.ProfileTypes.ticYearlyProfile, TBD.ProfileTypes.ticScheduleProfile
                    bUseFileSched = True
                    If myProfType <> IDFGainEnum.Occupancy Then Exit For
                Case Else
                    ErrorOhHeckExport(PM, "5008")
            End Select
        Next

        ' For lights and electric equipment and DHW and others
        ' try with activity
        If Not bUseFileSched Then
            If myProfType = IDFGainEnum.Occupancy Then
                For iIndex = 0 To ICCodes.Count - 1

                    ZoneIC = TBDFileZone.GetIC(ICCodes(iIndex))
                    ' For occupancy, the occupant latent profile (ticOLG) can also force a file
                    ' schedule.
                    Select Case ZoneIC.GetInternalGain.GetProfile(TBD.Profiles.ticOLG).type
                        Case TBD.ProfileTypes.ticValueProfile
                        Case TBD.ProfileTypes.ticHourlyProfile
                        Case TBD.ProfileTypes.ticFunctionProfile
                        Case TBD.ProfileTypes.ticNoProfile
                        Case TBD.ProfileTypes.ticYearlyProfile, TBD.ProfileTypes.ticScheduleProfile
                            bUseFileSched = True
                            Exit For
                        Case Else
                            ErrorOhHeckExport(PM, "5008")
                    End Select
                Next
            End If
        End If

        If bUseFileSched Then
            ' ReadMultipleGainFileSched sets ZoneGainValue through its ByRef parameter to the
            ' unscaled yearly peak, and that value becomes the design level used below.
            ReadMultipleGainFileSched(PM, TBDFileZone, ICCodes, DayTypes, SchedName, myProfType, ZoneGainValue)
        Else
            ReadMultipleGainCompact(PM, TBDFileZone, ICCodes, DayTypes, SchedName, myProfType, ZoneGainValue)
        End If

        ' DesLvlCalcMethodName stays empty unless some IC has a positive extreme value for the
        ' relevant profile.
        DesLvlCalcMethodName = ""
        If myProfType = IDFGainEnum.Occupancy Then
            If ZoneGainValue = 0 Then 'No people over the 365 days
                ' -1 marks an absent sensible fraction, and it later stops NOPCalculationMethod
                ' from being set.
                SensibleHeatFraction = -1
            Else
                For iIndex = 0 To ICCodes.Count - 1
                    ' The first IC with a positive occupant sensible extreme supplies the latent
                    ' extreme, the name and the occupant radiant proportion.
                    ProfileValue = TBDFileZone.GetIC(ICCodes(iIndex)).GetInternalGain().GetProfile(TBD.Profiles.ticOSG).GetExtremeValue(True)
                    If ProfileValue > 0 Then
                        ProfileInterimValue = TBDFileZone.GetIC(ICCodes(iIndex)).GetInternalGain().GetProfile(TBD.Profiles.ticOLG).GetExtremeValue(True)
                        DesLvlCalcMethodName = TBDFileZone.GetIC(ICCodes(iIndex)).name
                        RadiantFraction = TBDFileZone.GetIC(ICCodes(iIndex)).GetInternalGain().occupantRadProp
                        Exit For
                    End If
                Next
                ' This gives the sensible share of the occupant gain. For example, a sensible
                ' extreme of 75 and a latent extreme of 25 give 75 / 100 = 0.75.
                SensibleHeatFraction = ProfileValue / (ProfileValue + ProfileInterimValue)
            End If
        ElseIf myProfType = IDFGainEnum.Lighting Then
            If ZoneGainValue <> 0 Then
                For iIndex = 0 To ICCodes.Count - 1
                    ProfileValue = TBDFileZone.GetIC(ICCodes(iIndex)).GetInternalGain().GetProfile(TBD.Profiles.ticLG).GetExtremeValue(True)
                    If ProfileValue > 0 Then
                        DesLvlCalcMethodName = TBDFileZone.GetIC(ICCodes(iIndex)).name
                        RadiantFraction = TBDFileZone.GetIC(ICCodes(iIndex)).GetInternalGain().lightingRadProp
                        Exit For
                    End If
                Next
            End If
        ElseIf myProfType = IDFGainEnum.EquipmentSensible OrElse myProfType = IDFGainEnum.EquipmentLatent Then
            ' 0.1 is the radiant fraction kept when ZoneGainValue is not positive or no IC has a
            ' positive peak.
            RadiantFraction = 0.1
            If ZoneGainValue > 0 Then
                For iIndex = 0 To ICCodes.Count - 1
                    ' Both sensible and latent equipment pick their IC from the sensible equipment
                    ' profile (ticESG).
                    ProfileValue = TBDFileZone.GetIC(ICCodes(iIndex)).GetInternalGain().GetProfile(TBD.Profiles.ticESG).GetExtremeValue(True)
                    If ProfileValue > 0 Then
                        DesLvlCalcMethodName = TBDFileZone.GetIC(ICCodes(iIndex)).name
                        RadiantFraction = TBDFileZone.GetIC(ICCodes(iIndex)).GetInternalGain().equipmentRadProp
                        Exit For
                    End If
                Next
            End If
        End If

        Select Case myProfType
            Case IDFGainEnum.Infiltration
                ' Add the required number of infiltration objects to the collection
                Dim NewInfiltration As New clsIDFInfiltration
                NewInfiltration.Name = HandlePunc(TBDFileZone.name) & " Infiltration"
                NewInfiltration.ZoneName = HandlePunc(TBDFileZone.name)
                NewInfiltration.SchedName = SchedName
                ' The derived ZoneGainValue goes into AirChangesPerHour for infiltration, and into
                ' watts per area for lights and equipment below.
                NewInfiltration.AirChangesPerHour = ZoneGainValue
                PM.IDF.Infiltrations.Add(NewInfiltration)

            Case IDFGainEnum.Lighting
                Dim NewLights As New clsIDFLights
                NewLights.Name = HandlePunc(TBDFileZone.name) & " Lights"
                NewLights.ZoneName = HandlePunc(TBDFileZone.name)
                NewLights.SchedName = SchedName
                NewLights.WattsPerFloorArea = ZoneGainValue
                NewLights.FractionRadiant = RadiantFraction
                ' The design-level name is set only when there is a positive gain, matching the
                ' lookup above that runs only then.
                If ZoneGainValue > 0 Then NewLights.DesLvlCalcMethod = DesLvlCalcMethodName
                PM.IDF.Lights.Add(NewLights)

            Case IDFGainEnum.EquipmentSensible
                Dim NewEquipment As New clsIDFEquipment
                NewEquipment.Name = HandlePunc(TBDFileZone.name) & " Equipment Sensible"
                NewEquipment.ZoneName = HandlePunc(TBDFileZone.name)
                NewEquipment.SchedName = SchedName
                NewEquipment.WattsPerFloorArea = ZoneGainValue
                NewEquipment.FractionRadiant = RadiantFraction
                ' FractionLatent is 0 here and 1 in the latent case. Together with the " Equipment
                ' Sensible" and " Equipment Latent" names, this keeps the two objects for one zone
                ' apart.
                NewEquipment.FractionLatent = 0
                If ZoneGainValue > 0 Then NewEquipment.DesLvlCalcMethod = DesLvlCalcMethodName
                PM.IDF.Equipments.Add(NewEquipment)

            Case IDFGainEnum.EquipmentLatent
                Dim NewEquipment As New clsIDFEquipment
                NewEquipment.Name = HandlePunc(TBDFileZone.name) & " Equipment Latent"
                NewEquipment.ZoneName = HandlePunc(TBDFileZone.name)
                NewEquipment.SchedName = SchedName
                NewEquipment.WattsPerFloorArea = ZoneGainValue
                NewEquipment.FractionRadiant = RadiantFraction
                NewEquipment.FractionLatent = 1
                If ZoneGainValue > 0 Then NewEquipment.DesLvlCalcMethod = DesLvlCalcMethodName
                PM.IDF.Equipments.Add(NewEquipment)

            Case IDFGainEnum.Occupancy
                ' Add the required number of Occupancy objects to the collection
                Dim NewPeople As New clsIDFPeople

                NewPeople.Name = HandlePunc(TBDFileZone.name) & " People"
                NewPeople.ZoneName = HandlePunc(TBDFileZone.name)
                NewPeople.NOPSchedName = SchedName
                ' The name is built with the same "Activity " & value & " Schedule" text that
                ' CreateActivitySched uses, so this reference matches the schedule it creates.
                ActivitySchedName = "Activity " & ICMaxPeoplePerArea & " Schedule"
                CreateActivitySched(PM, ICMaxPeoplePerArea)
                NewPeople.ActLevelSchedName = ActivitySchedName
                NewPeople.FractionRadiant = RadiantFraction
                NewPeople.SensHeatFraction = SensibleHeatFraction
                If SensibleHeatFraction <> -1 Then NewPeople.NOPCalculationMethod = DesLvlCalcMethodName
                ' Special case when zone people is 0
                If ZoneGainValue = 0 Then
                    NewPeople.FloorAreaPerPerson = 0
                Else
                    ' For example, ICMaxPeoplePerArea 0.1 and ZoneGainValue 0.2 give 0.5. A zero
                    ' ZoneGainValue takes the branch above, which avoids dividing by zero.
                    NewPeople.FloorAreaPerPerson = ICMaxPeoplePerArea / ZoneGainValue
                End If
                PM.IDF.People.Add(NewPeople)
            Case Else
                ErrorOhHeckExport(PM, "5008")
        End Select

    End Sub

    ''' <summary>
    ''' Creates a single-value compact schedule holding Metabol for every hour of the year, added
    ''' only if no compact schedule with the same name exists yet. Zones with equal values therefore
    ''' share one schedule.
    ''' </summary>
    Public Sub CreateActivitySched(ByVal PM As clsProjectManager, ByVal Metabol As Single)
        Dim NewCompactSchedule As New clsEXPCompactSchedule
        Dim Entries As HourValPairList
        Dim Extant As Boolean

        ' E.g. Conditioned : awake becomes metabol specific
        NewCompactSchedule.Name = "Activity " & Metabol & " Schedule"
        NewCompactSchedule.SchedTypeLimits = "Any Number"
        ' Through 12/31 with the single pair 24:00 covers all days and all hours with one value.
        NewCompactSchedule.Through.Add("12/31")
        Entries = New HourValPairList
        Entries.Add("24:00", Metabol)
        NewCompactSchedule.HourInfo.Add(Entries)

        For Each entry As clsEXPCompactSchedule In PM.IDF.EXPCompactSchedules
            ' Extant starts False by default, and the loop only ever sets it to True.
            If entry.Name = NewCompactSchedule.Name Then Extant = True
        Next

        If Not Extant Then PM.IDF.EXPCompactSchedules.Add(NewCompactSchedule)

    End Sub

    ''' <summary>
    ''' File-schedule counterpart of ReadMultipleGainCompact: one annual (Schedule:File) schedule of
    ''' 8760 hours, each hour taken from the IC of that day's day type, scaled to fractions of the
    ''' yearly peak; the unscaled peak is handed back through maxVal.
    ''' </summary>
    Public Sub ReadMultipleGainFileSched(ByVal PM As clsProjectManager, ByVal TBDFileZone As TBD.zone, ByVal ICCodes As List(Of Integer), ByVal DayTypes As List(Of TBD.dayType), ByVal SchedName As String, ByVal myProfType As IDFGainEnum, ByRef maxVal As Single)
        ' The file-schedule path reads the if* profiles, which are separate from the tic* profiles
        ' ReadMultipleGain checks.
        Dim TBDFileProfType As TBD.Profiles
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

        ' docFlag is captured by the lambda and set to 1 if any hour reads a doc profile. It is
        ' copied to FlagExtra after the schedule is built.
        Dim docFlag As Integer = 0
        Dim IDFFileASched As clsIDFAnnualSchedule = BuildFileSchedule(PM, TBDFileZone, ICCodes, DayTypes, SchedName, "Fraction",
            Function(ic As TBD.InternalCondition, intDay As Integer, intHour As Integer) As Single
                Dim TBDFileProfile As TBD.profile = ic.GetInternalGain.GetProfile(TBDFileProfType)
                Dim sngValue As Single
                If TBDFileProfile.type = TBD.ProfileTypes.ifDocHourly OrElse TBDFileProfile.type = TBD.ProfileTypes.ifDocNone OrElse TBDFileProfile.type = TBD.ProfileTypes.ifDocSched Then
                    If myProfType <> IDFGainEnum.Lighting Then ErrorOhHeckExport(PM, "5009")
                    ' Doc schedules hold lighting levels, not factors of a maximum.
                    docFlag = 1
                    ' For a doc profile, an hour with a zero level yields 0. Every other hour
                    ' yields the target light level divided by 100 times the light efficiency,
                    ' which does not depend on the hour.
                    If ProfileHourValue(PM, TBDFileProfile, intDay, intHour, False) = 0 Then Return 0
                    Return CSng((GetTargetLightLevelFromFunc(PM, TBDFileProfile) / 100) * GetLightEffFromFunc(PM, TBDFileProfile, TBDFileZone))
                End If
                sngValue = ProfileHourValue(PM, TBDFileProfile, intDay, intHour, True)
                If myProfType = IDFGainEnum.Occupancy Then
                    ' For occupancy, the hour's value is the occupant profile plus the occupant
                    ' radiant-to-node profile, each multiplied by its own factor.
                    sngValue += ProfileHourValue(PM, ic.GetInternalGain.GetProfile(TBD.Profiles.ifOccupantRadToNode), intDay, intHour, True)
                End If
                Return sngValue
            End Function)
        IDFFileASched.FlagExtra = docFlag

        ' The peak is taken over all 8760 hours and returned through maxVal. For example, a peak
        ' of 12 scales an hour holding 3 to 0.25.
        maxVal = -9999
        For k As Integer = 0 To 8759
            If IDFFileASched.Item(k) > maxVal Then maxVal = IDFFileASched.Item(k)
        Next
        ' Scaled so the peak hour is 1; a zero peak leaves every hour at zero.
        For k As Integer = 0 To 8759
            IDFFileASched.Item(k) = If(maxVal = 0, 0, IDFFileASched.Item(k) / maxVal)
        Next
        PM.IDF.AnnualSchedules.Add(IDFFileASched)
    End Sub

    ''' <summary>
    ''' An annual schedule named SchedName whose 8760 hours come from valueOf(IC, day, hour) for the IC of
    ''' each day: ICCodes(i) is the IC for DayTypes(i), and a day whose type is not listed keeps the
    ''' previous day's IC (as the compact writers do).
    ''' </summary>
    Private Function BuildFileSchedule(PM As clsProjectManager, TBDFileZone As TBD.zone, ICCodes As List(Of Integer), DayTypes As List(Of TBD.dayType), SchedName As String, Limits As String, valueOf As Func(Of TBD.InternalCondition, Integer, Integer, Single)) As clsIDFAnnualSchedule
        ' The calendar's days 1 to 365 choose which IC applies on each day.
        Dim TBDFileSchedule As TBD.Calendar = PM.TBD.Building.GetCalendar
        Dim sched As New clsIDFAnnualSchedule
        sched.Name = SchedName
        sched.ScheduleTypeLimits = Limits
        sched.Identifiers.Add(0)
        sched.ASType = 3
        ' intICCode starts at 0, so days before the first listed day type use the IC at index 0.
        Dim intICCode As Integer = 0
        For intDay As Integer = 1 To 365
            ' ICCodes and DayTypes are parallel. For example, with DayTypes = [weekday, weekend]
            ' and ICCodes = [2, 0], a weekend day uses IC 0.
            Dim i As Integer = DayTypes.IndexOf(TBDFileSchedule.days(intDay).dayType)
            If i >= 0 Then intICCode = ICCodes.Item(i)
            Dim TBDFileCondition As TBD.InternalCondition = TBDFileZone.GetIC(intICCode)
            For intHour As Integer = 1 To 24
                ' Days and hours are 1-based but the items are 0-based. Day 1 hour 1 maps to 0,
                ' day 2 hour 1 to 24, and day 365 hour 24 to 8759.
                sched.Item((intDay - 1) * 24 + intHour - 1) = valueOf(TBDFileCondition, intDay, intHour)
            Next
        Next
        Return sched
    End Function

    ''' <summary>
    ''' One hour's value of a profile: the setback where its schedule is off, else its constant, hourly or
    ''' yearly value; times the factor when useFactor (setpoints take no factor).
    ''' </summary>
    Private Function ProfileHourValue(PM As clsProjectManager, TBDFileProfile As TBD.profile, intDay As Integer, intHour As Integer, useFactor As Boolean) As Single
        Dim sngValue As Single
        ' The profile's schedule is indexed by hour 1 to 24. A zero entry replaces the value with
        ' the setback for that hour on every day.
        If TBDFileProfile.schedule IsNot Nothing AndAlso TBDFileProfile.schedule.values(intHour) = 0 Then
            sngValue = TBDFileProfile.setbackValue
        Else
            Select Case TBDFileProfile.type
                Case TBD.ProfileTypes.ifNone, TBD.ProfileTypes.ticScheduleProfile, TBD.ProfileTypes.ifDocNone
                    sngValue = TBDFileProfile.value
                Case TBD.ProfileTypes.ifHourly, TBD.ProfileTypes.ifDocHourly
                    sngValue = TBDFileProfile.hourlyValues(intHour)
                Case TBD.ProfileTypes.ifAnnSched, TBD.ProfileTypes.ifDocSched
                    ' Annual profiles are indexed (day - 1) * 24 + hour, which runs from 1 to
                    ' 8760, one above the 0-based annual schedule slot.
                    sngValue = TBDFileProfile.hourlyValues((intDay - 1) * 24 + intHour)
                Case Else
                    ErrorOhHeck(PM, "5009")
            End Select
        End If
        ' When useFactor is set, the factor multiplies the setback value as well as the normal
        ' value.
        Return If(useFactor, sngValue * TBDFileProfile.factor, sngValue)
    End Function

End Module

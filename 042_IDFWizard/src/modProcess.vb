Module modProcess

    ''' <summary>
    ''' Runs every preparation stage over PM in dependency order and reports progress after each
    ''' one. Stages guarded by a PM.Options flag are skipped when the flag is off, but the
    ''' DisplayProcess call after them still runs, so the bar advances by the same amount whatever
    ''' options are set.
    ''' </summary>
    Public Sub ProcessImportedData(ByVal PM As clsProjectManager)
        ' Equals the number of DisplayProcess calls in this routine (43), so the main bar's count
        ' ends exactly at numProcs and the stage bar ends near 100. Adding or removing a stage
        ' means changing this count as well.
        Dim StepsToPerform As Long = 43
        Dim procsDone As Long = 0
        ' Each stage adds 100 / 43, about 2.33, to the stage bar, so after the 43rd call RunValue
        ' is 100 apart from Single rounding.
        Dim StepValue As Single = 100 / StepsToPerform
        Dim RunValue As Single = 0

        'Set up internal conditions
        If PM.Options.InternalConditions Then ProcessAnnualSchedule(PM)                 'This either works out its a file or does basic prep
        ' Progress advances even when the option above skipped ProcessAnnualSchedule. That stage
        ' runs first so that file schedules are loaded and compact week schedules have their day
        ' slots mapped before any other stage looks a schedule up or expands it.
        DisplayProcess(PM, procsDone, StepsToPerform, RunValue, StepValue)
        'Prep fundamental items
        ProcessConstruction(PM)
        ' The stage just before resolves construction layers, which ProcessSurface needs later
        ' when it copies each construction's stored name onto its surfaces.
        DisplayProcess(PM, procsDone, StepsToPerform, RunValue, StepValue)
        ' Zone lists and space lists are resolved to indices here, before the equipment, lights,
        ' people and infiltration stages copy list-level entries onto each member zone through
        ' ZoneIndex and SpaceIndex.
        ProcessZoneList(PM)
        DisplayProcess(PM, procsDone, StepsToPerform, RunValue, StepValue)
        ProcessSpaceList(PM)
        DisplayProcess(PM, procsDone, StepsToPerform, RunValue, StepValue)
        ' Space zone indices set here are read by the space-list branches of the equipment,
        ' lights, people and infiltration stages.
        ProcessSpaces(PM)
        DisplayProcess(PM, procsDone, StepsToPerform, RunValue, StepValue)

        'Prep individual (for obejct - other object or zone generally) lists
        'prep equipment
        If PM.Options.InternalConditions Then ProcessEquipment(PM)                              'Done
        DisplayProcess(PM, procsDone, StepsToPerform, RunValue, StepValue)
        If PM.Options.InternalConditions Then ProcessHumidistat(PM)                             'done
        DisplayProcess(PM, procsDone, StepsToPerform, RunValue, StepValue)
        If PM.Options.InternalConditions Then ProcessInfiltration(PM)                           'done
        DisplayProcess(PM, procsDone, StepsToPerform, RunValue, StepValue)
        If PM.Options.InternalMass Then ProcessInternalMass(PM)                                 'Done
        DisplayProcess(PM, procsDone, StepsToPerform, RunValue, StepValue)
        If PM.Options.InternalConditions Then ProcessLights(PM)                                 'Done
        DisplayProcess(PM, procsDone, StepsToPerform, RunValue, StepValue)
        ProcessMaterial(PM)                                                                     'Done
        DisplayProcess(PM, procsDone, StepsToPerform, RunValue, StepValue)
        ' Special days must have StartYearDay before FPHourlyValuesForSchedules tests each
        ' calendar day against them for holidays.
        ProcessSpecialDay(PM)
        DisplayProcess(PM, procsDone, StepsToPerform, RunValue, StepValue)
        If PM.Options.InternalConditions Then ProcessThermSetpoint(PM)                          'Done
        DisplayProcess(PM, procsDone, StepsToPerform, RunValue, StepValue)
        If PM.Options.InternalConditions Then ProcessThermZC(PM)
        DisplayProcess(PM, procsDone, StepsToPerform, RunValue, StepValue)
        ' Reads PM.IDF.SplitWeekdays, which ProcessAnnualSchedule sets, so it has to follow that
        ' stage.
        If PM.Options.InternalConditions Then ProcessWeekSchedOther(PM)
        DisplayProcess(PM, procsDone, StepsToPerform, RunValue, StepValue)
        ' Interval day schedules get their 24 hourly values here, before
        ' FPHourlyValuesForSchedules copies them into annual schedules.
        If PM.Options.InternalConditions Then ProcessDaySchedIntervals(PM)
        DisplayProcess(PM, procsDone, StepsToPerform, RunValue, StepValue)
        ' Expands every schedule to 8760 hours and sets MaxValue. ProcessPeople, next, reads the
        ' activity schedule's MaxValue to estimate a missing sensible fraction, so these two must
        ' stay in this order.
        If PM.Options.InternalConditions Then FPHourlyValuesForSchedules(PM)
        DisplayProcess(PM, procsDone, StepsToPerform, RunValue, StepValue)
        ' An existing comment further down notes that people must be processed before the
        ' zone-group stages that convert floor areas.
        If PM.Options.InternalConditions Then ProcessPeople(PM)
        DisplayProcess(PM, procsDone, StepsToPerform, RunValue, StepValue)
        ' Surfaces become zone-relative and measured here, and their floor areas are added to the
        ' zones. Fenestration, next, checks its heights against these parent surfaces and copies
        ' their orientation and inclination.
        ProcessSurface(PM)
        DisplayProcess(PM, procsDone, StepsToPerform, RunValue, StepValue)
        ProcessFenestrationSurface(PM)
        DisplayProcess(PM, procsDone, StepsToPerform, RunValue, StepValue)
        ' Splitting runs after windows are linked to their parents, since a surface that hosts a
        ' window is not split.
        ResolveMiscSurfaceIssues(PM)
        DisplayProcess(PM, procsDone, StepsToPerform, RunValue, StepValue)
        ' Runs after ProcessConstruction so that the merged gas layers that routine appends also
        ' get a convection coefficient.
        ProcessWindowGas(PM)
        DisplayProcess(PM, procsDone, StepsToPerform, RunValue, StepValue)
        'process people must come before converting into floor areas in zone group
        'Process zone level details
        ProcessZoneGroup(PM)
        DisplayProcess(PM, procsDone, StepsToPerform, RunValue, StepValue)
        ' Needs the ZoneListIndex that ProcessZoneGroup sets just above.
        FPZoneMultipliersFromGroups(PM)
        DisplayProcess(PM, procsDone, StepsToPerform, RunValue, StepValue)
        ' Reads the multipliers just combined from groups, so the description notes the final
        ' multiplicity.
        ProcessZone(PM)
        DisplayProcess(PM, procsDone, StepsToPerform, RunValue, StepValue)

        'Prepare batches
        FPSubtractWindowsFromSurfaceAreas(PM)                                   'Gets a defined zone variables, must be done after multipliers
        DisplayProcess(PM, procsDone, StepsToPerform, RunValue, StepValue)
        FPCalculateBuildingHeight(PM)
        DisplayProcess(PM, procsDone, StepsToPerform, RunValue, StepValue)
        ' Zone height ranges found here are used by FPCalculateMissingZoneVols when a zone has no
        ' positive ceiling height.
        FPCalculateZoneAltRanges(PM)
        DisplayProcess(PM, procsDone, StepsToPerform, RunValue, StepValue)
        ' Zone volumes must exist before FPCalculateInfiltrationACH divides by them.
        FPCalculateMissingZoneVols(PM)
        DisplayProcess(PM, procsDone, StepsToPerform, RunValue, StepValue)
        ' People densities are needed first because the watts/person methods for equipment and
        ' lights multiply by PeoplePerFloorArea.
        If PM.Options.InternalConditions Then FPCalculatePeoplePerFloorArea(PM)                 'done
        DisplayProcess(PM, procsDone, StepsToPerform, RunValue, StepValue)
        If PM.Options.InternalConditions Then FPCalculateThermostatZCScheds(PM)                    'Done
        DisplayProcess(PM, procsDone, StepsToPerform, RunValue, StepValue)
        If PM.Options.InternalConditions Then FPCalculateEquipPerFloorArea(PM)                  'done
        DisplayProcess(PM, procsDone, StepsToPerform, RunValue, StepValue)
        If PM.Options.InternalConditions Then FPCalculateLightsPerFloorArea(PM)
        DisplayProcess(PM, procsDone, StepsToPerform, RunValue, StepValue)
        ' Uses the WattsPerFloorArea values set by FPCalculateEquipPerFloorArea two stages
        ' earlier.
        If PM.Options.InternalConditions Then FPGenerateOverallEquipScheds(PM)                              'done
        DisplayProcess(PM, procsDone, StepsToPerform, RunValue, StepValue)
        If PM.Options.InternalConditions Then FPCalculateInfiltrationACH(PM)                    'Done
        DisplayProcess(PM, procsDone, StepsToPerform, RunValue, StepValue)
        ' Combines the ACH values computed in the previous stage.
        If PM.Options.InternalConditions Then FPGenerateOverallInfScheds(PM)
        DisplayProcess(PM, procsDone, StepsToPerform, RunValue, StepValue)
        If PM.Options.InternalConditions Then FPGenerateOverallOccScheds(PM)                        'done
        DisplayProcess(PM, procsDone, StepsToPerform, RunValue, StepValue)
        ' May redirect construction and frame indices to external or internal copies, so building
        ' elements are built afterwards from the final indices.
        If PM.Options.ThermalBridging Then FPResolveAdditionalHeatTransfer(PM)                  'done
        DisplayProcess(PM, procsDone, StepsToPerform, RunValue, StepValue)

        'Everything else
        PrepareBuildingElements(PM)
        DisplayProcess(PM, procsDone, StepsToPerform, RunValue, StepValue)
        ' Reads the zone schedule indices set by the FPGenerate stages and ProcessThermZC, so it
        ' must follow all of them.
        If PM.Options.InternalConditions Then PrepareInternalConditions(PM)
        DisplayProcess(PM, procsDone, StepsToPerform, RunValue, StepValue)
        ' Fills each zone's SurfaceIndex, which CalculateFacadeLengths walks next; it runs after
        ' splitting, so split-off triangles are included.
        SurfaceIndicesForZones(PM)
        DisplayProcess(PM, procsDone, StepsToPerform, RunValue, StepValue)
        CalculateFacadeLengths(PM)
        DisplayProcess(PM, procsDone, StepsToPerform, RunValue, StepValue)
        If PM.Options.SurfaceShadingEP Then ProcessSurfaceShadingData(PM)
        DisplayProcess(PM, procsDone, StepsToPerform, RunValue, StepValue)

    End Sub

    ''' <summary>
    ''' Adds StepVal to the stage bar, passes the count of finished stages to CalculateMainBarValue
    ''' for the main bar, refreshes the progress display, and lets Windows Forms process pending
    ''' messages. procsDone and RunVal are ByRef so the caller's counters carry over from one stage
    ''' to the next.
    ''' </summary>
    Public Sub DisplayProcess(ByVal PM As clsProjectManager, ByRef procsDone As Long, ByVal numProcs As Long, ByRef RunVal As Single, ByVal StepVal As Single)
        RunVal = RunVal + StepVal
        procsDone += 1
        ProgStageValue(PM, RunVal)
        ProgMainValue(PM, CalculateMainBarValue(2, 5, procsDone, numProcs, 0))
        ProgRefresh(PM)
        ' DoEvents lets the progress form repaint during this long synchronous run; without it the
        ' display would not update until the whole run had finished.
        System.Windows.Forms.Application.DoEvents()

    End Sub

    ''' <summary>
    ''' Expands each interval day schedule to 24 hourly values. Hours holds ascending interval end
    ''' hours and Values the matching values, and each hour takes the value of the first interval
    ''' whose end hour is greater than that hour.
    ''' </summary>
    Public Sub ProcessDaySchedIntervals(ByVal PM As clsProjectManager)
        'Fills each hour with the value of the interval that covers it
        For Each Dsc As clsIDFDayScheduleCompact In PM.IDF.DaySchedInterval
            ' compactInt only moves forward within a day, since hours are visited in order, so
            ' each interval is passed once.
            Dim compactInt As Long = 0
            Dim ihour As Long = 0
            Do
                ' Example: Hours 8, 18, 24 with Values 0, 1, 0 give hours 0 to 7 the value 0,
                ' hours 8 to 17 the value 1 and hours 18 to 23 the value 0. The last end hour has
                ' to be above 23 for this inner loop to stop inside the list.
                Do While ihour >= Dsc.Hours(compactInt)
                    compactInt += 1
                Loop
                ' The default indexer of Dsc holds the hourly result, separate from the Values
                ' list read here.
                Dsc(ihour) = Dsc.Values(compactInt)
                ihour += 1
            Loop Until ihour > 23
        Next

    End Sub

    ''' <summary>
    ''' Prepares each annual schedule according to its kind. A schedule with a file path has its
    ''' file located and loaded; a compact schedule (ASType 1) gets its end days as day numbers and
    ''' every day-type slot mapped to a day schedule; any other schedule gets its week schedule
    ''' names turned into indices and its end days into days of the year. Along the way
    ''' PM.IDF.SplitWeekdays is set when any compact day schedule names an individual weekday, which
    ''' later routines read.
    ''' </summary>
    Public Sub ProcessAnnualSchedule(ByVal PM As clsProjectManager)
        'This function performs basic tasks associated with the annual schedules prior to the start of the processing.
        Dim ASmax As Long = PM.IDF.AnnualSchedules.Count - 1 'index of final item on list
        Dim idxASThis As clsIDFAnnualSchedule 'the schedule under consideration
        Dim idxDS As Long 'index of the day schedule under consideration
        Dim TestFilePath As String 'used in checking for existence of alternate filepath
        Dim TestFilePath2 As String 'used in checking for existence of alternate filepath
        Dim Wmax As Long 'the number of day schedules on any given week schedule
        Dim stemp() As String 'temporary variable for capturing the information on the name line
        Dim roll As String 'the file path as written in the schedule
        Dim locFilePath As String 'the file path where the schedule file was located
        For idxAS = 0 To ASmax
            idxASThis = PM.IDF.AnnualSchedules(idxAS)
            'confirm that the names of schedules are not "Always on," if so, convert to "always on"
            If LCase(idxASThis.Name) = "alwayson" OrElse LCase(idxASThis.Name) = "always on" Then idxASThis.Name = "always on"
            ' A non-empty FilePath marks a schedule whose hourly values come from a file rather
            ' than from week schedules.
            If idxASThis.FilePath <> "" Then
                roll = idxASThis.FilePath
                ' If the user hasn't specified a path name to use with the schedules then it is a mistake for the user to have specified
                ' a file schedule, so give up and complain to the user.
                If roll = "missing" Then ErrorAndExit(PM, FmtStr("FMT_NoPathSpecifiedFileSched", idxASThis.Name), "0111")
                locFilePath = ""
                ' Second candidate: the file's bare name inside the folder that holds the IDF.
                ' Example: roll sub\s.csv with the IDF in folder D gives D\s.csv.
                TestFilePath = IO.Path.Combine(IO.Path.GetDirectoryName(PM.IDFPath), IO.Path.GetFileName(roll))
                ' Third candidate: the IDF folder and roll joined by plain concatenation
                ' (Path.Combine given one string returns it as is), which forms a usable path when
                ' roll begins with a path separator.
                TestFilePath2 = IO.Path.Combine(IO.Path.GetDirectoryName(PM.IDFPath) & roll)
                ' Candidates are tried in order: the path as written (absolute, or relative to the
                ' working directory), then the two IDF-folder forms; the first that Dir finds is
                ' used.
                If Dir(roll, FileAttribute.Normal) <> "" Then
                    locFilePath = roll
                ElseIf Dir(TestFilePath, FileAttribute.Normal) <> "" Then
                    locFilePath = TestFilePath
                ElseIf Dir(TestFilePath2, FileAttribute.Normal) <> "" Then
                    locFilePath = TestFilePath2
                Else
                    ' Reached when none of the three candidates exists.
                    ErrorAndExit(PM, FmtStr("FMT_CannotLocateFileUsedBySchedule", idxASThis.Name), "0112")
                End If

                ' the located path depends on where the program finally is able to locate the specified schedule file.
                ' every schedule which uses the original file path name is converted to the located path
                For locIDASsearch = idxAS To ASmax
                    ' Every schedule from this one onward that names the same written path gets
                    ' the located path, including this one; SchedValuesFromFile reads FilePath,
                    ' and later schedules then match the first candidate directly when the loop
                    ' reaches them.
                    If PM.IDF.AnnualSchedules(locIDASsearch).FilePath = roll Then
                        PM.IDF.AnnualSchedules(locIDASsearch).FilePath = locFilePath
                    End If
                Next

                ' Fills this schedule's 8760 values from the located file.
                SchedValuesFromFile(PM, idxASThis)
            ElseIf idxASThis.ASType = 1 Then
                For Each wsc As clsIDFWeekScheduleCompact In idxASThis.WScheds
                    ' End days become day numbers, which FPHourlyValuesForSchedules compares with
                    ' each calendar day to pick the week schedule in force.
                    wsc.EndDayNum = EndDayStringToNum(PM, wsc.EndDayString)
                    ' Wmax is the count of day schedules, used as the exclusive bound of the slot
                    ' searches below.
                    Wmax = wsc.DScheds.Count
                    ' flags records which of the ten slots (0 weekday, 1 to 5 Monday to Friday, 6
                    ' Saturday, 7 Sunday, 8 holiday, 9 all days) earlier tokens of this week
                    ' schedule have claimed. The array is created anew for each week schedule, so
                    ' claims do not carry over.
                    Dim flags(9) As Boolean
                    'At each daytype check to ensure that there is in the weekschedule an option for each daytype
                    For Each dsc As clsIDFDayScheduleCompact In wsc.DScheds
                        ' Hourly values of each day schedule are computed before its day types are
                        ' read.
                        Call dsc.CalculateHourlyValues()
                        ' DayTypesString holds space-separated tokens, each matched
                        ' case-insensitively below, so one day schedule can claim several slots.
                        stemp = Split(dsc.DayTypesString, " ")
                        For DTIndex = 0 To UBound(stemp)

                            Select Case LCase(stemp(DTIndex))
                                Case "weekdays", "weekday", "wkdays", "wkday"
                                    dsc.OnDayTypes(0) = True
                                    flags(0) = True
                                Case "mondays", "monday", "mons", "mon"
                                    dsc.OnDayTypes(1) = True
                                    flags(1) = True
                                    ' Naming any single weekday switches the whole model to
                                    ' separate Monday to Friday slots; the slot search below and
                                    ' the hourly expansion then skip the shared weekday slot 0.
                                    PM.IDF.SplitWeekdays = True
                                Case "tuesdays", "tuesday", "tues", "tue"
                                    dsc.OnDayTypes(2) = True
                                    flags(2) = True
                                    PM.IDF.SplitWeekdays = True
                                Case "wednesdays", "wednesday", "weds", "wed"
                                    dsc.OnDayTypes(3) = True
                                    flags(3) = True
                                    PM.IDF.SplitWeekdays = True
                                Case "thursdays", "thursday", "thus", "thu"
                                    dsc.OnDayTypes(4) = True
                                    flags(4) = True
                                    PM.IDF.SplitWeekdays = True
                                Case "fridays", "friday", "fris", "fri"
                                    dsc.OnDayTypes(5) = True
                                    flags(5) = True
                                    PM.IDF.SplitWeekdays = True
                                Case "saturdays", "saturday", "sats", "sat"
                                    dsc.OnDayTypes(6) = True
                                    flags(6) = True
                                Case "sundays", "sunday", "suns", "sun"
                                    dsc.OnDayTypes(7) = True
                                    flags(7) = True
                                Case "holidays", "holiday", "hols", "hol"
                                    dsc.OnDayTypes(8) = True
                                    flags(8) = True
                                ' Weekend claims Saturday and Sunday only; it does not act as a
                                ' remainder for days left unmatched.
                                Case "weekends", "weekend", "wkends", "wkend"
                                    dsc.OnDayTypes(6) = True
                                    dsc.OnDayTypes(7) = True
                                    flags(6) = True
                                    flags(7) = True
                                Case "alldays", "all"
                                    dsc.OnDayTypes(9) = True
                                    flags(9) = True
                                Case "allotherdays", "allothdays", "otherdays", "othdays", "allother", "alloth"
                                    ' All-other-days claims every slot 0 to 8 not yet claimed by
                                    ' earlier tokens or earlier day schedules, so it works as a
                                    ' remainder only when listed after them. Example: Weekdays
                                    ' then AllOtherDays gives the second day schedule slots 1 to
                                    ' 8, yet the search below still gives Monday to Friday to the
                                    ' first one, which is found first through its weekday flag.
                                    For dtype As Int16 = 0 To 8
                                        If flags(dtype) = False Then
                                            dsc.OnDayTypes(dtype) = True
                                            flags(dtype) = True
                                        End If
                                    Next
                            End Select
                            'Old option fills out summer design day and winterdesignday options
                            If Left(LCase(stemp(DTIndex)), 7) = "weekday" Then dsc.OnDayTypes(0) = True
                            ' This test and the one above match by a seven-letter prefix, so any
                            ' token beginning with weekday or holiday also claims slot 0 or 8;
                            ' unlike the Select cases, they do not set flags.
                            If Left(LCase(stemp(DTIndex)), 7) = "holiday" Then dsc.OnDayTypes(8) = True
                        Next
                    Next
                    Dim found As Boolean
                    ' For each of Monday (1) to holiday (8), the first day schedule in list order
                    ' wins if it carries that day or, for Monday to Friday, the weekday flag. List
                    ' order therefore settles any clash between a specific day and a weekday
                    ' entry. The shared weekday slot 0 is resolved too while SplitWeekdays is
                    ' unset, since FPHourlyValuesForSchedules then reads it for Monday to Friday.
                    For idxDOW = If(PM.IDF.SplitWeekdays, 1, 0) To 8
                        found = False
                        idxDS = 0
                        'looks first for week day types (Tue, Wed etc)
                        Do While idxDS < Wmax AndAlso Not (found)
                            If wsc.DScheds(idxDS).OnDayTypes(idxDOW) Then
                                ' The default indexer of wsc stores, for each day-type slot, the
                                ' position of the chosen day schedule in DScheds.
                                wsc(idxDOW) = idxDS
                                found = True
                            ElseIf idxDOW < 6 Then 'and if not found, looks for 'Weekday/Wkdays/Wkday'
                                If wsc.DScheds(idxDS).OnDayTypes(0) Then
                                    wsc(idxDOW) = idxDS
                                    found = True
                                End If
                            End If
                            idxDS = idxDS + 1
                        Loop

                        ' The "Weekend" option is not used as a catch all for the other days when it does not get a direct hit
                        idxDS = 0
                        ' The all-days slot 9 is consulted only when neither a direct day match
                        ' nor, for Monday to Friday, a weekday match was found. Example: a single
                        ' day schedule marked AllDays fills every slot with 0.
                        If Not (found) Then
                            Do While idxDS < Wmax AndAlso Not (found)
                                ' looks for an all days schedule
                                If wsc.DScheds(idxDS).OnDayTypes(9) Then
                                    wsc(idxDOW) = idxDS
                                    found = True
                                End If
                                idxDS = idxDS + 1
                            Loop
                        End If

                        ' A slot with no match at all stops processing with error 0001, so every
                        ' compact week schedule must cover each day type the loop asks for.
                        If Not (found) Then ErrorBadFile(PM, "0001")
                    Next
                Next 'next Ws
            Else
                'Additional processing required for week schedule "other"
                For wsc = 0 To idxASThis.WeekSchedNames.Count - 1
                    ' Week schedule names become indices into PM.IDF.WeekSchedOther, appended in
                    ' name order so WeekSchedIndices lines up with WSEndMonth and WSEndYDay.
                    idxASThis.WeekSchedIndices.Add(WeekSchedOtherNameToIndex(PM, idxASThis.WeekSchedNames(wsc)))
                    ' DaysBeforeMonthStart for the end month is added to the stored end day,
                    ' giving the running day number that FPHourlyValuesForSchedules compares with
                    ' calendar days 1 to 365.
                    idxASThis.WSEndYDay(wsc) += DaysBeforeMonthStart(PM, idxASThis.WSEndMonth(wsc))
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' Fills each annual schedule's 8760 hourly slots (365 days of 24 hours) and sets MaxValue and
    ''' AllValuesIdentical. File schedules are already filled and only scanned; ASType 4 schedules
    ''' are left as they are; the rest walk the year day by day, take the week schedule covering
    ''' that day, choose the holiday, weekday or specific-day entry, and copy its 24 values into
    ''' that day's part of the year.
    ''' </summary>
    Public Sub FPHourlyValuesForSchedules(ByVal PM As clsProjectManager)
        'Extracts representative values for each hour of the year from the annual schedules.

        Dim wsm As Long 'the maximum index of the week schedules of a specific annual schedule
        Dim SpecialDaysMax As Long 'Number of speical days entries.
        Dim idxSD As Long 'index used to address the various Special Day entries
        Dim idxH As Long 'hour index
        Dim idxB As Long 'day of the week counter
        Dim IsHoliday As Boolean 'generally set to false, set to true if the day is a holiday.
        Dim ASMinVal As Single
        Dim idxWS As Long
        Dim DS As clsIDFDayScheduleCompact = Nothing
        Dim DSO As clsIDFDayScheduleOther = Nothing
        Dim WSC As clsIDFWeekScheduleCompact
        Dim WS As clsIDFWeekScheduleOther
        Dim DayOK As Boolean

        ' SpecialDays must already carry StartYearDay from ProcessSpecialDay.
        SpecialDaysMax = PM.IDF.SpecialDays.Count
        'For each schedule extract repreasentative numbers for each hour (365*24 = 8760 entries).
        For Each idxas As clsIDFAnnualSchedule In PM.IDF.AnnualSchedules
            ' Set True for every schedule and cleared as soon as an hour differs; an ASType 4
            ' schedule keeps the True set here.
            idxas.AllValuesIdentical = True
            If LCase(idxas.Name) = "alwayson" OrElse LCase(idxas.Name) = "always on" Then idxas.Name = "always on"
            ' idxB counts days of the week from 1 to 7. Day 1 of the year gets 1, the slot that
            ' Monday uses in the compact day types, and ProcessSpecialDay's Mod 7 weekday test
            ' follows the same count.
            idxB = 0
            ' idxWS indexes the week schedule in force and only moves forward through the year.
            idxWS = 0
            wsm = idxas.WScheds.Count - 1
            'This process is pretty straight forward; a clash situation is resolved by the special days taking precedent
            If idxas.FilePath <> "" Then
                idxH = 0
                ' File values were loaded by SchedValuesFromFile, so only the peak and the
                ' all-identical flag are found here, against hour 0's value.
                idxas.MaxValue = idxas(0)
                idxH = 0
                Do
                    If idxas(idxH) <> idxas(0) Then idxas.AllValuesIdentical = False ' the first value that differs from the array first entry identifies it here as being false
                    If idxas(idxH) > idxas.MaxValue Then
                        idxas.MaxValue = idxas(idxH)
                    End If
                    idxH += 1
                Loop Until idxH = 8760
            ElseIf idxas.ASType = 4 Then
                'do nothing for indicies at this point...
            Else
                'Day hour cycles first
                For da = 1 To 365
                    ' idxB cycles 1 to 7: day 1 gives 1, day 7 gives 7, day 8 gives 1 again.
                    idxB += 1 'daycount
                    If idxB = 8 Then idxB = 1
                    'Check to see if the day is a holiday
                    'The only issue here is that sometimes the same holiday will apply to consecutive days
                    'on a weekly schedule
                    idxSD = 0
                    IsHoliday = False
                    Do While idxSD < SpecialDaysMax AndAlso Not (IsHoliday)
                        ' A special day with start s and Duration n covers days s to s + n - 1;
                        ' testing da - sdc against s for each sdc finds this. Example: start 100
                        ' with duration 3 marks days 100, 101 and 102 as holidays.
                        For sdc = 0 To PM.IDF.SpecialDays(idxSD).Duration - 1 'shows how many days
                            If PM.IDF.SpecialDays(idxSD).StartYearDay = da - sdc Then
                                ' Only the holiday type is handled; any other special day type
                                ' that covers this day stops with error 0059.
                                If LCase(PM.IDF.SpecialDays(idxSD).DayTypeName) = "holiday" Then
                                    IsHoliday = True
                                Else : ErrorAndExit(PM, FmtStr("FMT_UnsupportedSpecialDayType", PM.IDF.SpecialDays(idxSD).DayTypeName), "0059")
                                End If
                            End If
                        Next
                        idxSD = idxSD + 1
                    Loop

                    'Now calibrate the entries here.
                    '    Determine weather the date falls before or after the last endate of written
                    If idxas.ASType = 1 Then
                        ' When the day passes the current week schedule's end day, the next one is
                        ' taken; if that one has ended as well, or no next one exists, the week
                        ' schedules do not reach this day and error 0161 stops the run. Example:
                        ' end days 120 and 365 put days 1 to 120 on the first and day 121 onward
                        ' on the second.
                        If da > idxas.WScheds(idxWS).EndDayNum Then
                            If idxWS <> wsm Then idxWS = idxWS + 1
                            If da > idxas.WScheds(idxWS).EndDayNum Then
                                ErrorAndExit(PM, FmtStr("FMT_BadScheduleSetupDetected", idxas.Name), "0161")
                            End If
                        End If
                        WSC = idxas.WScheds(idxWS)
                        ' Holiday takes precedence over the day of the week; days 1 to 5 use the
                        ' shared weekday slot 0 unless weekdays are split, otherwise the slot
                        ' numbered idxB is used.
                        If IsHoliday Then
                            DS = WSC.DScheds(WSC(8)) 'Designates that the holiday schedule is in place
                        ElseIf idxB < 6 AndAlso Not (PM.IDF.SplitWeekdays) Then
                            DS = WSC.DScheds(WSC(0))
                        Else
                            DS = WSC.DScheds(WSC(idxB))
                        End If

                        idxH = 0
                        Do
                            ' Example: day 2, hour 5 goes to slot 24 * 1 + 5 = 29.
                            Dim idxO As Long = (24 * (da - 1)) + idxH 'need to offset back to the proper index for this day, each day has 24 hours.
                            idxas(idxO) = DS(idxH)
                            ' The year's first hour seeds ASMinVal and MaxValue; later hours are
                            ' compared with that first value, so any hour that differs from hour 0
                            ' clears AllValuesIdentical.
                            If idxO = 0 Then
                                ASMinVal = DS(idxH)
                                idxas.MaxValue = ASMinVal
                            ElseIf idxas.AllValuesIdentical Then
                                If ASMinVal <> DS(idxH) Then idxas.AllValuesIdentical = False
                            End If
                            If DS(idxH) > idxas.MaxValue Then idxas.MaxValue = DS(idxH)
                            idxH += 1
                        Loop Until idxH = 24 'basically that you have run through all 24 hours values
                    Else
                        'if the calendar day extends past the completion of the current schedule, move to the next schedule.
                        If da > idxas.WSEndYDay(idxWS) AndAlso idxWS <> wsm Then idxWS = idxWS + 1

                        ' For these week schedules the end-day check only moves to the next
                        ' schedule while one remains, so the last schedule keeps covering any
                        ' later days. WeekSchedIndices, filled by ProcessAnnualSchedule, maps the
                        ' position to PM.IDF.WeekSchedOther.
                        WS = PM.IDF.WeekSchedOther(idxas.WeekSchedIndices(idxWS))
                        If IsHoliday Then
                            ' UseDSInterval says per slot whether the week schedule's index points
                            ' into DaySchedInterval or DaySchedOther; the slot is chosen by the
                            ' same holiday and weekday rules as for compact schedules.
                            DayOK = WS.UseDSInterval(8)
                        ElseIf idxB < 6 AndAlso Not (PM.IDF.SplitWeekdays) Then
                            DayOK = WS.UseDSInterval(0)
                        Else
                            DayOK = WS.UseDSInterval(idxB)
                        End If

                        If DayOK Then
                            'Interval hour cycles
                            If IsHoliday Then
                                DS = PM.IDF.DaySchedInterval(WS(8))
                            ElseIf idxB < 6 AndAlso Not (PM.IDF.SplitWeekdays) Then
                                DS = PM.IDF.DaySchedInterval(WS(0))
                            Else
                                DS = PM.IDF.DaySchedInterval(WS(idxB))
                            End If
                            ' Same 24-hour copy with peak and identical-value tracking as for
                            ' compact schedules, here from an interval day schedule expanded by
                            ' ProcessDaySchedIntervals.
                            For da2 As Long = 0 To 23
                                Dim idxO As Long = (24 * (da - 1)) + da2 'need to offset back to the proper index for this day, each day has 24 hours.
                                idxas(idxO) = DS(da2)
                                If idxO = 0 Then
                                    ASMinVal = DS(da2)
                                    idxas.MaxValue = ASMinVal
                                ElseIf idxas.AllValuesIdentical Then
                                    If ASMinVal <> DS(da2) Then idxas.AllValuesIdentical = False
                                End If
                                If DS(da2) > idxas.MaxValue Then idxas.MaxValue = DS(da2)
                            Next
                        Else
                            'Explicit hourly values for "IsHoliday" or DayType
                            If IsHoliday Then
                                DSO = PM.IDF.DaySchedOther(WS(8))
                            ElseIf idxB < 6 AndAlso Not (PM.IDF.SplitWeekdays) Then
                                DSO = PM.IDF.DaySchedOther(WS(0))
                            Else
                                DSO = PM.IDF.DaySchedOther(WS(idxB))
                            End If
                            For da2 As Long = 0 To 23
                                Dim idxO As Long = (24 * (da - 1)) + da2 'need to offset back to the proper index for this day, each day has 24 hours.
                                idxas(idxO) = DSO(da2)
                                If idxO = 0 Then
                                    ASMinVal = DSO(da2)
                                    idxas.MaxValue = ASMinVal
                                ElseIf idxas.AllValuesIdentical Then
                                    If ASMinVal <> DSO(da2) Then idxas.AllValuesIdentical = False
                                End If
                                If DSO(da2) > idxas.MaxValue Then idxas.MaxValue = DSO(da2)
                            Next
                        End If
                    End If
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' Resolves each construction's layer names to indices. Opaque layers are looked up as
    ''' materials; the first name not found there turns the construction into glazing, which then
    ''' has blind layers removed and its layers resolved again, even positions as panes and odd
    ''' positions as gas gaps, merging two gaps left side by side. Any runtime error in the routine
    ''' ends at the handler, which reports 0132.
    ''' </summary>
    Public Sub ProcessConstruction(ByVal PM As clsProjectManager)
        'Need to grab relevant materials, deal with windows
        Dim idxM As Long
        Dim ProblemSwitch As Boolean
        ' On Error sends any runtime error in this routine to PC100.
        On Error GoTo PC100
        For Each t As clsIDFConstruction In PM.IDF.Constructions
            ProblemSwitch = False
            ' Material lookups happen only while IsGlass is False; once a layer turns the
            ' construction into glazing, the remaining iterations do nothing and the glazing
            ' branch below takes over.
            For idxM = 0 To t.MaterialName.Count - 1
                If t.IsGlass = False Then
                    t.MaterialIndex.Add(MaterialNameToIndex(PM, t.MaterialName(idxM)))
                    ' -1 means the name is not an opaque material. MaterialIndex is padded with -1
                    ' up to the layer count so its positions stay aligned with MaterialName, and
                    ' the construction is treated as glazing from here on.
                    If t.MaterialIndex(idxM) = -1 Then
                        'This actually identifies all glazings as being glazing, not sure how to address this.
                        While t.MaterialName.Count > t.MaterialIndex.Count
                            t.MaterialIndex.Add(-1)
                        End While
                        t.IsGlass = True
                    End If
                    ' A -789 result sets IsIRT and stops resolving further layers; IsIRT
                    ' constructions skip all the glazing work below.
                    If t.MaterialIndex(idxM) = -789 Then
                        'sets an interior masonry type surface as being unsupported.
                        t.IsIRT = True
                        Exit For
                    End If
                End If
            Next

            'Remove layers where the name is matched with blinds (but record as comment).
            If t.IsIRT = False Then
                If t.IsGlass Then
                    Dim idxm2 As Long = 0
                    ' mc is the live layer count; it shrinks with each removal so the Do loop
                    ' bound follows the list.
                    Dim mc As Integer = t.MaterialName.Count
                    Do Until idxm2 >= mc
                        For idxbn = 0 To PM.IDF.BlindNames.Count - 1
                            ' A layer whose name matches a blind is removed and idxm2 is stepped
                            ' back, so the layer that moves into this position is tested too.
                            ' Example: glass, gap, blind, gap, glass loses the blind at 2, leaving
                            ' glass, gap, gap, glass, and position 2 is checked again.
                            If t.MaterialName(idxm2) = PM.IDF.BlindNames(idxbn) Then
                                t.RemoveLayer(idxm2)
                                AddCommentToLogFile(PM, FmtStr("FMT_BlindNotSupportedRemovedFromGlazing", PM.IDF.BlindNames(idxbn), t.Name))
                                mc -= 1
                                idxm2 -= 1
                                ProblemSwitch = True
                                Exit For
                            End If
                        Next
                        idxm2 += 1
                    Loop
                    ' A single remaining layer may name a simple glazing system rather than a
                    ' pane; when PaneNameToIndex returns -4000 or -5000 and such a system exists,
                    ' the construction is flagged IsSimpleGlazing and its layer indices are not
                    ' rebuilt.
                    If t.MaterialName.Count = 1 Then
                        Dim itest As Integer = PaneNameToIndex(PM, t.MaterialName(0), ProblemSwitch, True)
                        If itest = -4000 OrElse itest = -5000 Then
                            If SimpleGlazingSystemExists(PM, t) Then
                                t.IsSimpleGlazing = True
                                Continue For
                            End If
                        End If
                    End If
                    ' MaterialIndex is rebuilt from empty so that its positions match MaterialName
                    ' after the removals above.
                    idxM = 0
                    t.MaterialIndex.Clear()
                    Do Until idxM >= mc
                        ' Layers alternate, with even positions (0, 2, 4) read as panes and odd
                        ' positions as gas gaps.
                        If idxM Mod 2 = 0 Then
                            t.MaterialIndex.Add(PaneNameToIndex(PM, t.MaterialName(idxM), ProblemSwitch, False))
                            ' -5000 at a pane position means the name is not a pane; it is looked
                            ' up as a gas and merged with the gap before it. Example: glass, gap
                            ' 0.012, gap 0.012, glass finds a gas at position 2, both gaps become
                            ' one 0.024 gap at position 1, and position 2 is then tried again with
                            ' the glass.
                            If t.MaterialIndex(idxM) = -5000 Then
                                t.MaterialIndex(idxM) = WindowGasNameToIndex(PM, t.MaterialName(idxM), ProblemSwitch)
                                'The two gas layers either side of the removed layer are combined into one gas layer
                                'whose thickness is the sum of the two.
                                Dim G1 = PM.IDF.WindowGases(t.MaterialIndex(idxM - 1))
                                Dim G2 = PM.IDF.WindowGases(t.MaterialIndex(idxM))
                                ' Gaps holding different gases are not merged, and error 0133
                                ' stops the run.
                                If G1.Gas <> G2.Gas Then
                                    ErrorAndExit(PM, FmtStr("FMT_NonMatchingGasesBlindShadeGlazing", t.Name), "0133")
                                Else
                                    AddCommentToLogFile(PM, FmtStr("FMT_NewGasLayerWasAddedOmittedBlind", t.Name))
                                End If
                                'Update the material index to point to the new material (gas layer), its name and delete the 
                                'material layer.
                                t.RemoveLayer(idxM)
                                ' The merged gap is appended to WindowGases and the earlier gap
                                ' position points at it through the list count taken before Add;
                                ' ProcessWindowGas gives it a convection coefficient later.
                                Dim g3 As New clsIDFWindowGas
                                g3.Gas = G1.Gas
                                g3.Thickness = G1.Thickness + G2.Thickness
                                g3.Name = FmtStr("FMT_GasLayerForName", idxM - 1, t.Name)
                                t.MaterialIndex(idxM - 1) = PM.IDF.WindowGases.Count
                                t.MaterialName(idxM - 1) = g3.Name
                                PM.IDF.WindowGases.Add(g3)
                                ' Stepping idxM back and shrinking mc re-examines the position
                                ' that the removed layer vacated.
                                idxM -= 1
                                mc -= 1
                            End If
                        Else
                            ' Odd positions are resolved as gases without any pane check.
                            t.MaterialIndex.Add(WindowGasNameToIndex(PM, t.MaterialName(idxM), ProblemSwitch))
                        End If
                        idxM += 1
                    Loop
                End If
            End If
        Next
        Exit Sub
' Reached only through the On Error handler; Exit Sub above keeps the normal path out of it.
PC100:  ErrorOhHeck(PM, "0132")

    End Sub

    ''' <summary>
    ''' True when the construction's first layer name equals the name of a simple glazing system;
    ''' the caller asks this only for glazing left with a single layer.
    ''' </summary>
    Public Function SimpleGlazingSystemExists(ByVal PM As clsProjectManager, ByVal glaz As clsIDFConstruction) As Boolean
        For Each idxSGS As clsIDFSimpleGlazingSystem In PM.IDF.SimpleGlazingSystems
            If idxSGS.Name = glaz.MaterialName(0) Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Resolves each equipment entry's schedule and zone. An entry whose ZoneName names a zone list
    ''' or space list is copied once per member, with the member's name appended to the copy's name
    ''' and the member's zone index set; the original is then parked with ZoneIndex -1, which the
    ''' per-area and combined-schedule stages never treat as a zone.
    ''' </summary>
    Public Sub ProcessEquipment(ByVal PM As clsProjectManager)
        Dim FoundSwitch As Boolean
        ' The For bound is read once, so copies appended inside the loop are not visited and not
        ' expanded a second time.
        For idxE As Long = 0 To PM.IDF.Equipments.Count - 1
            FoundSwitch = False
            With PM.IDF.Equipments(idxE)
                If LCase(.SchedName) = "alwayson" OrElse LCase(.SchedName) = "always on" Then .SchedName = "always on"
                .SchedIndex = AnnualSchedNameToIndex(PM, .SchedName)
                For Each z As clsIDFZoneList In PM.IDF.ZoneLists
                    ' Zone lists are searched before space lists, case-insensitively, and a name
                    ' found as a zone list is not tried as a space list.
                    If LCase(.ZoneName) = LCase(z.Name) Then
                        For idxz = 0 To z.ZoneNames.Count - 1
                            Dim OurEquip As New clsIDFEquipment
                            OurEquip = .Copy
                            OurEquip.Name &= " " & z.ZoneNames(idxz)
                            OurEquip.ZoneIndex = z.ZoneIndex(idxz)
                            PM.IDF.Equipments.Add(OurEquip)
                        Next
                        FoundSwitch = True
                        .ZoneIndex = -1
                        Exit For
                    End If
                Next

                If FoundSwitch = False Then
                    For Each sl As clsIDFSpaceList In PM.IDF.SpaceLists
                        If LCase(.ZoneName) = LCase(sl.Name) Then
                            For idxz = 0 To sl.SpaceNames.Count - 1
                                Dim OurEquip As New clsIDFEquipment
                                OurEquip = .Copy
                                OurEquip.Name &= " " & sl.SpaceNames(idxz)
                                ' Each space contributes its own copy with the zone index set by
                                ' ProcessSpaces, so two spaces in one zone give that zone two
                                ' entries.
                                OurEquip.ZoneIndex = PM.IDF.Spaces(sl.SpaceIndex(idxz)).ZoneIndex
                                PM.IDF.Equipments.Add(OurEquip)
                            Next
                            FoundSwitch = True
                            .ZoneIndex = -1
                            Exit For
                        End If
                    Next
                End If
                ' No list matched, so ZoneName is taken as the name of a single zone.
                If FoundSwitch = False Then .ZoneIndex = ZoneNameToIndex(PM, .ZoneName)
            End With
        Next
    End Sub

    ''' <summary>
    ''' Completes each window-type surface: links it to its parent surface, construction, boundary
    ''' partner and frame, moves its vertices to zone-relative coordinates, checks its height range
    ''' against the parent, measures orientation, inclination and pane area, turns it to face the
    ''' way its parent faces, and derives frame area and plan perimeters. Parent MinZ, MaxZ,
    ''' Orientation and Inclination are read here, so ProcessSurface has to run first.
    ''' </summary>
    Public Sub ProcessFenestrationSurface(ByVal PM As clsProjectManager)
        Dim myFS As clsIDFFenestrationSurface
        Dim myZone As clsIDFZone
        Dim myBaseS As clsIDFSurface
        Dim distMin As Single
        Dim distMax As Single
        Dim distTemp As Single
        Dim FrWidthh As Single

        Dim PolyReturnArray(2) As Single

        For Each myFS In PM.IDF.FenestrationSurfaces
            ' Clockwise input is reversed so that vertex order matches the counter-clockwise order
            ' ProcessSurface also uses for opaque surfaces.
            If PM.IDF.VertexEntryCW Then ReverseVertices(myFS.FrVH) 'If CW then reverse, leads to pointing south default
            myFS.BuildingSurfaceIndex = SurfaceNameToIndex(PM, myFS.BuildingSurfaceName, True)
            myBaseS = myFS.ParentSurface(PM)
            myFS.ConstructionIndex = ConstructionNameToIndex(PM, myFS.ConstructionName, False)

            ' A named partner is resolved to a window index unless the parent's boundary condition
            ' is 1; with no partner, a parent whose condition is 4 stops the run with error 0153.
            If myFS.OBoundCondObjName <> "" Then
                If myBaseS.OBoundaryCondition <> 1 Then
                    myFS.OBoundCondObjIndex = FenestrationSurfaceNameToIndex(PM, myFS.OBoundCondObjName, True)
                End If
            Else
                If myBaseS.OBoundaryCondition = 4 Then
                    ErrorAndExit(PM, FmtStr("FMT_InternalFenestrationSurfaceNoOBCON", myFS.Name, myBaseS.Name), "0153")
                End If
            End If

            If myFS.FrameAndDividerName <> "" Then
                myFS.FrameAndDividerIndex = FrameNameToIndex(PM, myFS.FrameAndDividerName)
            End If

            'Correct coordinates for keyword windows, which are given relative to the base surface
            If myFS.KeywordWindow Then
                ' Keyword windows give heights relative to the base surface, so its MinZ is added
                ' (with absolute coordinates also its zone's Z origin, which is taken off below).
                ' Only four vertices are shifted.
                For i As Integer = 0 To 3
                    ' Example: with relative coordinates, a keyword window at height 1.0 on a
                    ' parent surface whose MinZ is 0.5 ends at 1.5.
                    myFS.FrVH(i, 2) += myBaseS.MinZ + If(PM.IDF.CoordsRelative, 0, myBaseS.ParentZone(PM).ZOrigin)
                Next
            End If

            'revise coordinates, record maximum or minimum Z values
            myZone = myFS.ParentZone(PM)
            ' distMin starts from the first vertex's height in zone-relative terms, the same terms
            ' the loop produces, so the minimum and maximum are taken over comparable values.
            distMin = If(PM.IDF.CoordsRelative, myFS.FrVH(0, 2), myFS.FrVH(0, 2) - myZone.ZOrigin)
            distMax = distMin
            For idxV = 0 To myFS.noVertices - 1
                'Make coordinate revisions if the model is not allowed to have relative coordinates
                If Not PM.IDF.CoordsRelative Then
                    myFS.FrVH(idxV, 0) -= myZone.XOrigin
                    myFS.FrVH(idxV, 1) -= myZone.YOrigin
                    myFS.FrVH(idxV, 2) -= myZone.ZOrigin
                End If
                'Look for maximum and minimum values 
                distTemp = myFS.FrVH(idxV, 2)
                If distTemp < distMin Then distMin = distTemp
                If distTemp > distMax Then distMax = distTemp
            Next
            myFS.MinZ = distMin
            myFS.MaxZ = distMax

            'Validate heights and reconcile 
            If myFS.MinZ < myBaseS.MinZ AndAlso Not (IsWithin(0.1, myFS.MinZ, myBaseS.MinZ)) Then
                ' A window may sit up to 0.1 below its parent's MinZ (and, in the next test, up to
                ' 0.1 above MaxZ) before error 0129 stops the run, so small overshoots from
                ' rounding are accepted.
                ErrorAndExit(PM, FmtStr("FMT_FenSurfExtendsOutsideParentSurf", myFS.Name, myBaseS.Name), "0129")
            End If
            If myFS.MaxZ > myBaseS.MaxZ AndAlso Not (IsWithin(0.1, myFS.MaxZ, myBaseS.MaxZ)) Then
                ErrorAndExit(PM, FmtStr("FMT_FenSurfExtendsOutsideParentSurf", myFS.Name, myBaseS.Name), "0129")
            End If
            ' A window with no height span has values within 1e-10 of zero snapped to exactly 0
            ' and otherwise MaxZ set equal to MinZ, so later exact comparisons see clean values.
            If myFS.MaxZ - myFS.MinZ < 0.0000000001 Then
                If myFS.MinZ > 0 AndAlso myFS.MinZ < 0.0000000001 Then
                    myFS.MaxZ = 0
                    myFS.MinZ = 0
                ElseIf myFS.MinZ < 0 AndAlso myFS.MinZ > -0.0000000001 Then
                    myFS.MaxZ = 0
                    myFS.MinZ = 0
                Else
                    myFS.MaxZ = myFS.MinZ
                End If
            End If
            ' Frame vertices are built only for four-sided windows; other shapes lose their frame
            ' link with a log note, so their FrameArea becomes 0 below.
            If myFS.FrameAndDividerName <> "" Then
                If myFS.noVertices < 4 Then
                    AddCommentToLogFile(PM, FmtStr("STR_CouldNotAnalyseWindowFewer4"))
                    myFS.FrameAndDividerName = ""
                ElseIf myFS.noVertices > 4 Then
                    AddCommentToLogFile(PM, FmtStr("STR_CouldNotAnalyseWindowMore4"))
                    myFS.FrameAndDividerName = ""
                End If
            End If

            'Set pane coordinates equal to frame and divider coordinates (assume they have shared coordinates)
            For idxV = 0 To myFS.noVertices - 1
                ' Pane vertices start as a copy of the frame vertices; CalculateFrameVertices is
                ' given the window afterwards and the area of FrVH less the pane area becomes
                ' FrameArea, so PaVH keeps the pane outline.
                myFS.PaVH(idxV, 0) = myFS.FrVH(idxV, 0)
                myFS.PaVH(idxV, 1) = myFS.FrVH(idxV, 1)
                myFS.PaVH(idxV, 2) = myFS.FrVH(idxV, 2)
            Next


            ' AnglesAndArea returns orientation, inclination and area in slots 0, 1 and 2.
            PolyReturnArray = AnglesAndArea(PM, myFS.FrVH, False)
            myFS.Orientation = PolyReturnArray(0)
            myFS.Inclination = PolyReturnArray(1)
            myFS.PaneArea = PolyReturnArray(2)

            ' A window whose inclination differs from its parent's by more than 5 degrees only
            ' produces a debug message; the parent's value replaces it below anyway.
            If Not IsWithin(5, myFS.Inclination, myBaseS.Inclination) Then
                DBGMSG(PM, "DEBUG: Window inclination doesn't match parent surface")
            End If
            ' A window facing opposite its parent (orientation within 5 degrees of the parent's
            ' plus or minus 180) has both vertex sets reversed so that it faces the same way.
            If IsWithin(5, myFS.Orientation, myBaseS.Orientation + 180) OrElse IsWithin(5, myFS.Orientation, myBaseS.Orientation - 180) Then
                ReverseVertices(myFS.PaVH)
                ReverseVertices(myFS.FrVH)
            End If
            ' Inclination is taken from the parent as well, so the reverse-side test below and the
            ' rooflight test in BETypeFromIDFFenSurface both use the parent's angle.
            myFS.Orientation = myBaseS.Orientation 'We are choosing to keep it the same as the parent surface to try and minimize error
            myFS.Inclination = myBaseS.Inclination


            'If the object has an obstruction condition record the fact that it is the reverse side of the window.
            If myFS.OBoundCondObjName <> "" Then
                ' For a partnered window, the one whose inclination is above 90 is the reverse
                ' side, and a window that is not the reverse side marks its partner as one.
                If myFS.Inclination > 90 Then myFS.IsTheReverseSide = True
                If myFS.IsTheReverseSide = False Then PM.IDF.FenestrationSurfaces(myFS.OBoundCondObjIndex).IsTheReverseSide = True
            End If

            'Calculate FrameArea
            'Revised to utilize frames and dividers
            If myFS.FrameAndDividerName = "" Then 'Same as ifno Frame and Divider name associated with the window
                myFS.FrameArea = 0
            Else : FrWidthh = PM.IDF.Frames(myFS.FrameAndDividerIndex).FrameWidth
                CalculateFrameVertices(PM, FrWidthh, myFS)
                ' The name is tested again after CalculateFrameVertices; when it is empty,
                ' FrameArea stays 0.
                If myFS.FrameAndDividerName = "" Then
                    myFS.FrameArea = 0
                Else
                    ' Frame area is the area inside the frame outline less the pane area. Example:
                    ' outline area 1.44 with pane area 1.0 gives 0.44.
                    myFS.FrameArea = GetArea(PM, myFS.FrVH, myFS.Orientation * (Math.PI / 180), False)
                    myFS.FrameArea -= myFS.PaneArea
                End If
            End If

            'Calculates planer areas
            PlanPerimeterFS(myFS)

        Next


    End Sub

    ''' <summary>
    ''' Same list expansion as ProcessEquipment, except that copies also take the member zone's name
    ''' and the original is parked with ZoneIndex -3000 rather than -1; FPCalculateInfiltrationACH
    ''' skips that value and FPGenerateOverallInfScheds never matches it to a zone.
    ''' </summary>
    Public Sub ProcessInfiltration(ByVal PM As clsProjectManager)
        Dim FoundSwitch As Boolean
        ' The bound is read once, so appended copies are not expanded again.
        For idxI As Long = 0 To PM.IDF.Infiltrations.Count - 1
            FoundSwitch = False
            With PM.IDF.Infiltrations(idxI)
                If LCase(.SchedName) = "alwayson" OrElse LCase(.SchedName) = "always on" Then .SchedName = "always on"
                .SchedIndex = AnnualSchedNameToIndex(PM, .SchedName)
                For Each z As clsIDFZoneList In PM.IDF.ZoneLists
                    If LCase(.ZoneName) = LCase(z.Name) Then
                        For idxz = 0 To z.ZoneNames.Count - 1
                            Dim OurInfiltration As New clsIDFInfiltration
                            OurInfiltration = .Copy
                            OurInfiltration.Name &= " " & z.ZoneNames(idxz)
                            ' Infiltration copies carry the member zone's name as well as its
                            ' index; for spaces the name comes from the space's zone.
                            OurInfiltration.ZoneName = z.ZoneNames(idxz)
                            OurInfiltration.ZoneIndex = z.ZoneIndex(idxz)
                            PM.IDF.Infiltrations.Add(OurInfiltration)
                        Next
                        FoundSwitch = True
                        .ZoneIndex = -3000
                        Exit For
                    End If
                Next

                If FoundSwitch = False Then
                    For Each sl As clsIDFSpaceList In PM.IDF.SpaceLists
                        If LCase(.ZoneName) = LCase(sl.Name) Then
                            Dim myspace As clsIDFSpace
                            For idxz = 0 To sl.SpaceNames.Count - 1
                                Dim OurInfiltration As New clsIDFInfiltration
                                OurInfiltration = .Copy
                                myspace = PM.IDF.Spaces(sl.SpaceIndex(idxz))
                                OurInfiltration.Name &= " " & sl.SpaceNames(idxz)
                                OurInfiltration.ZoneName = myspace.ZoneName
                                OurInfiltration.ZoneIndex = myspace.ZoneIndex
                                PM.IDF.Infiltrations.Add(OurInfiltration)
                            Next
                            FoundSwitch = True
                            .ZoneIndex = -3000
                            Exit For
                        End If
                    Next
                End If
                If FoundSwitch = False Then .ZoneIndex = ZoneNameToIndex(PM, .ZoneName)
            End With
        Next
    End Sub

    Public Sub ProcessInternalMass(ByVal PM As clsProjectManager)
        For Each im As clsIDFInternalMass In PM.IDF.InternalMasses
            im.ConstructionIndex = ConstructionNameToIndex(PM, im.ConstructionName, False)
            im.ZoneIndex = ZoneNameToIndex(PM, im.ZoneName)
        Next
    End Sub

    ''' <summary>
    ''' Same list expansion as ProcessEquipment, with each target zone's LightsIndex also pointed at
    ''' its lights entry. When several entries reach one zone, the last processed wins, so a zone
    ''' carries a single lights entry that PrepareInternalConditions reads.
    ''' </summary>
    Public Sub ProcessLights(ByVal PM As clsProjectManager)
        Dim FoundSwitch As Boolean = False
        For idxL As Long = 0 To PM.IDF.Lights.Count - 1
            FoundSwitch = False
            With PM.IDF.Lights(idxL)
                If LCase(.SchedName) = "alwayson" OrElse LCase(.SchedName) = "always on" Then .SchedName = "always on"
                .SchedIndex = AnnualSchedNameToIndex(PM, .SchedName)
                For Each z As clsIDFZoneList In PM.IDF.ZoneLists
                    If LCase(.ZoneName) = LCase(z.Name) Then
                        For idxz = 0 To z.ZoneNames.Count - 1
                            Dim OurLights As New clsIDFLights
                            OurLights = .Copy
                            OurLights.Name &= " " & z.ZoneNames(idxz)
                            OurLights.ZoneIndex = z.ZoneIndex(idxz)
                            ' LightsIndex takes the count before Add, which is the index the copy
                            ' receives.
                            PM.IDF.Zones(OurLights.ZoneIndex).LightsIndex = PM.IDF.Lights.Count
                            PM.IDF.Lights.Add(OurLights)
                        Next
                        FoundSwitch = True
                        .ZoneIndex = -1
                        Exit For
                    End If
                Next

                If FoundSwitch = False Then
                    For Each sl As clsIDFSpaceList In PM.IDF.SpaceLists
                        If LCase(.ZoneName) = LCase(sl.Name) Then
                            Dim myspace As clsIDFSpace
                            For idxz = 0 To sl.SpaceNames.Count - 1
                                Dim OurLights As New clsIDFLights
                                OurLights = .Copy
                                myspace = PM.IDF.Spaces(sl.SpaceIndex(idxz))
                                OurLights.Name &= " " & sl.SpaceNames(idxz)
                                OurLights.ZoneIndex = myspace.ZoneIndex
                                PM.IDF.Zones(OurLights.ZoneIndex).LightsIndex = PM.IDF.Lights.Count
                                PM.IDF.Lights.Add(OurLights)
                            Next
                            FoundSwitch = True
                            .ZoneIndex = -1
                            Exit For
                        End If
                    Next
                End If
                ' For a plain zone name the zone points at this original entry, idxL.
                If FoundSwitch = False Then .ZoneIndex = ZoneNameToIndex(PM, .ZoneName) : PM.IDF.Zones(.ZoneIndex).LightsIndex = idxL
            End With
        Next
    End Sub

    ''' <summary>
    ''' Fills absorptances held as -1 with fixed defaults, thermal 0.9, solar 0.7 and visible 1, and
    ''' records each assumption in the material description.
    ''' </summary>
    Public Sub ProcessMaterial(ByVal PM As clsProjectManager)
        Dim thisMaterial As clsIDFMaterial
        Dim tempComment As String
        For idxM As Long = 0 To PM.IDF.Materials.Count - 1
            thisMaterial = PM.IDF.Materials(idxM)
            If thisMaterial.ThermalAbs = -1 Then
                thisMaterial.ThermalAbs = 0.9
                tempComment = FmtStr("STR_Assumed0p9MissingEmissData")
                thisMaterial.OurDescription = LinkStrings(thisMaterial.OurDescription, tempComment)
            End If
            If thisMaterial.SolarAbs = -1 Then
                ' A solar absorptance of 0.7 matches the noted assumption of 0.3 reflectance, just
                ' as visible 1 below matches 0 reflectance.
                thisMaterial.SolarAbs = 0.7
                tempComment = FmtStr("STR_Assumed0p3MissingSolarRefData")
                thisMaterial.OurDescription = LinkStrings(thisMaterial.OurDescription, tempComment)
            End If
            If thisMaterial.VisibleAbs = -1 Then
                thisMaterial.VisibleAbs = 1
                tempComment = FmtStr("STR_Assumed0MissingVisReflData")
                thisMaterial.OurDescription = LinkStrings(thisMaterial.OurDescription, tempComment)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Resolves the number-of-people and activity schedules, estimates a missing sensible fraction
    ''' from the activity schedule's peak, and expands zone and space lists as ProcessEquipment
    ''' does, pointing each target zone's PeopleIndex at its entry. The peak comes from
    ''' FPHourlyValuesForSchedules, which must run first.
    ''' </summary>
    Public Sub ProcessPeople(ByVal PM As clsProjectManager)
        Dim myPeople As clsIDFPeople
        Dim FoundSwitch As Boolean
        ' The bound is read once, so appended copies are not visited; copies are made after the
        ' sensible fraction is set, so they carry it.
        For idxP = 0 To PM.IDF.People.Count - 1
            FoundSwitch = False
            myPeople = PM.IDF.People(idxP)
            myPeople.ActLevelSchedIndex = AnnualSchedNameToIndex(PM, myPeople.ActLevelSchedName)
            myPeople.NOPSchedIndex = AnnualSchedNameToIndex(PM, myPeople.NOPSchedName)
            Dim myAS As clsIDFAnnualSchedule
            ' -1 asks for the sensible fraction to be computed; a peak of 0 cannot be divided by
            ' in SensPartFromMetRate, so 1 is used instead. Example: a peak of 120 gives about
            ' 0.72.
            If myPeople.SensHeatFraction = -1 Then
                myAS = PM.IDF.AnnualSchedules(myPeople.ActLevelSchedIndex)
                If myAS.MaxValue = 0 Then
                    DBGMSG(PM, "Autocalculate occupant part sensible failed")
                    myPeople.SensHeatFraction = 1
                Else
                    myPeople.SensHeatFraction = SensPartFromMetRate(myAS.MaxValue)
                End If
            End If
            For idxZL = 0 To PM.IDF.ZoneLists.Count - 1
                If LCase(myPeople.ZoneName) = LCase(PM.IDF.ZoneLists(idxZL).Name) Then
                    Dim ZLTemp As clsIDFZoneList = PM.IDF.ZoneLists(idxZL)
                    For idxz = 0 To ZLTemp.ZoneNames.Count - 1
                        Dim OurPeople As New clsIDFPeople
                        OurPeople = myPeople.Copy
                        OurPeople.Name &= " " & ZLTemp.ZoneNames(idxz)
                        OurPeople.ZoneIndex = ZLTemp.ZoneIndex(idxz)
                        ' PeopleIndex takes the count before Add, the index the copy receives; a
                        ' zone reached by several entries keeps the last.
                        PM.IDF.Zones(OurPeople.ZoneIndex).PeopleIndex = PM.IDF.People.Count
                        PM.IDF.People.Add(OurPeople)
                    Next
                    FoundSwitch = True
                    myPeople.ZoneIndex = -1
                    Exit For
                End If
            Next

            If FoundSwitch = False Then
                For idxSpcLst = 0 To PM.IDF.SpaceLists.Count - 1
                    If LCase(myPeople.ZoneName) = LCase(PM.IDF.SpaceLists(idxSpcLst).Name) Then
                        Dim sl As clsIDFSpaceList = PM.IDF.SpaceLists(idxSpcLst)
                        For idxz = 0 To sl.SpaceNames.Count - 1
                            Dim OurPeople As New clsIDFPeople
                            OurPeople = myPeople.Copy
                            OurPeople.Name &= " " & sl.SpaceNames(idxz)
                            Dim OurSpace As clsIDFSpace = PM.IDF.Spaces(sl.SpaceIndex(idxz))
                            OurPeople.ZoneIndex = OurSpace.ZoneIndex
                            PM.IDF.Zones(OurPeople.ZoneIndex).PeopleIndex = PM.IDF.People.Count
                            PM.IDF.People.Add(OurPeople)
                        Next
                        FoundSwitch = True
                        myPeople.ZoneIndex = -1
                        Exit For
                    End If
                Next
            End If
            If FoundSwitch = False Then
                myPeople.ZoneIndex = ZoneNameToIndex(PM, myPeople.ZoneName)
                ' For a plain zone name the zone points at this original entry, idxP.
                PM.IDF.Zones(myPeople.ZoneIndex).PeopleIndex = idxP
            End If
        Next

    End Sub

    ''' <summary>
    ''' Converts each special day's start date to a day of the year (StartYearDay), which
    ''' FPHourlyValuesForSchedules compares with days 1 to 365. The form is chosen by token count:
    ''' one token is month/day, two tokens are a month name and a day number in either order, and
    ''' four tokens are ordinal, weekday, an unread filler and month, as in Last Mon in May.
    ''' </summary>
    Public Sub ProcessSpecialDay(ByVal PM As clsProjectManager)
        'Note at this stage we are essentially converting everything into the simple day of 
        'the year scheme adopted for these implementations.
        Dim mylsd As clsIDFSpecialDay

        '1st is the month/day dates, easy process
        '2nd is the specific days (Jan 1), still relatively easy process
        '3rd is the ordinal days (last Monday in May)
        Dim mystring() As String
        Dim mymonthstart As Long
        Dim weekdayCount As Long

        Dim myTwoPart As Boolean
        Dim mySlashDate As Boolean
        Dim lindex As Long

        Dim ss As String = ""
        Dim sd As String = ""
        Dim sw As String = ""

        For As_index As Long = 0 To PM.IDF.SpecialDays.Count - 1
            mylsd = PM.IDF.SpecialDays(As_index)
            mySlashDate = False
            ' The start date is split on single spaces, so the token count decides which form
            ' applies.
            mystring = Split(mylsd.StartDateString, " ")
            'split special days into categories, dates written as month/day, fixed days (like Jan 1st)
            'and ordinal days (like Last Mon in May).
            If UBound(mystring) = 0 Then
                ' A single token is taken as month/day and parsed further below.
                mySlashDate = True
            ElseIf UBound(mystring) = 1 Then
                ' With two tokens, whichever is numeric is the day of the month. Example: Jan 1
                ' and 1 Jan both give month Jan and day 1.
                If IsNumeric(mystring(1)) Then
                    ss = mystring(0) : mylsd.StartMonthDay = mystring(1) : myTwoPart = False
                Else
                    mylsd.StartMonthDay = mystring(0) : ss = mystring(1) : myTwoPart = False
                End If
            ElseIf UBound(mystring) = 3 Then 'Ordinal would read Last Mon in Apr
                ' With four tokens, the first is the ordinal, the second the weekday and the
                ' fourth the month; the third, such as in, is not read.
                ss = mystring(3) : sd = mystring(0) : sw = mystring(1) : myTwoPart = True
            Else
                ' Three tokens, or more than four, stop the run with error 0060.
                ErrorAndExit(PM, FmtStr("STR_UnableToAnalyseSpecialDays"), "0060")
            End If
            If mySlashDate Then
                ' The first part is the month and the second the day; both are strings converted
                ' implicitly. Example: 3/15 gives DaysBeforeMonthStart for month 3 plus 15.
                mystring = Split(mylsd.StartDateString, "/")
                'This only happens if defined by exact day req first entry is month, second is day
                mymonthstart = DaysBeforeMonthStart(PM, mystring(0)) + mystring(1)
            Else
                ' Month names and three-letter forms are matched case-insensitively; anything else
                ' stops with error 0061.
                Select Case LCase(ss)
                    Case "january", "jan" : mylsd.StartMonth = 1
                    Case "february", "feb" : mylsd.StartMonth = 2
                    Case "march", "mar" : mylsd.StartMonth = 3
                    Case "april", "apr" : mylsd.StartMonth = 4
                    Case "may" : mylsd.StartMonth = 5
                    Case "june", "jun" : mylsd.StartMonth = 6
                    Case "july", "jul" : mylsd.StartMonth = 7
                    Case "august", "aug" : mylsd.StartMonth = 8
                    Case "september", "sep" : mylsd.StartMonth = 9
                    Case "october", "oct" : mylsd.StartMonth = 10
                    Case "november", "nov" : mylsd.StartMonth = 11
                    Case "december", "dec" : mylsd.StartMonth = 12
                    Case Else : ErrorAndExit(PM, FmtStr("FMT_UnrecognisedMonthSpecialDay", ss), "0061")
                End Select
                If myTwoPart Then
                    Select Case LCase(sw)
                        Case "monday", "mon" : mylsd.StartWeekDay = 1
                        Case "tuesday", "tue" : mylsd.StartWeekDay = 2
                        Case "wednesday", "wed" : mylsd.StartWeekDay = 3
                        Case "thursday", "thu" : mylsd.StartWeekDay = 4
                        Case "friday", "fri" : mylsd.StartWeekDay = 5
                        Case "saturday", "sat" : mylsd.StartWeekDay = 6
                        Case "sunday", "sun" : mylsd.StartWeekDay = 7
                        Case Else : ErrorAndExit(PM, FmtStr("FMT_UnrecognisedWeekdaySpecialDay", ss), "0062")
                    End Select
                    ' Ordinals 1 to 4 count forward from the month's first day; last and final are
                    ' stored as 9, the value tested below for counting back from the month's end.
                    Select Case LCase(sd)
                        Case "first", "1st", "1" : mylsd.StartOrdinal = 1
                        Case "second", "2nd", "2" : mylsd.StartOrdinal = 2
                        Case "third", "3rd", "3" : mylsd.StartOrdinal = 3
                        Case "fourth", "4th", "4" : mylsd.StartOrdinal = 4
                        Case "last", "final" : mylsd.StartOrdinal = 9
                        Case Else : ErrorAndExit(PM, FmtStr("FMT_UnrecognisedOrdinalSpecialDay", ss), "0063")
                    End Select
                End If
                ' mymonthstart holds the days before the month, so adding a day of the month gives
                ' the day of the year.
                mymonthstart = DaysBeforeMonthStart(PM, mylsd.StartMonth)
                If myTwoPart Then
                    'This one requires us to find approriate day of the month
                    Select Case mylsd.StartMonth
                        ' Month lengths for the last-weekday search; February has 28 days, so no
                        ' leap year is considered.
                        Case 4, 6, 9, 11 'Thirty days have september, don't be afraid to remember
                            lindex = 30
                        Case 2
                            lindex = 28
                        Case Else
                            lindex = 31
                    End Select
                    ' Weekdays are tested by day of year Mod 7: remainders 1 to 6 match Monday to
                    ' Saturday and remainder 0 matches Sunday (7), the same count
                    ' FPHourlyValuesForSchedules uses with day 1 as Monday.
                    If mylsd.StartOrdinal = 9 Then 'This is the aforementioned... "Last" problem
                        ' Starts at the month's last day and steps back until the weekday matches.
                        ' Example: if DaysBeforeMonthStart gives 120 for May, the last day is 151
                        ' with 151 Mod 7 = 4 (Thursday), so the last Monday is 148 (Mod 7 = 1).
                        mymonthstart += lindex                                              'find last day of month
                        Do                                                                  'and check if it is the last day of the week
                            If mymonthstart Mod 7 = 0 AndAlso mylsd.StartWeekDay = 7 Then Exit Do
                            If mymonthstart Mod 7 = mylsd.StartWeekDay Then Exit Do
                            mymonthstart -= 1
                        Loop
                    Else                                                                    '2nd Monday (number two included).
                        ' Steps forward one day at a time from the month's first day, counting
                        ' matching weekdays until the requested ordinal is reached.
                        weekdayCount = 0
                        ' Example: with 120 days before the month, the search runs from day 121
                        ' (Mod 7 = 2); 127 is the first day with Mod 7 = 1, so the second Monday
                        ' is 134.
                        mymonthstart += 1
                        Do
                            If mymonthstart Mod 7 = 0 AndAlso mylsd.StartWeekDay = 7 Then
                                weekdayCount += 1
                                If weekdayCount = mylsd.StartOrdinal Then Exit Do
                            End If
                            If mymonthstart Mod 7 = mylsd.StartWeekDay Then
                                weekdayCount += 1
                                If weekdayCount = mylsd.StartOrdinal Then Exit Do
                            End If
                            mymonthstart += 1
                        Loop

                    End If
                Else
                    ' Fixed date: days before the month plus the day of the month.
                    mymonthstart += mylsd.StartMonthDay
                End If
            End If
            ' Every form ends here with StartYearDay set.
            mylsd.StartYearDay = mymonthstart
        Next
    End Sub

    ''' <summary>
    ''' Prepares each opaque surface: resolves zone and construction, moves vertices to
    ''' zone-relative coordinates, records its height range, measures orientation, inclination and
    ''' area, turns some horizontal surfaces over, adds floor areas and exposed areas to zones,
    ''' converts two generic boundary codes, and links partner surfaces to zones. A log note for
    ''' each generic code met is written once, after the loop.
    ''' </summary>
    Public Sub ProcessSurface(ByVal PM As clsProjectManager)
        Dim myS As clsIDFSurface
        Dim myBaseS As clsIDFSurface
        Dim myZone As clsIDFZone
        Dim distMin As Single
        Dim distMax As Single
        Dim distTemp As Single

        Dim PolyReturnArray(2) As Single

        Dim OtherSideCoeffMissing As Boolean = False
        Dim OtherSideConditionMissing As Boolean = False

        ' Angle tolerances in degrees for snapping orientation (0.001) and inclination (0.002) to
        ' exact values, so the exact tests below, such as Inclination = 90, succeed for nearly
        ' exact input.
        Dim Accuracy As Single = 0.001
        Dim WideAccuracy As Single = 0.002

        'make sure that all surface base materials exist.
        For idxS = 0 To PM.IDF.Surfaces.Count - 1
            myS = PM.IDF.Surfaces(idxS)
            'Need to ensure orientation is done in the right direction.
            If PM.IDF.VertexEntryCW Then ReverseVertices(myS.VH)
            myS.ParentZoneIndex = ZoneNameToIndex(PM, myS.ParentZoneName)
            myS.ConstructionIndex = ConstructionNameToIndex(PM, myS.ConstructionName, False)
            ' Apart from the -789 marker, the construction's stored name replaces the one given,
            ' so later name-based lookups in FPResolveAdditionalHeatTransfer and SplitLargeSurface
            ' use the list's exact text.
            If myS.ConstructionIndex <> -789 Then myS.ConstructionName = PM.IDF.Constructions(myS.ConstructionIndex).Name
            myZone = myS.ParentZone(PM)

            'revise coordinates if in create relative coordinates
            distMin = If(PM.IDF.CoordsRelative, myS.VH(0, 2), myS.VH(0, 2) - myZone.ZOrigin)
            distMax = distMin
            For idxV = 0 To myS.noVertices - 1
                'Make coordinate revisions if the model is not allowed to have relative coordinates
                If Not PM.IDF.CoordsRelative Then
                    myS.VH(idxV, 0) -= myZone.XOrigin
                    myS.VH(idxV, 1) -= myZone.YOrigin
                    myS.VH(idxV, 2) -= myZone.ZOrigin
                End If
                'Look for maximum and minimum values 
                distTemp = myS.VH(idxV, 2)
                If distTemp < distMin Then distMin = distTemp
                If distTemp > distMax Then distMax = distTemp
            Next
            myS.MinZ = distMin
            myS.MaxZ = distMax
            ' A surface with no height span has values within 1e-10 of zero snapped to exactly 0
            ' and otherwise MaxZ set to MinZ.
            If myS.MaxZ - myS.MinZ < 0.0000000001 Then
                If myS.MinZ > 0 AndAlso myS.MinZ < 0.0000000001 Then
                    myS.MaxZ = 0
                    myS.MinZ = 0
                ElseIf myS.MinZ < 0 AndAlso myS.MinZ > -0.0000000001 Then
                    myS.MaxZ = 0
                    myS.MinZ = 0
                Else
                    myS.MaxZ = myS.MinZ
                End If
            End If
            FlattenVH(myS.VH)
            PolyReturnArray = AnglesAndArea(PM, myS.VH, False)
            myS.Orientation = PolyReturnArray(0)
            myS.Inclination = PolyReturnArray(1)
            myS.SurfaceArea = PolyReturnArray(2)

            'Coercion from nearly 0, 90 or 180 degrees to 0, 90 or 180 degrees
            If IsWithin(WideAccuracy, myS.Inclination, 0.0) Then myS.Inclination = 0.0
            If IsWithin(WideAccuracy, myS.Inclination, 90.0) Then myS.Inclination = 90.0
            If IsWithin(WideAccuracy, myS.Inclination, 180.0) Then myS.Inclination = 180.0

            ' Orientations within 0.001 of 0 or of 360 both become 0, so a full turn and zero
            ' compare equal.
            If IsWithin(Accuracy, myS.Orientation, 0) Then myS.Orientation = 0
            If IsWithin(Accuracy, myS.Orientation, 360) Then myS.Orientation = 0

            'Obtaining a reverse polygon will return the polygon oriented in the dirction of face normal 
            'and recalculate the inclination to standard
            Dim mustReverse As Boolean = False
            ' A type 2 surface found facing up (inclination 0) or a type 3 surface found facing
            ' down (180) is turned over: inclination becomes 180 minus its value and the vertex
            ' order is reversed.
            If myS.SurfaceType = 2 AndAlso myS.Inclination = 0 Then
                mustReverse = True
            ElseIf myS.SurfaceType = 3 AndAlso myS.Inclination = 180 Then
                mustReverse = True
            End If

            If mustReverse Then
                DBGMSG(PM, "Had to reverse a surface")
                myS.Inclination = 180 - myS.Inclination
                ReverseVertices(myS.VH)
            End If

            'Add floor areas to the zone

            If myS.Inclination = 180 Then
                ' A surface facing down (180) adds its area to its own zone's floor area; one
                ' facing up (0) with condition 5 adds it to the zone named on its other side
                ' instead.
                myZone.Area += myS.SurfaceArea
                myS.Orientation = 0
            ElseIf myS.Inclination = 0 Then
                ' Horizontal surfaces get a fixed orientation, 0 for those facing down and 180 for
                ' those facing up.
                myS.Orientation = 180
                If myS.OBoundaryCondition = 5 Then 'Interzone wall
                    myS.OBoundCondObjIndex = ZoneNameToIndex(PM, myS.OBoundCondObjName)
                    PM.IDF.Zones(myS.OBoundCondObjIndex).Area += myS.SurfaceArea
                End If
            End If

            'Convert generic surface BC into detailed surface BC and register interzone surfaces
            Select Case myS.OBoundaryCondition
                ' Codes 51 and 52 become 3 when the surface is exposed to sun and wind and 1
                ' otherwise; a flag records that the matching log note is due after the loop.
                Case 51
                    If myS.SunWindExposed Then
                        myS.OBoundaryCondition = 3
                    Else
                        myS.OBoundaryCondition = 1
                    End If
                    OtherSideCoeffMissing = True
                Case 52
                    If myS.SunWindExposed Then
                        myS.OBoundaryCondition = 3
                    Else
                        myS.OBoundaryCondition = 1
                    End If
                    OtherSideConditionMissing = True
            End Select


            ' Exposed area, and exposed wall area for vertical surfaces, feed the exterior-area
            ' methods of FPCalculateInfiltrationACH.
            If myS.OBoundaryCondition = 3 Then
                myZone.ExposedSurfaceArea += myS.SurfaceArea
                'Is this a wall
                If myS.Inclination = 90 Then
                    myZone.ExposedWallArea += myS.SurfaceArea
                End If
            End If

            'Determine the base surface area if not exposed (essentially the wall height)
            If myS.Inclination = 90 Then
                ' Wall width is area over height span. Example: area 12 with a span of 3 gives
                ' width 4; a wall with no span is reported through ErrorOhHeck with 0002 before
                ' the division.
                If distMax <= distMin Then
                    ErrorOhHeck(PM, "0002")
                End If
                myS.WallWidth = myS.SurfaceArea / (distMax - distMin)
                myS.PlanPerimeter = 0
            Else
                myS.WallWidth = 0
                ' Non-vertical surfaces get a plan perimeter instead of a width.
                myS.PlanPerimeter = PlanPerimeter(myS.VH, myS.Inclination)
            End If


            'Convert surfaces which have names points to relative surfaces.
            If myS.OBoundaryCondition = 4 Then
                ' The partner surface is found by name, then OBoundCondObjIndex is overwritten
                ' with the partner's zone index, so for condition 4 it ends up holding a zone
                ' index rather than a surface index.
                myS.OBoundCondObjIndex = SurfaceNameToIndex(PM, myS.OBoundCondObjName, True)
                myBaseS = PM.IDF.Surfaces(myS.OBoundCondObjIndex)
                myS.OBoundCondObjIndex = ZoneNameToIndex(PM, myBaseS.ParentZoneName)
                ' A partner in the same zone makes this an internal surface, left as not the
                ' reverse side.
                If myS.OBoundCondObjIndex = myS.ParentZoneIndex Then
                    'Record back as an internal surface and perform no further action.
                    myS.IsTheReverseSide = False
                Else
                    ' Across zones the side whose inclination is above 90 is the reverse side.
                    ' When both sides face down past 90 and the partner is already flagged, both
                    ' are made vertical walls (inclination 90, width from area over height span,
                    ' plan perimeter 0) and only this side stays the reverse one.
                    If myS.Inclination > 90 Then
                        myS.IsTheReverseSide = True
                        'fixes a problem which occurs quite frequently where both sides are recorded as reverse sides
                        If myBaseS.IsTheReverseSide AndAlso myBaseS.Inclination > 90 Then
                            myBaseS.Inclination = 90
                            myBaseS.IsTheReverseSide = False
                            myBaseS.WallWidth = myBaseS.SurfaceArea / (myBaseS.MaxZ - myBaseS.MinZ)
                            myBaseS.PlanPerimeter = 0
                            myS.WallWidth = myS.SurfaceArea / (distMax - distMin)
                            myS.PlanPerimeter = 0
                            myS.Inclination = 90
                        End If
                    End If
                    ' A surface that is not the reverse side marks its partner as the reverse
                    ' side, so PrepareBuildingElements and ResolveMiscSurfaceIssues count each
                    ' partnered pair once.
                    If myS.IsTheReverseSide = False Then myBaseS.IsTheReverseSide = True
                End If
            ElseIf myS.OBoundaryCondition = 5 Then
                'Interzone walls get registered with the object index
                myS.OBoundCondObjIndex = ZoneNameToIndex(PM, myS.OBoundCondObjName)
            End If
        Next

        ' Each note is written once, however many surfaces used the generic code.
        If OtherSideCoeffMissing Then
            AddCommentToLogFile(PM, FmtStr("FMT_OtherSideCoeffNotSupportedNullLinks", "OtherSideCoefficients"))
        End If

        If OtherSideConditionMissing Then
            AddCommentToLogFile(PM, FmtStr("FMT_OtherSideCoeffNotSupportedNullLinks", "OtherSideConditionsModel"))
        End If
    End Sub

    ''' <summary>
    ''' Resolves setpoint schedules by type: type 2 has no heating schedule and type 1 no cooling
    ''' schedule looked up, while other types resolve both. FPCalculateThermostatZCScheds reads only
    ''' the schedule that each type has.
    ''' </summary>
    Public Sub ProcessThermSetpoint(ByVal PM As clsProjectManager)
        Dim myThS As clsIDFThermSetpoint
        For idxTS As Long = 0 To PM.IDF.ThermSetpoints.Count - 1
            myThS = PM.IDF.ThermSetpoints(idxTS)
            If myThS.TSType <> 2 Then myThS.HeatSetpointSchedIndex = AnnualSchedNameToIndex(PM, myThS.HeatSetpointSchedName)
            If myThS.TSType <> 1 Then myThS.CoolSetpointSchedIndex = AnnualSchedNameToIndex(PM, myThS.CoolSetpointSchedName)
        Next
    End Sub

    ''' <summary>
    ''' Computes the convection coefficient of each gas layer from its gas and thickness, including
    ''' gaps merged by ProcessConstruction.
    ''' </summary>
    Public Sub ProcessWindowGas(ByVal PM As clsProjectManager)
        Dim myWinGas As clsIDFWindowGas

        'Record conductivity
        For idxG As Long = 0 To PM.IDF.WindowGases.Count - 1
            myWinGas = PM.IDF.WindowGases(idxG)
            myWinGas.ConvCoeff = ConvCoeff(PM, myWinGas.Gas, myWinGas.Thickness)
        Next
    End Sub

    ''' <summary>
    ''' Adds a multiplicity note to the description of each zone whose final multiplier is 2 or
    ''' more.
    ''' </summary>
    Public Sub ProcessZone(ByVal PM As clsProjectManager)
        Dim myZone As clsIDFZone
        For idxZone As Long = 0 To PM.IDF.Zones.Count - 1
            myZone = PM.IDF.Zones(idxZone)
            If myZone.Multiplier >= 2 Then myZone.OurDescription = LinkStrings(myZone.OurDescription, FmtStr("FMT_Multiplicity", myZone.Multiplier))
        Next

    End Sub

    ''' <summary>
    ''' Appends one zone index per name, in name order, so ZoneIndex(i) matches ZoneNames(i) as the
    ''' list expansions expect.
    ''' </summary>
    Public Sub ProcessZoneList(ByVal PM As clsProjectManager)
        Dim myzh As clsIDFZoneList
        For idxZL = 0 To PM.IDF.ZoneLists.Count - 1
            myzh = PM.IDF.ZoneLists(idxZL)
            For idxZN2 = 0 To myzh.ZoneNames.Count - 1
                myzh.ZoneIndex.Add(ZoneNameToIndex(PM, myzh.ZoneNames(idxZN2)))
            Next
        Next
    End Sub

    ''' <summary>
    ''' Sets each space's zone index by name; the space-list branches of the per-object stages read
    ''' it.
    ''' </summary>
    Public Sub ProcessSpaces(ByVal PM As clsProjectManager)
        For idxsc As Long = 0 To PM.IDF.Spaces.Count - 1
            With PM.IDF.Spaces(idxsc)
                .ZoneIndex = ZoneNameToIndex(PM, .ZoneName)
            End With
        Next
    End Sub

    ''' <summary>
    ''' Appends one space index per name, in name order, so SpaceIndex(i) matches SpaceNames(i).
    ''' </summary>
    Public Sub ProcessSpaceList(ByVal PM As clsProjectManager)
        Dim mysl As clsIDFSpaceList

        For idxSL = 0 To PM.IDF.SpaceLists.Count - 1
            mysl = PM.IDF.SpaceLists(idxSL)
            For idxSp = 0 To mysl.SpaceNames.Count - 1
                mysl.SpaceIndex.Add(SpaceNameToIndex(PM, mysl.SpaceNames(idxSp)))
            Next
        Next
    End Sub

    ''' <summary>
    ''' Resolves each zone group's zone list by name for FPZoneMultipliersFromGroups.
    ''' </summary>
    Public Sub ProcessZoneGroup(ByVal PM As clsProjectManager)
        Dim myZG As clsIDFZoneGroup


        For idxZG As Long = 0 To PM.IDF.ZoneGroups.Count - 1
            myZG = PM.IDF.ZoneGroups(idxZG)
            myZG.ZoneListIndex = ZoneListNameToIndex(PM, myZG.ZoneListName)
        Next


    End Sub

    ''' <summary>
    ''' Estimates the convective conductance across a gas gap of thickness GThick. Gas properties
    ''' select rhoair, nu, lambda and cpAir; Pa = nu·cpAir/lambda is a Prandtl number and Beta =
    ''' g·th³·epsRef·rhoair²/(Tm·nu²) a Grashof number; Nu_g = 0.035·(Beta·Pa)^0.38, floored at 1,
    ''' times lambda/th gives the result. Mixed or unknown gases log a note and return 6. Example:
    ''' air at 0.012 gives Beta·Pa about 3130 and Nu_g about 0.75, raised to 1, so 0.02496 / 0.012 ≈
    ''' 2.08.
    ''' </summary>
    Public Function ConvCoeff(ByVal PM As clsProjectManager, ByVal GName As String, ByVal GThick As Single) As Single
        'Output from this is given in W/msup2K
        Dim th, Tm, epsRef, g As Double
        Dim Beta, rhoair, cpAir, lambda, nu As Double
        Dim Pg, Pa, Nu_g As Double

        th = GThick
        Tm = 283
        epsRef = 15
        g = 9.81
        Select Case LCase(GName)
            Case "air"
                rhoair = 1.232
                nu = 0.00001761
                lambda = 0.02496
                cpAir = 1008
                ' GoTo SkipCalc passes the mixed and unknown cases, which exit early, into the
                ' shared calculation.
                GoTo SkipCalc
            Case "argon", "arg", "ar"
                rhoair = 1.699
                nu = 0.00002164
                lambda = 0.01684
                cpAir = 519
                GoTo SkipCalc
            Case "krypton", "kry", "kr"
                rhoair = 3.56
                nu = 0.000024
                lambda = 0.009
                cpAir = 245
                GoTo SkipCalc
            Case "mixed"
                AddCommentToLogFile(PM, FmtStr("STR_ConvCoeffMixedGasManually"))
                ConvCoeff = 6
                Exit Function
            Case Else
                AddCommentToLogFile(PM, FmtStr("FMT_UnrecognisedGasRecalculate", GName))
                ConvCoeff = 6
                Exit Function
        End Select
SkipCalc:
        Dim Cb = 0.035
        Pg = 0.38
        Pa = nu * cpAir / lambda 'prandtl number represents the rate of energy transfer v. the rate of momentum (essentially mixing)
        ' th is cubed, so doubling the gap multiplies Beta by eight and Nu_g by about 2.2.
        Beta = g * th * th * th * epsRef * rhoair * rhoair / (Tm * nu * nu)
        Nu_g = Cb * (Beta * Pa) ^ Pg
        ' A Nusselt number below 1 is raised to 1, so thin gaps fall back to plain conduction,
        ' lambda / th.
        If Nu_g < 1 Then Nu_g = 1
        ConvCoeff = Nu_g * (lambda / th) 'This converts to convective unit conductivity (this case W/msupsK)
    End Function

    ''' <summary>
    ''' Builds the building element list in PM.IDF.TBDBEs, one element per construction, and stores
    ''' each surface's, window's and internal mass's element index in BEIndex. Element 0 is a
    ''' placeholder with construction -789; opaque surfaces with that construction and reverse-side
    ''' surfaces are skipped, so each partnered pair adds once. Where surfaces sharing a
    ''' construction imply different element types, the element's type becomes NULLELEMENT.
    ''' </summary>
    Public Sub PrepareBuildingElements(ByVal PM As clsProjectManager)
        Dim mySurf As clsIDFSurface 'the surface under consideration
        Dim matched As Boolean 'whether any matches have been found so far in the establishment of surface elements
        Dim myBE As clsIDFTBDBuildingElement

        'First establish primary building elements
        Dim SFMax As Long = PM.IDF.Surfaces.Count - 1

        'This handles surfaces associated with parent zones
        myBE = New clsIDFTBDBuildingElement
        myBE.Name = ""
        myBE.ConstructionIndex = -789
        ' The placeholder takes index 0, so elements built from constructions start at 1.
        PM.IDF.TBDBEs.Add(myBE) 'Adding Place holder information that can be used for all building elements 
        Dim PrimaryCI As Long 'the index of the primary construction
        Dim tIndex As Long
        For idxS As Long = 0 To SFMax
            mySurf = PM.IDF.Surfaces(idxS)
            If mySurf.IsTheReverseSide = False Then
                PrimaryCI = mySurf.ConstructionIndex
                If PrimaryCI <> -789 Then
                    matched = False
                    tIndex = 0
                    ' Linear search of existing elements; matched stops it at the first element
                    ' with the same construction index.
                    Do Until matched OrElse tIndex >= PM.IDF.TBDBEs.Count  'try to find the matching building element if it exists
                        If PM.IDF.TBDBEs(tIndex).ConstructionIndex = PrimaryCI Then
                            matched = True
                            mySurf.BEIndex = tIndex
                            ' A NULLELEMENT type stays so; otherwise a surface whose type differs
                            ' from the element's sets it to NULLELEMENT after logging. Example:
                            ' one construction used on both an external wall and an internal wall
                            ' ends up NULLELEMENT.
                            If PM.IDF.TBDBEs(tIndex).BEType <> TBD.BuildingElementType.NULLELEMENT Then
                                If BETypeFromIDFSolidSurface(PM, mySurf) <> PM.IDF.TBDBEs(tIndex).BEType Then
                                    ' resolveMethod is 1, so the reset below runs whenever the
                                    ' types differ.
                                    Dim resolveMethod As Integer = 1
                                    AddCommentToLogFile(PM, FmtStr("FMT_InconsistentSurfaceBoundaryConditionDataForConstruction", mySurf.Name, mySurf.ConstructionName))
                                    If resolveMethod Then
                                        PM.IDF.TBDBEs(tIndex).BEType = TBD.BuildingElementType.NULLELEMENT
                                    End If
                                End If
                            End If
                        End If
                        tIndex += 1
                    Loop
                    ' With no match, tIndex equals the list count, which is the index the new
                    ' element receives from Add.
                    If matched = False Then 'populate an element for the required structure
                        myBE = New clsIDFTBDBuildingElement
                        myBE.Name = PM.IDF.Constructions(PrimaryCI).Name
                        myBE.ConstructionName = myBE.Name
                        myBE.ConstructionIndex = PrimaryCI
                        myBE.BEType = BETypeFromIDFSolidSurface(PM, mySurf)
                        PM.IDF.TBDBEs.Add(myBE)
                        mySurf.BEIndex = tIndex
                        ' IsUsed marks constructions that have a building element.
                        PM.IDF.Constructions(PrimaryCI).IsUsed = True
                    End If
                End If
            End If
        Next
        'Second Establish Subsurface Elements	
        'Essentially go through the window finding and associate the construction with a given entry on the TBD List of building elements
        For idxFS As Long = 0 To PM.IDF.FenestrationSurfaces.Count - 1
            Dim mySubF As clsIDFFenestrationSurface = PM.IDF.FenestrationSurfaces(idxFS)
            PrimaryCI = mySubF.ConstructionIndex
            matched = False
            tIndex = 0
            Do While matched = False AndAlso tIndex < PM.IDF.TBDBEs.Count 'try to find the matching building element if it exists
                If PM.IDF.TBDBEs(tIndex).ConstructionIndex = PrimaryCI Then
                    matched = True
                    mySubF.BEIndex = tIndex
                    ' Windows follow the same rule as opaque surfaces: a type clash with the
                    ' shared element makes it NULLELEMENT.
                    If PM.IDF.TBDBEs(tIndex).BEType <> TBD.BuildingElementType.NULLELEMENT AndAlso _
                      BETypeFromIDFFenSurface(mySubF) <> PM.IDF.TBDBEs(tIndex).BEType Then
                        PM.IDF.TBDBEs(tIndex).BEType = TBD.BuildingElementType.NULLELEMENT
                    End If
                End If
                tIndex += 1
            Loop
            If matched = False Then
                'populate an element for the required structure
                myBE = New clsIDFTBDBuildingElement
                myBE.Name = PM.IDF.Constructions(PrimaryCI).Name
                myBE.ConstructionName = myBE.Name
                myBE.ConstructionIndex = PrimaryCI
                myBE.BEType = BETypeFromIDFFenSurface(mySubF)
                PM.IDF.TBDBEs.Add(myBE)
                mySubF.BEIndex = tIndex
                PM.IDF.Constructions(PrimaryCI).IsUsed = True
            End If
        Next

        'Third add the internal masses
        If PM.Options.InternalMass Then
            ' Internal masses only reuse or add elements by construction index; new ones are given
            ' no element type here.
            For idxIM As Long = 0 To PM.IDF.InternalMasses.Count - 1
                PrimaryCI = PM.IDF.InternalMasses(idxIM).ConstructionIndex
                matched = False
                tIndex = 0
                Do Until matched OrElse tIndex >= PM.IDF.TBDBEs.Count    'try to find the matching building element if it exists
                    If PM.IDF.TBDBEs(tIndex).ConstructionIndex = PrimaryCI Then
                        matched = True
                        PM.IDF.InternalMasses(idxIM).BEIndex = tIndex
                    End If
                    tIndex += 1
                Loop
                If matched = False Then
                    myBE = New clsIDFTBDBuildingElement
                    myBE.Name = PM.IDF.Constructions(PrimaryCI).Name
                    myBE.ConstructionName = myBE.Name
                    myBE.ConstructionIndex = PrimaryCI
                    PM.IDF.TBDBEs.Add(myBE)
                    PM.IDF.InternalMasses(idxIM).BEIndex = tIndex
                    PM.IDF.Constructions(PrimaryCI).IsUsed = True
                End If
            Next
        End If

    End Sub
    ''' <summary>
    ''' Maps boundary condition and inclination to an element type: above 134 degrees counts as
    ''' floor-like, below 46 as roof-like and anything between as a wall. Example: condition 3 gives
    ''' EXPOSEDFLOOR at 180, EXTERNALWALL at 90 and ROOFELEMENT at 0. Conditions 4 and 5 map both
    ''' horizontal cases to INTERNALFLOOR; 1, 51 and 52 give NULLELEMENT, and any other value is
    ''' reported as 0160 and also gives NULLELEMENT.
    ''' </summary>
    Private Function BETypeFromIDFSolidSurface(ByVal PM As clsProjectManager, ByVal surf As clsIDFSurface) As TBD.BuildingElementType
        Select Case surf.OBoundaryCondition
            Case 3
                Select Case surf.Inclination
                    Case Is > 134
                        Return TBD.BuildingElementType.EXPOSEDFLOOR
                    Case Is < 46
                        Return TBD.BuildingElementType.ROOFELEMENT
                    Case Else
                        Return TBD.BuildingElementType.EXTERNALWALL
                End Select
            Case 4, 5
                Select Case surf.Inclination
                    Case Is > 134
                        Return TBD.BuildingElementType.INTERNALFLOOR
                    Case Is < 46
                        Return TBD.BuildingElementType.INTERNALFLOOR
                    Case Else
                        Return TBD.BuildingElementType.INTERNALWALL
                End Select
            Case 2
                Select Case surf.Inclination
                    Case Is > 134
                        Return TBD.BuildingElementType.SLABONGRADE
                    Case Is < 46
                        Return TBD.BuildingElementType.UNDERGROUNDCEILING
                    Case Else
                        Return TBD.BuildingElementType.UNDERGROUNDWALL
                End Select
            Case 1
                Return TBD.BuildingElementType.NULLELEMENT
            Case 51, 52
            Case Else
                ErrorOhHeck(PM, "0160")
        End Select
        Return TBD.BuildingElementType.NULLELEMENT

    End Function

    ''' <summary>
    ''' Windows under 45 degrees count as rooflights and all others as glazing; the inclination is
    ''' the parent's, copied by ProcessFenestrationSurface.
    ''' </summary>
    Private Function BETypeFromIDFFenSurface(ByVal fs As clsIDFFenestrationSurface) As TBD.BuildingElementType
        If fs.Inclination < 45 Then Return TBD.BuildingElementType.ROOFLIGHT
        Return TBD.BuildingElementType.GLAZING

    End Function

    ''' <summary>
    ''' Registers each window on its parent surface and removes pane and frame area from the
    ''' parent's area; a parent left with zero or less stops the run with error 0064. Example: wall
    ''' 10, pane 3 and frame 0.5 leave 6.5. Running it twice would subtract the windows again and
    ''' register them twice.
    ''' </summary>
    Public Sub FPSubtractWindowsFromSurfaceAreas(ByVal PM As clsProjectManager)
        'Place this furhter down the chain, it should ensure that all zone variables have been defined.
        Dim mysubs As clsIDFSurface
        Dim myfs As clsIDFFenestrationSurface
        For idxFS As Long = 0 To PM.IDF.FenestrationSurfaces.Count - 1
            myfs = PM.IDF.FenestrationSurfaces(idxFS)
            mysubs = myfs.ParentSurface(PM)
            mysubs.FenSurfIndex.Add(idxFS)
            ' SurfaceArea is net of windows from here on, which the later stages see.
            mysubs.SurfaceArea -= (myfs.FrameArea + myfs.PaneArea)
            If mysubs.SurfaceArea <= 0 Then
                ErrorAndExit(PM, FmtStr("FMT_WindowAreasTooLargeForSurface", mysubs.Name), "0064")
            End If
        Next
    End Sub

    ''' <summary>
    ''' Sums the edge lengths of the polygon's footprint: x differences are kept and y differences
    ''' scaled by cos(inclination), with the last vertex joined back to the first. Example: a 4 by 3
    ''' rectangle at inclination 60 gives edges 4, 1.5, 4 and 1.5, so 11.
    ''' </summary>
    Public Function PlanPerimeter(ByVal myVH As clsIDFVertexHolder, ByVal Inclination As Single) As Single
        ' Math.Cos takes radians, so degrees are converted first.
        Inclination *= (Math.PI / 180)

        Dim idxV1 As Long, idxV2 As Long
        Dim px1, px2, py1, py2, deltax, deltay As Single
        Dim totplanperim As Single = 0

        idxV2 = myVH.NumVerts - 1
        For idxV1 = 0 To idxV2
            px1 = myVH(idxV1, 0)
            py1 = myVH(idxV1, 1)
            ' The last edge closes the polygon back to vertex 0.
            If idxV1 = idxV2 Then
                px2 = myVH(0, 0)
                py2 = myVH(0, 1)
            Else
                px2 = myVH(idxV1 + 1, 0)
                py2 = myVH(idxV1 + 1, 1)
            End If
            deltax = px2 - px1
            deltay = (py2 - py1) * Math.Cos(Inclination)
            totplanperim += Hypot(deltax, deltay)

        Next
        Return totplanperim


    End Function

    ''' <summary>
    ''' Windows at exactly 90 degrees get no plan perimeter; others use the frame outline, and
    ''' without a frame the pane perimeter equals it.
    ''' </summary>
    Public Sub PlanPerimeterFS(ByRef myFenSurf As clsIDFFenestrationSurface)
        'Calcualtes the planer perimeters for the relevant Fenestration surface
        If myFenSurf.Inclination = 90 Then
            myFenSurf.PanePlanPerimeter = 0
            myFenSurf.FramePlanPerimeter = 0
        Else
            myFenSurf.FramePlanPerimeter = PlanPerimeter(myFenSurf.FrVH, myFenSurf.Inclination)
            If myFenSurf.FrameAndDividerName = "" Then
                myFenSurf.PanePlanPerimeter = myFenSurf.FramePlanPerimeter
            Else
                myFenSurf.PanePlanPerimeter = PlanPerimeter(myFenSurf.PaVH, myFenSurf.Inclination)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Building height is the span between the lowest and highest surface top, each top being the
    ''' surface's MaxZ plus its zone's Z origin. Example: tops at 0 and 9.5 give 9.5. Surfaces(0)
    ''' seeds both bounds, so at least one surface is needed.
    ''' </summary>
    Public Sub FPCalculateBuildingHeight(ByVal PM As clsProjectManager)
        Dim myS As clsIDFSurface
        Dim dHi As Single, dLo As Single
        Dim myZone As clsIDFZone

        Dim SurfMax As Long = PM.IDF.Surfaces.Count - 1

        ' MaxZ is zone-relative after ProcessSurface, so the zone origin is added back to compare
        ' surfaces across zones.
        dLo = PM.IDF.Surfaces(0).MaxZ + PM.IDF.Surfaces(0).ParentZone(PM).ZOrigin
        dHi = dLo
        For idxS As Long = 0 To SurfMax
            'The required height is the host Zone's height + zone's relative height to the datum
            myS = PM.IDF.Surfaces(idxS)
            myZone = myS.ParentZone(PM)
            Dim sr As Single = myS.MaxZ + myZone.ZOrigin
            ' ElseIf suffices because both bounds start equal, so no value can need to move both.
            If sr > dHi Then
                dHi = sr
            ElseIf sr < dLo Then
                dLo = sr
            End If
        Next
        PM.IDF.BuildingHeight = dHi - dLo
    End Sub

    ''' <summary>
    ''' Widens each zone's MinZ and MaxZ to cover all of its surfaces' heights, in zone-relative
    ''' terms.
    ''' </summary>
    Public Sub FPCalculateZoneAltRanges(ByVal PM As clsProjectManager)
        Dim myZone As clsIDFZone
        Dim myS As clsIDFSurface
        Dim SurfMax As Long = PM.IDF.Surfaces.Count - 1
        'Fix range of zone values but extent zone ht range to zminhi.
        For idxS As Long = 0 To SurfMax
            myS = PM.IDF.Surfaces(idxS)
            myZone = myS.ParentZone(PM)
            ' When the zone still holds 999999 or -999999, the first surface's value is taken
            ' before the comparisons below.
            If myZone.MinZ = 999999 Then 'First result recorded as minimum high
                myZone.MinZ = myS.MinZ
            End If
            If myZone.MaxZ = -999999 Then 'first zone recorded as the minimum low
                myZone.MaxZ = myS.MaxZ
            End If
            If myS.MinZ < myZone.MinZ Then myZone.MinZ = myS.MinZ
            If myS.MaxZ > myZone.MaxZ Then myZone.MaxZ = myS.MaxZ
        Next
    End Sub

    ''' <summary>
    ''' Converts each people entry to people per floor area by its method: area/person takes the
    ''' reciprocal, people divides by the zone's floor area from ProcessSurface, and people/area
    ''' keeps the given value; inputs of zero or less give 0. Example: 10 people in a zone of area
    ''' 50 give 0.2, as does 5 area per person. Parked list originals (ZoneIndex -1) are skipped,
    ''' and other methods stop with 0065.
    ''' </summary>
    Public Sub FPCalculatePeoplePerFloorArea(ByVal PM As clsProjectManager)
        Dim myZone As clsIDFZone
        Dim myPeople As clsIDFPeople
        For idxP As Long = 0 To PM.IDF.People.Count - 1
            myPeople = PM.IDF.People(idxP)
            If myPeople.ZoneIndex <> -1 Then
                myZone = PM.IDF.Zones(myPeople.ZoneIndex)
                Select Case LCase(myPeople.NOPCalculationMethod)
                    Case "area/person"
                        If myPeople.FloorAreaPerPerson > 0 Then
                            myPeople.PeoplePerFloorArea = 1 / myPeople.FloorAreaPerPerson
                        Else
                            myPeople.PeoplePerFloorArea = 0
                        End If
                    Case "people"
                        If myPeople.NumberOfPeople > 0 Then
                            myPeople.PeoplePerFloorArea = myPeople.NumberOfPeople / myZone.Area
                        Else
                            myPeople.PeoplePerFloorArea = 0
                        End If
                    Case "people/area"
                        If myPeople.PeoplePerFloorArea < 0 Then
                            myPeople.PeoplePerFloorArea = 0
                        End If
                    Case Else
                        ErrorAndExit(PM, FmtStr("FMT_UnrecognisedCalcMethod", myPeople.NOPCalculationMethod), "0065")
                End Select
            End If
        Next

    End Sub

    ''' <summary>
    ''' Resolves the control-type schedule and each named setpoint to indices, then copies the
    ''' control onto each zone of a matching zone list, pointing that zone's ThermZCIndex at the
    ''' copy; a plain zone name points its zone at this entry.
    ''' </summary>
    Public Sub ProcessThermZC(ByVal PM As clsProjectManager)

        Dim myZC As clsIDFThermostatZC
        Dim FoundSwitch As Boolean = False
        For idxTZC As Long = 0 To PM.IDF.ThermostatZCs.Count - 1
            FoundSwitch = False
            myZC = PM.IDF.ThermostatZCs(idxTZC)
            ' Control indices are filled before the copies are made, so the copies are made from
            ' an entry whose indices are already resolved.
            myZC.ControlTypeSchedIndex = AnnualSchedNameToIndex(PM, myZC.ControlTypeSchedName)
            For idxZCn As Long = 0 To myZC.noControls - 1
                myZC.ControlIndex.Add(ThermostatSPNameToIndex(PM, myZC.ControlName(idxZCn)))
            Next
            For Each z As clsIDFZoneList In PM.IDF.ZoneLists
                If LCase(myZC.ZoneName) = LCase(z.Name) Then
                    For idxz = 0 To z.ZoneNames.Count - 1
                        Dim OurThermsetpoint As New clsIDFThermostatZC
                        OurThermsetpoint = myZC.Copy
                        OurThermsetpoint.Name &= " " & z.ZoneNames(idxz)
                        OurThermsetpoint.ZoneIndex = z.ZoneIndex(idxz)
                        PM.IDF.Zones(OurThermsetpoint.ZoneIndex).ThermZCIndex = PM.IDF.ThermostatZCs.Count
                        PM.IDF.ThermostatZCs.Add(OurThermsetpoint)
                    Next
                    FoundSwitch = True
                    Exit For
                End If
            Next

            If FoundSwitch = False Then
                myZC.ZoneIndex = ZoneNameToIndex(PM, myZC.ZoneName)
                PM.IDF.Zones(myZC.ZoneIndex).ThermZCIndex = idxTZC
            End If
        Next

    End Sub

    ''' <summary>
    ''' For each zone control, builds hourly heating and cooling setpoint schedules from its
    ''' control-type schedule: each hour takes the setpoint whose type matches the control value
    ''' (value 4 also accepts type 3), heating reads its heating schedule unless the type is 2 and
    ''' cooling its cooling schedule unless the type is 1. Unused sides get -50 for heating and 150
    ''' for cooling. Each result is reused if an existing schedule tagged 4 equals it hour by hour,
    ''' otherwise appended as a new tagged schedule.
    ''' </summary>
    Public Sub FPCalculateThermostatZCScheds(ByVal PM As clsProjectManager)
        Dim sPoints As clsIDFThermSetpoint = Nothing
        Dim myZC As clsIDFThermostatZC
        Dim hourIndex As Long
        Dim myAnnualSched As clsIDFAnnualSchedule
        Dim cPoints As clsIDFAnnualSchedule
        Dim FoundSwitch As Boolean
        Dim ValuesDiffer As Boolean
        Dim hTest As Single
        Dim cTest As Single
        ' These arrays are shared by all controls; every hour is overwritten on each pass.
        Dim heatCSet(8759) As Single
        Dim coolCSet(8759) As Single
        Dim cntAnnualSched As Long
        Dim idxAS As Long
        Dim resAS As clsIDFAnnualSchedule
        For idxTZC As Long = 0 To PM.IDF.ThermostatZCs.Count - 1
            myZC = PM.IDF.ThermostatZCs(idxTZC)
            myAnnualSched = PM.IDF.AnnualSchedules(myZC.ControlTypeSchedIndex) 'establishes the type of control being utilized over the year
            'Establish a heating schedule
            hourIndex = 0
            'we will use a brute force technique to find what has to be done 
            Do
                FoundSwitch = False
                ' For an always-on control schedule every setpoint matches and sPoints ends as the
                ' last one in the list.
                For idxCn As Long = 0 To myZC.noControls - 1
                    If myAnnualSched.Name = "always on" Then
                        FoundSwitch = True
                        sPoints = PM.IDF.ThermSetpoints(myZC.ControlIndex(idxCn))
                    ElseIf myAnnualSched(hourIndex) = 1 Then
                        If PM.IDF.ThermSetpoints(myZC.ControlIndex(idxCn)).TSType = 1 Then
                            FoundSwitch = True
                            sPoints = PM.IDF.ThermSetpoints(myZC.ControlIndex(idxCn))
                        End If
                    ElseIf myAnnualSched(hourIndex) = 2 Then
                        If PM.IDF.ThermSetpoints(myZC.ControlIndex(idxCn)).TSType = 2 Then
                            FoundSwitch = True
                            sPoints = PM.IDF.ThermSetpoints(myZC.ControlIndex(idxCn))
                        End If
                    ElseIf myAnnualSched(hourIndex) = 3 Then
                        If PM.IDF.ThermSetpoints(myZC.ControlIndex(idxCn)).TSType = 3 Then
                            FoundSwitch = True
                            sPoints = PM.IDF.ThermSetpoints(myZC.ControlIndex(idxCn))
                        End If
                    ElseIf myAnnualSched(hourIndex) = 4 Then    'Dual setpoints would require that you hit at least some dual setpoint
                        If PM.IDF.ThermSetpoints(myZC.ControlIndex(idxCn)).TSType = 3 Then
                            FoundSwitch = True
                            sPoints = PM.IDF.ThermSetpoints(myZC.ControlIndex(idxCn))
                        End If
                    End If
                Next
                ' An hour whose control value is 0 with no matching setpoint stores -50 for
                ' heating.
                If FoundSwitch = False AndAlso myAnnualSched(hourIndex) = 0 Then  'Zone is off
                    heatCSet(hourIndex) = -50
                Else
                    ' Any other hour without a match stops with error 0066.
                    If FoundSwitch = False Then ErrorAndExit(PM, FmtStr("STR_FailedToFindThermSetpointsZone"), "0066")
                    If sPoints.TSType = 2 Then
                        heatCSet(hourIndex) = -50
                    Else
                        cPoints = PM.IDF.AnnualSchedules(sPoints.HeatSetpointSchedIndex)
                        heatCSet(hourIndex) = cPoints(hourIndex)
                    End If
                End If
                hourIndex += 1
            Loop Until hourIndex = 8760
            ' The heating values are compared with hour 0 to set HeatingIdentical.
            hTest = heatCSet(0)
            hourIndex = 1
            FoundSwitch = False
            Do While hourIndex < 8760 AndAlso FoundSwitch = False
                If heatCSet(hourIndex) <> hTest Then FoundSwitch = True
                hourIndex += 1
            Loop
            myZC.HeatingIdentical = Not (FoundSwitch)

            ' The cooling pass repeats the same selection, storing 150 for off hours and for
            ' heating-only setpoints.
            hourIndex = 0
            'we will use a brute force technique to find what has to be done 
            Do
                FoundSwitch = False
                For idxCn As Long = 0 To myZC.noControls - 1
                    If myAnnualSched.Name = "always on" Then
                        FoundSwitch = True
                        sPoints = PM.IDF.ThermSetpoints(myZC.ControlIndex(idxCn))
                    ElseIf myAnnualSched(hourIndex) = 1 Then
                        If PM.IDF.ThermSetpoints(myZC.ControlIndex(idxCn)).TSType = 1 Then
                            FoundSwitch = True
                            sPoints = PM.IDF.ThermSetpoints(myZC.ControlIndex(idxCn))
                        End If
                    ElseIf myAnnualSched(hourIndex) = 2 Then
                        If PM.IDF.ThermSetpoints(myZC.ControlIndex(idxCn)).TSType = 2 Then
                            FoundSwitch = True
                            sPoints = PM.IDF.ThermSetpoints(myZC.ControlIndex(idxCn))
                        End If
                    ElseIf myAnnualSched(hourIndex) = 3 Then
                        If PM.IDF.ThermSetpoints(myZC.ControlIndex(idxCn)).TSType = 3 Then
                            FoundSwitch = True
                            sPoints = PM.IDF.ThermSetpoints(myZC.ControlIndex(idxCn))
                        End If
                    ElseIf myAnnualSched(hourIndex) = 4 Then    'Dual setpoints would require that you hit at least some dual setpoint
                        If PM.IDF.ThermSetpoints(myZC.ControlIndex(idxCn)).TSType = 3 Then
                            FoundSwitch = True
                            sPoints = PM.IDF.ThermSetpoints(myZC.ControlIndex(idxCn))
                        End If
                    End If
                Next
                If FoundSwitch = False AndAlso myAnnualSched(hourIndex) = 0 Then  'Zone is off
                    coolCSet(hourIndex) = 150
                Else
                    If FoundSwitch = False Then ErrorAndExit(PM, FmtStr("STR_FailedToFindThermSetpointsZone"), "0066")
                    If sPoints.TSType = 1 Then
                        coolCSet(hourIndex) = 150
                    Else
                        cPoints = PM.IDF.AnnualSchedules(sPoints.CoolSetpointSchedIndex)
                        coolCSet(hourIndex) = cPoints(hourIndex)
                    End If
                End If
                hourIndex += 1
            Loop Until hourIndex = 8760
            cTest = coolCSet(0)
            hourIndex = 1
            FoundSwitch = False
            Do While hourIndex < 8760 AndAlso FoundSwitch = False
                If coolCSet(hourIndex) <> cTest Then FoundSwitch = True
                hourIndex += 1
            Loop
            myZC.CoolingIdentical = Not (FoundSwitch)

            'Find first schedule with required characteristics or generate schedule
            'Check annual schedules for matching schedule
            cntAnnualSched = PM.IDF.AnnualSchedules.Count
            FoundSwitch = False
            idxAS = 0
            Do While idxAS < cntAnnualSched AndAlso Not (FoundSwitch)
                resAS = PM.IDF.AnnualSchedules(idxAS)
                ' Only schedules whose first identifier is 4, those made here, are candidates;
                ' heating and cooling share the tag, so a cooling schedule can reuse a heating one
                ' whose hours coincide.
                If resAS.Identifiers(0) = 4 Then
                    hourIndex = 0
                    ValuesDiffer = False
                    Do While hourIndex < 8760 AndAlso Not (ValuesDiffer)
                        If resAS(hourIndex) <> heatCSet(hourIndex) Then ValuesDiffer = True
                        hourIndex += 1
                    Loop
                    If Not (ValuesDiffer) Then
                        FoundSwitch = True
                        myZC.HeatSchedIndex = idxAS
                    End If
                End If
                idxAS += 1
            Loop
            ' No equal schedule was found, so a new one is built with its name, tag, all-identical
            ' flag and peak, and appended at index cntAnnualSched, the count before Add.
            If Not (FoundSwitch) Then
                resAS = New clsIDFAnnualSchedule
                resAS.Name = myZC.Name & " heating"
                resAS.Identifiers.Add(4)
                resAS.AllValuesIdentical = myZC.HeatingIdentical

                cTest = heatCSet(0)
                hourIndex = 0
                Do
                    resAS(hourIndex) = heatCSet(hourIndex)
                    If heatCSet(hourIndex) > cTest Then cTest = heatCSet(hourIndex)
                    hourIndex += 1
                Loop Until hourIndex = 8760
                resAS.MaxValue = cTest
                ' cntAnnualSched was read before Add, so it is the new schedule's index.
                myZC.HeatSchedIndex = cntAnnualSched
                PM.IDF.AnnualSchedules.Add(resAS)
            End If

            FoundSwitch = False
            idxAS = 0
            ' The count is read again because a heating schedule may have just been appended, and
            ' the cooling search can match it.
            cntAnnualSched = PM.IDF.AnnualSchedules.Count
            Do While idxAS < cntAnnualSched AndAlso Not (FoundSwitch)
                resAS = PM.IDF.AnnualSchedules(idxAS)
                If resAS.Identifiers(0) = 4 Then
                    hourIndex = 0
                    ValuesDiffer = False
                    Do While hourIndex < 8760 AndAlso Not (ValuesDiffer)
                        If resAS(hourIndex) <> coolCSet(hourIndex) Then ValuesDiffer = True
                        hourIndex += 1
                    Loop
                    If Not (ValuesDiffer) Then
                        FoundSwitch = True
                        myZC.CoolSchedIndex = idxAS
                    End If
                End If
                idxAS += 1
            Loop
            If Not (FoundSwitch) Then
                resAS = New clsIDFAnnualSchedule
                resAS.Name = myZC.Name & " cooling"
                resAS.Identifiers.Add(4)
                resAS.AllValuesIdentical = myZC.CoolingIdentical
                cTest = coolCSet(0)
                hourIndex = 0
                Do
                    resAS(hourIndex) = coolCSet(hourIndex)
                    If coolCSet(hourIndex) > cTest Then cTest = coolCSet(hourIndex)
                    hourIndex += 1
                Loop Until hourIndex = 8760
                resAS.MaxValue = cTest
                myZC.CoolSchedIndex = cntAnnualSched
                PM.IDF.AnnualSchedules.Add(resAS)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Sets each equipment entry's watts per floor area by its method: equipmentlevel divides the
    ''' design level by the zone's floor area (500 over 100 gives 5), watts/area keeps the given
    ''' value, and watts/person multiplies by the density of the zone's PeopleIndex entry, which
    ''' needs FPCalculatePeoplePerFloorArea first. Parked originals are skipped; other methods stop
    ''' with 0067.
    ''' </summary>
    Public Sub FPCalculateEquipPerFloorArea(ByVal PM As clsProjectManager)
        Dim myEquip As clsIDFEquipment
        Dim myZone As clsIDFZone
        Dim myPeople As clsIDFPeople
        For idxE As Long = 0 To PM.IDF.Equipments.Count - 1
            myEquip = PM.IDF.Equipments(idxE)
            If myEquip.ZoneIndex <> -1 Then
                myZone = PM.IDF.Zones(myEquip.ZoneIndex)
                Select Case LCase(myEquip.DesLvlCalcMethod)
                    Case "equipmentlevel"
                        myEquip.WattsPerFloorArea = myEquip.DesignLevel / myZone.Area
                    Case "watts/area"
                    Case "watts/person"
                        myPeople = PM.IDF.People(myZone.PeopleIndex)
                        myEquip.WattsPerFloorArea = myEquip.WattsPerPerson * myPeople.PeoplePerFloorArea
                    Case Else
                        ErrorAndExit(PM, FmtStr("FMT_UnrecognisedCalcMethod", myEquip.DesLvlCalcMethod), "0067")
                End Select
            End If
        Next
    End Sub

    ''' <summary>
    ''' For each zone, combines all its equipment entries into one sensible and one latent hourly
    ''' schedule of watts per floor area, and stores their indices and a radiant fraction on the
    ''' zone. EqArray is laid out like the schedule Identifiers, [3, 1 or 2, count, equipment
    ''' indices...], so an existing schedule with the same header is reused when each listed pair
    ''' passes CheckEquipForDifference. Zones with no equipment get -1 for both indices.
    ''' </summary>
    Public Sub FPGenerateOverallEquipScheds(ByVal PM As clsProjectManager)
        Dim myZone As clsIDFZone
        Dim mye1 As clsIDFEquipment
        Dim mye2 As clsIDFEquipment
        Dim myA1 As clsIDFAnnualSchedule

        Dim equipCount As Long = PM.IDF.Equipments.Count - 1
        Dim e1 As Long

        Dim cnt As Long
        Dim cmp As Long
        Dim id As Long

        Dim cntAS As Long 'records the number of annual scheds which have already been established.
        Dim foundsw As Boolean 'switch that records if a matching schedule has been found
        Dim diffsw As Boolean 'switch that records if a difference has been found
        Dim lastterm As Long 'records the number of pieces of equipment in the zone
        Dim EqArray() As Long
        Dim wah1 As Single, wah2 As Single
        Dim rsens As Single, rmax As Single
        Dim newAS As clsIDFAnnualSchedule
        For idxz As Long = 0 To PM.IDF.Zones.Count - 1
            myZone = PM.IDF.Zones(idxz)
            mye1 = Nothing
            foundsw = False
            e1 = 0
            ' Finds whether any equipment lies in this zone; mye1 is left at the first match.
            Do While e1 <= equipCount AndAlso Not (foundsw)
                mye1 = PM.IDF.Equipments(e1)
                If mye1.ZoneIndex = idxz Then
                    foundsw = True
                End If
                e1 += 1
            Loop
            If foundsw = False Then
                myZone.EquipSensSchedIndex = -1
                myZone.EquipLatSchedIndex = -1
            Else
                ' ReDim Preserve cuts EqArray back to its three header entries, dropping indices
                ' from the previous zone.
                ReDim Preserve EqArray(2)

                EqArray(0) = 3
                EqArray(1) = 1
                EqArray(2) = 0
                'fill this array up based on the equipment present in the zone
                For e1 = 0 To equipCount
                    If PM.IDF.Equipments(e1).ZoneIndex = idxz Then
                        ' Each match grows the array by one and writes at position count + 2.
                        ' Example: equipment 4 and 7 in this zone give [3, 1, 2, 4, 7].
                        ReDim Preserve EqArray(EqArray(2) + 3)
                        EqArray(2) += 1
                        EqArray(EqArray(2) + 2) = e1
                    End If
                Next
                'First we do the sensible calculation
                'Does it match an existing or previously generated annual schedule
                'Annual sceds begin with 3 to indicate this relationship, the second is a 1 or two for sensible and latent
                'to indicate which type of annual schedule is being considered.   
                e1 = 0
                foundsw = False
                cntAS = PM.IDF.AnnualSchedules.Count
                Do While e1 < cntAS AndAlso Not (foundsw)
                    myA1 = PM.IDF.AnnualSchedules(e1)
                    ' Entries are compared by position; both lists are built in ascending
                    ' equipment order, so equal sets line up.
                    If myA1.Identifiers(0) = 3 AndAlso myA1.Identifiers(1) = 1 AndAlso myA1.Identifiers(2) = EqArray(2) Then
                        'validate that the equipment of the schedule is the same
                        diffsw = False
                        lastterm = EqArray(2)             'step one get the number of pieces of equipment on the list
                        For cnt = 3 To lastterm + 2       'step 3 is the beginning of equipment for an annual schedule
                            Dim mySchedEquip As clsIDFEquipment = PM.IDF.Equipments(myA1.Identifiers(cnt))
                            mye2 = PM.IDF.Equipments(EqArray(cnt))
                            diffsw = CheckEquipForDifference(mySchedEquip, mye2)
                            If diffsw Then Exit For
                        Next
                        If Not (diffsw) Then 'If it has not been found to fail to match then declare that you have found the appropriate scheadule
                            foundsw = True
                            myZone.EquipSensSchedIndex = e1
                        End If
                    End If
                    e1 += 1
                Loop

                'If the schedule has not been eastablished generate it and store it in the list of annual schedules
                '   this function has been adjusted to accommodate the logic for the FractionRadiant value
                'foundsw has value of true if a matching annual schedule has already been defined.
                If foundsw Then
                    If mye1 Is Nothing Then
                        ErrorOhHeck(PM, "0146")   'Nothing returned
                    Else
                        ' With a reused sensible schedule the radiant fraction comes from mye1,
                        ' the first equipment found in this zone, not from the weighted value
                        ' computed for a new schedule.
                        myZone.EquipRadFraction = mye1.FractionRadiant
                    End If
                Else
                    'need to generate a new annual schedule
                    newAS = New clsIDFAnnualSchedule
                    newAS.Identifiers.Add(3) 'indicates that this is the start of an equipment annual schedule
                    newAS.Identifiers.Add(1) 'indicates that this is the start of a sensible annual schedule
                    newAS.Identifiers.Add(EqArray(2))
                    lastterm = EqArray(2)             'step one get the number of pieces of equipment on the list
                    'Assemble the name
                    cnt = 3                  'step 3 is the beginning of equipment for an annual schedule
                    While cnt <= lastterm + 2
                        newAS.Name = LinkStrings(newAS.Name, (PM.IDF.Equipments(EqArray(cnt)).Name))
                        newAS.Identifiers.Add(EqArray(cnt))
                        cnt += 1
                    End While
                    newAS.Name &= " sensible"
                    diffsw = False
                    wah1 = 0
                    rmax = 0
                    rsens = 0
                    'Establish what the intrinsic maximum value is, if 0 was reached then the fraction radiant of the last item is indicated
                    '   by default.
                    For cnt = 3 To lastterm + 2
                        mye1 = PM.IDF.Equipments(EqArray(cnt))
                        myA1 = PM.IDF.AnnualSchedules(mye1.SchedIndex)
                        ' An item's sensible part is schedule value times watts per area times (1
                        ' - latent - lost). Example: value 0.5, 10 per area, latent 0.1 and lost 0
                        ' give 4.5.
                        wah1 += myA1(0) * mye1.WattsPerFloorArea * (1 - mye1.FractionLatent - mye1.FractionLost)
                        ' The radiant fraction is weighted by schedule peak: sum of peak times
                        ' radiant over sum of peaks. Example: peaks 1 and 0.5 with radiant 0.2 and
                        ' 0.5 give (0.2 + 0.25) / 1.5 = 0.3.
                        rmax += myA1.MaxValue
                        rsens += myA1.MaxValue * mye1.FractionRadiant
                    Next
                    mye1 = Nothing 'safeguard from possibility that the below schedule could not be generated.
                    For id = 0 To 8759
                        wah2 = 0
                        For cmp = 3 To lastterm + 2
                            mye1 = PM.IDF.Equipments(EqArray(cmp))
                            myA1 = PM.IDF.AnnualSchedules(mye1.SchedIndex)
                            wah2 += myA1(id) * mye1.WattsPerFloorArea * (1 - mye1.FractionLatent - mye1.FractionLost)
                        Next
                        newAS(id) = wah2
                        ' wah1 starts as hour 0's total and becomes the running peak; any hour
                        ' that differs from it marks the schedule as varying.
                        If wah2 <> wah1 Then diffsw = True
                        If wah2 > wah1 Then wah1 = wah2
                    Next
                    newAS.MaxValue = wah1
                    newAS.AllValuesIdentical = Not (diffsw)
                    PM.IDF.AnnualSchedules.Add(newAS)
                    myZone.EquipSensSchedIndex = cntAS
                    ' When every peak is 0 the weights vanish, so the radiant fraction of the last
                    ' item summed is used.
                    If rmax = 0 Then
                        If mye1 Is Nothing Then myZone.EquipRadFraction = 0 Else myZone.EquipRadFraction = mye1.FractionRadiant
                    Else
                        myZone.EquipRadFraction = rsens / rmax
                    End If

                End If
                'Next establish equipment latent schedule
                ReDim Preserve EqArray(2)
                ' The array is rebuilt for the latent pass with 2 in the second slot, the latent
                ' tag.
                EqArray(0) = 3
                EqArray(1) = 2
                EqArray(2) = 0
                'fill this array up based on the equipment present in the zone
                For e1 = 0 To equipCount
                    If PM.IDF.Equipments(e1).ZoneIndex = idxz Then
                        ReDim Preserve EqArray(EqArray(2) + 3)
                        EqArray(2) += 1
                        EqArray(EqArray(2) + 2) = e1
                    End If
                Next
                'Does it match an existing or previously generated annual schedule
                cntAS = PM.IDF.AnnualSchedules.Count
                e1 = 0
                foundsw = False
                Do While e1 < cntAS AndAlso Not (foundsw)
                    myA1 = PM.IDF.AnnualSchedules(e1)
                    If myA1.Identifiers(0) = 3 AndAlso myA1.Identifiers(1) = 2 AndAlso myA1.Identifiers(2) = EqArray(2) Then
                        'validate that the equipment of the schedule is the same
                        diffsw = False
                        lastterm = EqArray(2)             'step one get the number of pieces of equipment on the list
                        For cnt = 3 To lastterm + 2       'step 3 is the beginning of equipment for an annual schedule
                            Dim mySchedEquip As clsIDFEquipment = PM.IDF.Equipments(myA1.Identifiers(cnt))
                            mye2 = PM.IDF.Equipments(EqArray(cnt))
                            diffsw = CheckEquipForDifference(mySchedEquip, mye2)
                            If diffsw Then Exit For
                        Next
                        If Not (diffsw) Then 'If it has not been found to fail to match then declare that you have found the appropriate scheadule
                            foundsw = True
                            myZone.EquipLatSchedIndex = e1
                        End If
                    End If
                    e1 += 1
                Loop

                'If the schedule has not been eastablished generate it and store it in the list of annual schedules
                'foundsw has value of true if a matching annual schedule has already been defined.
                If foundsw = False Then
                    'need to generate a new annual schedule
                    newAS = New clsIDFAnnualSchedule
                    newAS.Identifiers.Add(3) 'indicates that this is the start of an equipment annual schedule
                    newAS.Identifiers.Add(2) 'indicates that this is the start of a latent annual schedule
                    newAS.Identifiers.Add(EqArray(2))
                    lastterm = EqArray(2)             'step one get the number of pieces of equipment on the list
                    'Assemble the name
                    cnt = 3                  'step 3 is the beginning of equipment for an annual schedule
                    While cnt <= lastterm + 2
                        newAS.Name = LinkStrings(newAS.Name, (PM.IDF.Equipments(EqArray(cnt)).Name))
                        newAS.Identifiers.Add(EqArray(cnt))
                        cnt += 1
                    End While
                    newAS.Name &= " latent"
                    diffsw = False
                    wah1 = 0
                    For cnt = 3 To lastterm + 2
                        mye1 = PM.IDF.Equipments(EqArray(cnt))
                        myA1 = PM.IDF.AnnualSchedules(mye1.SchedIndex)
                        ' An item's latent part is schedule value times watts per area times
                        ' FractionLatent.
                        wah1 += myA1(0) * mye1.WattsPerFloorArea * mye1.FractionLatent
                    Next
                    For id = 0 To 8759
                        wah2 = 0
                        For cmp = 3 To lastterm + 2
                            mye1 = PM.IDF.Equipments(EqArray(cmp))
                            myA1 = PM.IDF.AnnualSchedules(mye1.SchedIndex)
                            wah2 += myA1(id) * mye1.WattsPerFloorArea * mye1.FractionLatent
                        Next
                        newAS(id) = wah2
                        If wah2 <> wah1 Then diffsw = True
                        If wah2 > wah1 Then wah1 = wah2
                    Next
                    newAS.MaxValue = wah1
                    newAS.AllValuesIdentical = Not (diffsw)
                    PM.IDF.AnnualSchedules.Add(newAS)
                    ' cntAS was read before Add, so it is the new schedule's index.
                    myZone.EquipLatSchedIndex = cntAS
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' True when two equipment entries differ in watts per area by more than IsWithin allows at
    ''' 0.01, or in schedule index, or in their radiant, latent or lost fraction; False when all
    ''' agree.
    ''' </summary>
    Public Function CheckEquipForDifference(ByVal Equip1 As clsIDFEquipment, ByVal Equip2 As clsIDFEquipment)
        If Not (IsWithin(0.01, Equip1.WattsPerFloorArea, Equip2.WattsPerFloorArea)) Then
            CheckEquipForDifference = True
        ElseIf Equip1.SchedIndex <> Equip2.SchedIndex Then
            CheckEquipForDifference = True
        ElseIf Equip1.FractionRadiant <> Equip2.FractionRadiant Then
            CheckEquipForDifference = True
        ElseIf Equip1.FractionLatent <> Equip2.FractionLatent Then
            CheckEquipForDifference = True
        ElseIf Equip1.FractionLost <> Equip2.FractionLost Then
            CheckEquipForDifference = True
        Else
            CheckEquipForDifference = False
        End If
    End Function

    ''' <summary>
    ''' Converts each infiltration's design flow to air changes per hour: flow per unit area times
    ''' the matching area (exposed surface, exposed wall or floor), or the whole-zone flow, times
    ''' 3600 over zone volume. Zone volume comes from FPCalculateMissingZoneVols and exposed areas
    ''' from ProcessSurface. Parked originals (-3000) are skipped, and unknown methods stop with
    ''' 0068.
    ''' </summary>
    Public Sub FPCalculateInfiltrationACH(ByVal PM As clsProjectManager)
        Dim myZone As clsIDFZone
        For Each Inf As clsIDFInfiltration In PM.IDF.Infiltrations
            If Inf.ZoneIndex <> -3000 Then
                myZone = PM.IDF.Zones(Inf.ZoneIndex)
                Select Case LCase(Inf.DesFlowRateCalcMethod)
                    Case "flow/exteriorarea"
                        If myZone.ExposedSurfaceArea > 0 AndAlso Inf.FlowPerExtSurfArea > 0 Then
                            ' Example: 0.001 per unit of exposed area on 100 of exposed area in a
                            ' 300 volume zone gives 0.1 · 3600 / 300 = 1.2.
                            Inf.AirChangesPerHour = Inf.FlowPerExtSurfArea * myZone.ExposedSurfaceArea * (3600 / myZone.Volume)
                        Else
                            Inf.AirChangesPerHour = 0
                        End If
                    Case "flow/zone"
                        If Inf.DesFlowRate > 0 Then
                            Inf.AirChangesPerHour = Inf.DesFlowRate * (3600 / myZone.Volume)
                        Else
                            Inf.AirChangesPerHour = 0
                        End If
                    Case "flow/exteriorwallarea"
                        If myZone.ExposedWallArea > 0 AndAlso Inf.FlowPerExtSurfArea > 0 Then
                            Inf.AirChangesPerHour = Inf.FlowPerExtSurfArea * myZone.ExposedWallArea * (3600 / myZone.Volume)
                        Else
                            Inf.AirChangesPerHour = 0
                        End If
                    Case "airchanges/hour"
                        If Inf.AirChangesPerHour < 0 Then Inf.AirChangesPerHour = 0
                    Case "flow/area"
                        If myZone.Area > 0 AndAlso Inf.FlowPerFloorArea > 0 Then
                            Inf.AirChangesPerHour = Inf.FlowPerFloorArea * myZone.Area * (3600 / myZone.Volume)
                        Else
                            Inf.AirChangesPerHour = 0
                        End If
                    Case Else
                        ErrorAndExit(PM, FmtStr("FMT_UnrecognisedCalcMethod", Inf.DesFlowRateCalcMethod), "0068")
                End Select
            End If
        Next
    End Sub

    ''' <summary>
    ''' Zones whose volume is -1 get floor area times ceiling height, or, with no positive ceiling
    ''' height, floor area times the height range from FPCalculateZoneAltRanges; the method used is
    ''' noted in the description. Example: area 50 with a range of 0 to 3 gives 150.
    ''' </summary>
    Public Sub FPCalculateMissingZoneVols(ByVal PM As clsProjectManager)
        For Each myZone As clsIDFZone In PM.IDF.Zones
            If myZone.Volume = -1 Then
                If myZone.CeilingHeight <= 0 Then
                    myZone.Volume = myZone.Area * (myZone.MaxZ - myZone.MinZ)
                    myZone.OurDescription = LinkStrings(myZone.OurDescription, FmtStr("STR_VolCalcFloorAreaAltRange"))
                Else
                    myZone.Volume = myZone.Area * myZone.CeilingHeight
                    myZone.OurDescription = LinkStrings(myZone.OurDescription, FmtStr("STR_VolCalcFloorAreaCeilingHeight"))
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Resolves each humidistat's zone and limit schedules and points the zone's HumidistatIndex at
    ''' it; a zone named by several humidistats keeps the last.
    ''' </summary>
    Public Sub ProcessHumidistat(ByVal PM As clsProjectManager)
        '
        'Issue remains is whether to reestablish all to not assigned or just look it in the zone humidstat for the specific dates.
        'Choose the latter for to keep things simple.
        '
        Dim myH As clsIDFHumidistat
        For idxH As Long = 0 To PM.IDF.Humidistats.Count - 1
            myH = PM.IDF.Humidistats(idxH)
            myH.ZoneIndex = ZoneNameToIndex(PM, myH.ZoneName)
            ' An empty schedule name gives -1, which PrepareInternalConditions compares directly
            ' with each set's stored index.
            If myH.LowerLimSchedName = "" Then
                myH.LowerLimSchedIndex = -1
            Else
                myH.LowerLimSchedIndex = AnnualSchedNameToIndex(PM, myH.LowerLimSchedName)
            End If
            If myH.UpperLimSchedName = "" Then
                myH.UpperLimSchedIndex = -1
            Else
                myH.UpperLimSchedIndex = AnnualSchedNameToIndex(PM, myH.UpperLimSchedName)
            End If
            PM.IDF.Zones(myH.ZoneIndex).HumidistatIndex = idxH
        Next
    End Sub

    ''' <summary>
    ''' Keeps any one construction or frame from serving both surfaces with condition 2 or 3 and
    ''' other surfaces. The first use fixes a construction's side; a later use on the other side
    ''' redirects the surface to a copy, reusing one made earlier in this call if its name matches,
    ''' and renames the original with the opposite prefix. Constructions are handled for opaque
    ''' surfaces, then windows judged by their parent's condition, then frames.
    ''' </summary>
    Public Sub FPResolveAdditionalHeatTransfer(ByVal PM As clsProjectManager)
        Dim dcount As Long 'Number of constructions which the decision has yet to be made if they exist or not
        Dim idxDC As Long 'index of dcounter
        Dim rev As Boolean 'establishes if the reverse description was found
        Dim xIndex As Long
        Dim myF As clsIDFFenestrationSurface
        Dim myS As clsIDFSurface
        Dim myC As clsIDFConstruction
        Dim myC2 As clsIDFConstruction
        Dim myFrame As clsIDFFrame
        Dim myFrame2 As clsIDFFrame
        Dim PriorNumber As Long

        ' Copies are appended after PriorNumber, so alias searches look only at constructions made
        ' during this call.
        PriorNumber = PM.IDF.Constructions.Count

        idxDC = 0

        'First deal with main constructions
        For Each idxS As clsIDFSurface In PM.IDF.Surfaces
            If idxS.ConstructionIndex <> -789 Then
                myC = PM.IDF.Constructions(idxS.ConstructionIndex)
                If idxS.OBoundaryCondition = 2 OrElse idxS.OBoundaryCondition = 3 Then
                    ' AddHtResolved means an earlier surface has already fixed the construction's
                    ' side.
                    If myC.AddHtResolved Then
                        If Not (myC.IsExposedOrGround) Then
                            'Check to see if the counter alias construction
                            dcount = PM.IDF.Constructions.Count - 1
                            rev = False
                            idxDC = PriorNumber
                            Do Until idxDC > dcount
                                ' The surface's construction name is prefixed and compared with
                                ' the copies' names. Example: construction C first used
                                ' internally, then on an exposed surface, gets a copy named
                                ' FMT_Ext of C, and the original becomes FMT_Int of C; a later
                                ' exposed surface with C finds the copy.
                                If FmtStr("FMT_Ext", idxS.ConstructionName) = PM.IDF.Constructions(idxDC).Name Then
                                    idxS.ConstructionIndex = idxDC
                                    rev = True
                                End If
                                idxDC = idxDC + 1
                            Loop
                            If rev = False Then
                                myC2 = New clsIDFConstruction
                                CopyConstrForAHT(myC, myC2, True)
                                xIndex = PM.IDF.Constructions.Count
                                PM.IDF.Constructions.Add(myC2)
                                idxS.ConstructionIndex = xIndex
                                ' The original is renamed only after the copy is made, so the
                                ' copy's name is built from the unprefixed name.
                                myC.Name = FmtStr("FMT_Int", myC.Name)
                            End If
                        End If
                    Else
                        ' The first use, on a surface with condition 2 or 3, fixes the
                        ' construction as exposed.
                        myC.IsExposedOrGround = True : myC.AddHtResolved = True
                    End If
                Else
                    If myC.AddHtResolved Then
                        If myC.IsExposedOrGround Then
                            'Check to see if the counter alias construction
                            dcount = PM.IDF.Constructions.Count - 1
                            rev = False
                            idxDC = PriorNumber
                            Do Until idxDC > dcount
                                If FmtStr("FMT_Int", idxS.ConstructionName) = PM.IDF.Constructions(idxDC).Name Then
                                    idxS.ConstructionIndex = idxDC
                                    rev = True
                                End If
                                idxDC = idxDC + 1
                            Loop
                            If rev = False Then
                                myC2 = New clsIDFConstruction
                                CopyConstrForAHT(myC, myC2, False)
                                xIndex = PM.IDF.Constructions.Count
                                PM.IDF.Constructions.Add(myC2)
                                idxS.ConstructionIndex = xIndex
                                myC.Name = FmtStr("FMT_Ext", myC.Name)

                            End If
                        End If
                    Else
                        ' The first use on any other surface fixes the construction as internal.
                        myC.AddHtResolved = True : myC.IsExposedOrGround = False
                    End If
                End If
            End If
        Next

        'Second deal with fenestration constructions
        For Each myF In PM.IDF.FenestrationSurfaces
            ' Windows follow the same steps, judged by their parent surface's boundary condition.
            If myF.ConstructionIndex <> -789 Then
                myC = PM.IDF.Constructions(myF.ConstructionIndex)
                myS = myF.ParentSurface(PM)
                If myS.OBoundaryCondition = 2 OrElse myS.OBoundaryCondition = 3 Then
                    If myC.AddHtResolved Then
                        If Not (myC.IsExposedOrGround) Then
                            'Check to see if the counter alias construction
                            dcount = PM.IDF.Constructions.Count - 1
                            rev = False
                            idxDC = PriorNumber
                            Do Until idxDC > dcount
                                If FmtStr("FMT_Ext", myF.ConstructionName) = PM.IDF.Constructions(idxDC).Name Then
                                    myF.ConstructionIndex = idxDC
                                    rev = True
                                End If
                                idxDC = idxDC + 1
                            Loop
                            If rev = False Then
                                'Create alias construction
                                myC2 = New clsIDFConstruction
                                CopyConstrForAHT(myC, myC2, True)
                                xIndex = PM.IDF.Constructions.Count
                                PM.IDF.Constructions.Add(myC2)
                                myF.ConstructionIndex = xIndex
                                myC.Name = FmtStr("FMT_Int", myC.Name)


                            End If
                        End If
                    Else
                        myC.IsExposedOrGround = True : myC.AddHtResolved = True
                    End If
                Else
                    If myC.AddHtResolved Then
                        If myC.IsExposedOrGround Then
                            'Check to see if the counter alias construction
                            dcount = PM.IDF.Constructions.Count - 1
                            rev = False
                            idxDC = PriorNumber
                            Do Until idxDC > dcount
                                If FmtStr("FMT_Int", myF.ConstructionName) = PM.IDF.Constructions(idxDC).Name Then
                                    myF.ConstructionIndex = idxDC
                                    rev = True
                                End If
                                idxDC = idxDC + 1
                            Loop
                            If rev = False Then
                                'Create alias construction
                                myC2 = New clsIDFConstruction
                                CopyConstrForAHT(myC, myC2, False)
                                xIndex = PM.IDF.Constructions.Count
                                PM.IDF.Constructions.Add(myC2)
                                myF.ConstructionIndex = xIndex
                                myC.Name = FmtStr("FMT_Ext", myC.Name)

                            End If
                        End If
                    Else
                        myC.AddHtResolved = True : myC.IsExposedOrGround = False
                    End If
                End If
            End If
        Next
        'Third deal with frame constructions
        If PM.IDF.Frames.Count > 0 Then
            ' Frames search the whole frame list for an alias rather than only the frames added
            ' here.
            For Each myF In PM.IDF.FenestrationSurfaces
                If myF.FrameAndDividerName <> "" Then
                    myS = myF.ParentSurface(PM)
                    myFrame = PM.IDF.Frames(myF.FrameAndDividerIndex)
                    If myS.OBoundaryCondition = 2 OrElse myS.OBoundaryCondition = 3 Then
                        If myFrame.AHTResolved Then
                            If Not (myFrame.IsExposed) Then
                                'Check to see if the counter alias construction was found
                                rev = False
                                dcount = PM.IDF.Frames.Count - 1
                                For xki = 0 To dcount
                                    If PM.IDF.Frames(xki).Name = FmtStr("FMT_Ext", myF.FrameAndDividerName) Then
                                        myF.FrameAndDividerIndex = xki : rev = True
                                    End If
                                Next
                                If Not (rev) Then
                                    'Create alias construction
                                    myFrame2 = New clsIDFFrame
                                    myFrame2.AHTResolved = True
                                    myFrame2.FrameConductance = myFrame.FrameConductance
                                    myFrame2.FrameEmissivity = myFrame.FrameEmissivity
                                    myFrame2.FrameSolarAbs = myFrame.FrameSolarAbs
                                    myFrame2.FrameVisibleAbs = myFrame.FrameVisibleAbs
                                    myFrame2.FrameWidth = myFrame.FrameWidth
                                    myFrame2.IsExposed = True

                                    myFrame2.Name = FmtStr("FMT_Ext", myFrame.Name)
                                    ' dcount + 1 equals the frame count before Add, the index the
                                    ' new frame receives.
                                    myF.FrameAndDividerIndex = dcount + 1
                                    PM.IDF.Frames.Add(myFrame2)
                                    myFrame.Name = FmtStr("FMT_Int", myFrame.Name)
                                End If
                            End If
                        Else
                            myFrame.IsExposed = True : myFrame.AHTResolved = True
                        End If
                    Else
                        If myFrame.AHTResolved Then
                            If myFrame.IsExposed Then
                                'Check to see if the counter alias construction was found
                                rev = False
                                dcount = PM.IDF.Frames.Count - 1
                                For xki = 0 To dcount
                                    If PM.IDF.Frames(xki).Name = FmtStr("FMT_Int", myF.FrameAndDividerName) Then
                                        myF.FrameAndDividerIndex = xki : rev = True
                                    End If
                                Next
                                If Not (rev) Then
                                    myFrame2 = New clsIDFFrame
                                    myFrame2.AHTResolved = True
                                    myFrame2.FrameConductance = myFrame.FrameConductance
                                    myFrame2.FrameEmissivity = myFrame.FrameEmissivity
                                    myFrame2.FrameSolarAbs = myFrame.FrameSolarAbs
                                    myFrame2.FrameVisibleAbs = myFrame.FrameVisibleAbs
                                    myFrame2.FrameWidth = myFrame.FrameWidth
                                    myFrame2.IsExposed = False
                                    myFrame2.Name = FmtStr("FMT_Int", myFrame.Name)
                                    ' The count is read before Add, giving the new frame's index.
                                    myF.FrameAndDividerIndex = PM.IDF.Frames.Count
                                    PM.IDF.Frames.Add(myFrame2)
                                    myFrame.Name = FmtStr("FMT_Ext", myFrame.Name)

                                End If
                            End If
                        Else
                            myFrame.AHTResolved = True : myFrame.IsExposed = False
                        End If
                    End If
                End If
            Next
        End If

    End Sub


    ''' <summary>
    ''' Fills CopyConstr with OrigConstr's layers (names and indices in order) and glass flag, names
    ''' it with the FMT_Ext or FMT_Int prefix, and marks it resolved, used and on the side
    ''' CopyIsExternal gives.
    ''' </summary>
    Public Sub CopyConstrForAHT(ByVal OrigConstr As clsIDFConstruction, ByRef CopyConstr As clsIDFConstruction, ByVal CopyIsExternal As Boolean)
        'This is only called within FPResolveAdditionalHeatTransfer
        If CopyIsExternal Then
            CopyConstr.Name = FmtStr("FMT_Ext", OrigConstr.Name)
        Else
            CopyConstr.Name = FmtStr("FMT_Int", OrigConstr.Name)
        End If
        CopyConstr.AddHtResolved = True
        CopyConstr.IsExposedOrGround = CopyIsExternal
        CopyConstr.IsGlass = OrigConstr.IsGlass
        CopyConstr.IsUsed = True
        For mc1 = 0 To OrigConstr.MaterialName.Count - 1
            CopyConstr.MaterialName.Add(OrigConstr.MaterialName(mc1))
            CopyConstr.MaterialIndex.Add(OrigConstr.MaterialIndex(mc1))
        Next
    End Sub

    ''' <summary>
    ''' Combines each people entry's number-of-people and activity schedules into one hourly product
    ''' schedule, tagged [1, number-of-people index, activity index] so entries sharing both
    ''' schedules reuse it, and sets GainPerPerson to the activity schedule's peak. Example: an hour
    ''' with fraction 0.5 and activity 120 gives 60.
    ''' </summary>
    Public Sub FPGenerateOverallOccScheds(ByVal PM As clsProjectManager)
        Dim cnt As Long
        Dim ident As Long
        Dim myP As clsIDFPeople
        Dim num As Long

        Dim foundsw As Boolean
        Dim aschedule As clsIDFAnnualSchedule
        Dim vsched1 As clsIDFAnnualSchedule 'nop
        Dim vsched2 As clsIDFAnnualSchedule 'actlevel
        Dim newasched As clsIDFAnnualSchedule

        For Each myP In PM.IDF.People
            ident = PM.IDF.AnnualSchedules.Count
            cnt = 0
            foundsw = False
            Do Until cnt >= ident OrElse foundsw = True
                aschedule = PM.IDF.AnnualSchedules(cnt)
                ' A match needs tag 1 and both schedule indices equal, in the same order.
                If aschedule.Identifiers(0) = 1 Then
                    If aschedule.Identifiers(1) = myP.NOPSchedIndex AndAlso aschedule.Identifiers(2) = myP.ActLevelSchedIndex Then
                        foundsw = True
                        myP.OverallPeopleScheduleIndex = cnt
                        myP.GainPerPerson = PM.IDF.AnnualSchedules(myP.ActLevelSchedIndex).MaxValue
                    End If
                End If
                cnt += 1
            Loop
            If foundsw = False Then
                vsched1 = PM.IDF.AnnualSchedules(myP.NOPSchedIndex)
                vsched2 = PM.IDF.AnnualSchedules(myP.ActLevelSchedIndex)
                newasched = New clsIDFAnnualSchedule
                newasched.Identifiers.Add(1)
                newasched.Identifiers.Add(myP.NOPSchedIndex)
                newasched.Identifiers.Add(myP.ActLevelSchedIndex)
                newasched.Name = vsched1.Name & " and " & vsched2.Name
                ' Hour 0 seeds the peak and the value that later hours are compared with for the
                ' all-identical flag.
                newasched(0) = vsched1(0) * vsched2(0)
                newasched.MaxValue = newasched(0)
                newasched.AllValuesIdentical = True
                For num = 1 To 8759
                    newasched(num) = vsched1(num) * vsched2(num)
                    If newasched(num) > newasched.MaxValue Then
                        newasched.MaxValue = newasched(num)
                    End If
                    If newasched(num) <> newasched(0) Then newasched.AllValuesIdentical = False
                Next
                PM.IDF.AnnualSchedules.Add(newasched)
                myP.OverallPeopleScheduleIndex = ident
                myP.GainPerPerson = vsched2.MaxValue
            End If
        Next
    End Sub

    ''' <summary>
    ''' For each zone, sums each infiltration entry's schedule value times its ACH into one hourly
    ''' schedule, tagged [2, count, infiltration indices...] and reused when an existing schedule of
    ''' equal count lists entries with ACH within 0.001 and the same schedule, position by position.
    ''' Example: two entries of 0.5 ACH, one scheduled at 1 all day and one at 0 at night, give 1.0
    ''' by day and 0.5 at night. Zones without infiltration get -1.
    ''' </summary>
    Public Sub FPGenerateOverallInfScheds(ByVal PM As clsProjectManager)
        Dim cnt As Long
        Dim ident As Long
        Dim ep As Long
        Dim tsum As Single
        Dim tsum2 As Single
        Dim foundsw As Boolean
        Dim foundsw2 As Boolean
        Dim myZone As clsIDFZone
        Dim aschedule As clsIDFAnnualSchedule
        Dim inf1 As clsIDFInfiltration
        Dim inf2 As clsIDFInfiltration
        Dim newasched As clsIDFAnnualSchedule
        Dim infiltrationcount As Long = PM.IDF.Infiltrations.Count - 1
        Dim num As Long
        Dim EqArray() As Long
        For idxz As Long = 0 To PM.IDF.Zones.Count - 1
            myZone = PM.IDF.Zones(idxz)
            foundsw = False
            cnt = 0
            Do Until cnt > infiltrationcount OrElse foundsw
                inf1 = PM.IDF.Infiltrations(cnt)
                If inf1.ZoneIndex = idxz Then
                    foundsw = True
                End If
                cnt += 1
            Loop
            If foundsw = False Then
                myZone.InfiltrationSchedIndex = -1
            Else
                ReDim Preserve EqArray(1)
                EqArray(0) = 2
                EqArray(1) = 0
                'fill this array up based on the infiltration present in the zone
                For cnt = 0 To infiltrationcount
                    If PM.IDF.Infiltrations(cnt).ZoneIndex = idxz Then
                        ' Each match grows the array by one and writes at position count + 1.
                        ' Example: infiltrations 2 and 5 in the zone give [2, 2, 2, 5].
                        ReDim Preserve EqArray(EqArray(1) + 2)
                        EqArray(1) += 1
                        EqArray(EqArray(1) + 1) = cnt
                    End If
                Next

                ident = 0
                foundsw = False
                ep = PM.IDF.AnnualSchedules.Count
                Do Until ident >= ep OrElse foundsw
                    aschedule = PM.IDF.AnnualSchedules(ident)
                    If aschedule.Identifiers(0) = 2 AndAlso aschedule.Identifiers(1) = EqArray(1) Then
                        'validate that the schedules are the same
                        foundsw2 = False
                        ' Every position is compared, and any mismatch keeps the candidate from
                        ' being reused.
                        For cnt = 2 To EqArray(1) + 1
                            inf1 = PM.IDF.Infiltrations(aschedule.Identifiers(cnt))
                            inf2 = PM.IDF.Infiltrations(EqArray(cnt))
                            If IsWithin(0.001, inf1.AirChangesPerHour, inf2.AirChangesPerHour) = False Then
                                foundsw2 = True
                            ElseIf inf1.SchedIndex <> inf2.SchedIndex Then
                                foundsw2 = True
                            End If
                        Next
                        If foundsw2 = False Then
                            foundsw = True
                            myZone.InfiltrationSchedIndex = ident
                        End If
                    End If
                    ident += 1
                Loop

                If foundsw = False Then
                    newasched = New clsIDFAnnualSchedule
                    newasched.Identifiers.Add(2) 'indicates that this is the start of an infiltration annual schedule
                    newasched.Identifiers.Add(EqArray(1))
                    'assemble the constituents
                    For cnt = 2 To EqArray(1) + 1
                        newasched.Name = LinkStrings(newasched.Name, PM.IDF.Infiltrations(EqArray(cnt)).Name)
                        newasched.Identifiers.Add(EqArray(cnt))
                    Next

                    foundsw2 = False
                    tsum = 0
                    For cnt = 2 To EqArray(1) + 1
                        inf1 = PM.IDF.Infiltrations(EqArray(cnt))
                        aschedule = PM.IDF.AnnualSchedules(inf1.SchedIndex)
                        tsum += aschedule(0) * inf1.AirChangesPerHour
                    Next
                    For num = 0 To 8759
                        tsum2 = 0
                        For cnt = 2 To EqArray(1) + 1
                            inf1 = PM.IDF.Infiltrations(EqArray(cnt))
                            aschedule = PM.IDF.AnnualSchedules(inf1.SchedIndex)
                            tsum2 += aschedule(num) * inf1.AirChangesPerHour
                        Next
                        newasched(num) = tsum2
                        ' tsum starts as hour 0's total and becomes the running peak stored as
                        ' MaxValue.
                        If tsum2 <> tsum Then foundsw2 = True
                        If tsum2 > tsum Then tsum = tsum2
                    Next
                    newasched.MaxValue = tsum
                    If foundsw2 Then
                        newasched.AllValuesIdentical = False
                    Else

                        newasched.AllValuesIdentical = True
                    End If

                    PM.IDF.AnnualSchedules.Add(newasched)
                    ' ep was read before Add, so it is the new schedule's index.
                    myZone.InfiltrationSchedIndex = ep
                End If
            End If
        Next
    End Sub


    ''' <summary>
    ''' Gives each zone an internal condition set in PM.IDF.TBDICs, reusing the first existing set
    ''' whose infiltration, lighting, occupancy, equipment, thermostat and humidistat fields all
    ''' match the zone's, and otherwise appending a new set named by its position counted from 1.
    ''' Rates are compared through IsWithin at 0.01; indices and fractions are compared exactly.
    ''' </summary>
    Public Sub PrepareInternalConditions(ByVal PM As clsProjectManager)
        Dim ep As Long
        Dim icCount As Long
        Dim Val As Boolean

        Dim myLight As clsIDFLights
        Dim myPeople As clsIDFPeople
        Dim myH As clsIDFHumidistat
        Dim myZC As clsIDFThermostatZC
        Dim myICs As clsIDFTBDInternalCondition
        Dim tICs As clsIDFTBDInternalCondition
        For Each z As clsIDFZone In PM.IDF.Zones
            'Allocate the internal condition set to the zone, reusing a matching set where one exists
            icCount = PM.IDF.TBDICs.Count
            Val = False
            ep = 0
            ' Val is set True for each candidate and cleared by the first differing field; the
            ' loop ends at the first candidate that stays True, after setting z.TBDICIndex.
            Do Until ep >= icCount OrElse Val
                Val = True
                myICs = PM.IDF.TBDICs(ep)
                ' Missing items are held as -1 on both sides, so a zone without lights matches
                ' only a set without a lighting schedule.
                If z.InfiltrationSchedIndex <> myICs.InfiltrationIndex Then Val = False
                If Val Then
                    If z.LightsIndex = -1 Then
                        If myICs.LightingScheduleIndex <> -1 Then
                            Val = False
                        End If
                    Else
                        myLight = PM.IDF.Lights(z.LightsIndex)
                        If myLight.SchedIndex <> myICs.LightingScheduleIndex Then
                            Val = False
                        ElseIf Not IsWithin(0.01, myLight.WattsPerFloorArea, myICs.LightingWattsPerArea) Then
                            Val = False
                        ElseIf myLight.FractionRadiant <> myICs.LightingRadiantProp Then
                            Val = False
                        End If
                    End If
                End If
                If Val Then
                    If z.PeopleIndex = -1 Then
                        If myICs.OccupancyScheduleIndex <> -1 Then
                            Val = False
                        End If
                    Else
                        myPeople = PM.IDF.People(z.PeopleIndex)
                        If myPeople.OverallPeopleScheduleIndex <> myICs.OccupancyScheduleIndex Then
                            Val = False
                        ElseIf Not IsWithin(0.01, myPeople.PeoplePerFloorArea, myICs.OccupancyPeoplePerArea) Then
                            Val = False
                        ElseIf myPeople.FractionRadiant <> myICs.OccupancyRadiantProp Then
                            Val = False
                        ElseIf myPeople.SensHeatFraction <> 1 - myICs.OccupancyFractionLatent Then
                            Val = False
                        ElseIf Not IsWithin(0.01, myPeople.GainPerPerson, myICs.OccupancyMetabolicRate) Then
                            Val = False
                        End If
                    End If
                End If
                If Val Then
                    If z.EquipSensSchedIndex = -1 Then
                        If myICs.EquipmentSensibleScheduleIndex <> -1 Then Val = False
                    Else
                        'equipment sensible scedule index not equal to the temp
                        If z.EquipSensSchedIndex <> myICs.EquipmentSensibleScheduleIndex Then
                            Val = False
                            'equipment latent scednle index not equal
                        ElseIf z.EquipLatSchedIndex <> myICs.EquipmentLatentScheduleIndex Then
                            Val = False
                        ElseIf Not IsWithin(0.01, z.EquipRadFraction, myICs.EquipmentRadiantProp) Then
                            Val = False
                        End If
                    End If
                End If
                If Val Then
                    If z.ThermZCIndex = -1 Then
                        If myICs.ThermostatLLScheduleIndex <> -1 OrElse myICs.ThermostatULScheduleIndex <> -1 Then Val = False
                    Else
                        myZC = PM.IDF.ThermostatZCs(z.ThermZCIndex)
                        If myZC.HeatSchedIndex <> myICs.ThermostatLLScheduleIndex Then
                            Val = False
                        ElseIf myZC.CoolSchedIndex <> myICs.ThermostatULScheduleIndex Then
                            Val = False
                        End If
                    End If
                End If
                If Val Then
                    If z.HumidistatIndex = -1 Then
                        If myICs.HumidistatLLScheduleIndex <> -1 OrElse myICs.HumidistatULScheduleIndex <> -1 Then Val = False
                    Else
                        myH = PM.IDF.Humidistats(z.HumidistatIndex)
                        If myH.LowerLimSchedIndex <> myICs.HumidistatLLScheduleIndex Then
                            Val = False
                        ElseIf myH.UpperLimSchedIndex <> myICs.HumidistatULScheduleIndex Then
                            Val = False
                        End If
                    End If
                End If
                If Val = True Then z.TBDICIndex = ep
                ep += 1
            Loop
            ' Val is also False when the list was empty and the loop never ran.
            If Val = False Then
                tICs = New clsIDFTBDInternalCondition
                ' The name uses icCount + 1, so the first set is number 1, and icCount is the new
                ' set's index.
                tICs.Name = FmtStr("FMT_Condition", icCount + 1)
                tICs.InfiltrationIndex = z.InfiltrationSchedIndex
                If z.LightsIndex = -1 Then
                    tICs.LightingScheduleIndex = -1
                Else
                    myLight = PM.IDF.Lights(z.LightsIndex)
                    tICs.LightingRadiantProp = myLight.FractionRadiant
                    tICs.LightingScheduleIndex = myLight.SchedIndex
                    tICs.LightingWattsPerArea = myLight.WattsPerFloorArea
                End If
                If z.PeopleIndex = -1 Then
                    tICs.OccupancyScheduleIndex = -1
                Else
                    myPeople = PM.IDF.People(z.PeopleIndex)
                    tICs.OccupancyFractionLatent = 1 - myPeople.SensHeatFraction
                    tICs.OccupancyMetabolicRate = myPeople.GainPerPerson
                    tICs.OccupancyPeoplePerArea = myPeople.PeoplePerFloorArea
                    tICs.OccupancyRadiantProp = myPeople.FractionRadiant
                    tICs.OccupancyScheduleIndex = myPeople.OverallPeopleScheduleIndex
                End If
                If z.EquipSensSchedIndex = -1 Then
                    tICs.EquipmentSensibleScheduleIndex = -1
                    tICs.EquipmentLatentScheduleIndex = -1
                Else
                    tICs.EquipmentSensibleScheduleIndex = z.EquipSensSchedIndex
                    tICs.EquipmentLatentScheduleIndex = z.EquipLatSchedIndex
                    tICs.EquipmentRadiantProp = z.EquipRadFraction
                End If
                If z.ThermZCIndex = -1 Then
                    tICs.ThermostatLLScheduleIndex = -1
                    tICs.ThermostatULScheduleIndex = -1
                Else
                    myZC = PM.IDF.ThermostatZCs(z.ThermZCIndex)
                    tICs.ThermostatLLScheduleIndex = myZC.HeatSchedIndex
                    tICs.ThermostatULScheduleIndex = myZC.CoolSchedIndex
                End If
                If z.HumidistatIndex = -1 Then
                    tICs.HumidistatLLScheduleIndex = -1
                    tICs.HumidistatULScheduleIndex = -1
                Else
                    myH = PM.IDF.Humidistats(z.HumidistatIndex)
                    tICs.HumidistatLLScheduleIndex = myH.LowerLimSchedIndex
                    tICs.HumidistatULScheduleIndex = myH.UpperLimSchedIndex
                End If
                PM.IDF.TBDICs.Add(tICs)
                z.TBDICIndex = icCount
            End If
        Next
    End Sub


    ''' <summary>
    ''' Resolves day schedule names for slots 0 to 8 of each week schedule through
    ''' DaySchedNameToIndex.
    ''' </summary>
    Public Sub ProcessWeekSchedOther(ByVal PM As clsProjectManager)
        For Each ws As clsIDFWeekScheduleOther In PM.IDF.WeekSchedOther
            Dim schedDayIndex As Long = 0
            Do
                ' With split weekdays the shared weekday slot 0 is skipped, matching
                ' FPHourlyValuesForSchedules, which then never reads it.
                If PM.IDF.SplitWeekdays AndAlso schedDayIndex = 0 Then schedDayIndex += 1
                DaySchedNameToIndex(PM, ws, schedDayIndex)
                schedDayIndex += 1
            Loop Until schedDayIndex > 8
        Next
    End Sub

    ''' <summary>
    ''' Multiplies each listed zone's multiplier by its group's list multiplier; multipliers below 2
    ''' are replaced rather than multiplied. Example: a zone at 3 in a group of 4 ends at 12, and a
    ''' zone at 1 ends at 4; a zone in two groups receives both factors.
    ''' </summary>
    Public Sub FPZoneMultipliersFromGroups(ByVal PM As clsProjectManager)
        Dim myZG As clsIDFZoneGroup
        Dim myZL As clsIDFZoneList
        For Each myZG In PM.IDF.ZoneGroups
            myZL = PM.IDF.ZoneLists(myZG.ZoneListIndex)
            For Each myZoneInd As Integer In myZL.ZoneIndex
                With PM.IDF.Zones(myZoneInd)
                    If .Multiplier >= 2 Then
                        .Multiplier *= myZG.ZoneListMultiplier
                    Else
                        .Multiplier = myZG.ZoneListMultiplier
                    End If
                End With
            Next
        Next
    End Sub

    ''' <summary>
    ''' Appends each surface index to its parent zone's SurfaceIndex in list order, including
    ''' triangles added by splitting.
    ''' </summary>
    Public Sub SurfaceIndicesForZones(ByVal PM As clsProjectManager)
        For idxS As Long = 0 To PM.IDF.Surfaces.Count - 1
            PM.IDF.Surfaces(idxS).ParentZone(PM).SurfaceIndex.Add(idxS)
        Next
    End Sub

    ''' <summary>
    ''' Totals each zone's exposed wall widths as FacadeLength and copies that total to
    ''' ExposedPerimeter only when the zone also has a surface facing down (180) with condition 2;
    ''' otherwise ExposedPerimeter stays 0. Needs SurfaceIndex from SurfaceIndicesForZones. Example:
    ''' exposed walls 4 and 6 with such a floor give 10 for both.
    ''' </summary>
    Public Sub CalculateFacadeLengths(ByVal PM As clsProjectManager)
        Dim fl As Single
        For Each myZone As clsIDFZone In PM.IDF.Zones
            myZone.FacadeLength = 0
            myZone.ExposedPerimeter = 0
            Dim PerimeterFlag = False
            For Each idxS As Long In myZone.SurfaceIndex
                Dim mysurf As clsIDFSurface = PM.IDF.Surfaces(idxS)
                ' The zone's exposed walls (inclination 90, condition 3) add their width to
                ' FacadeLength. A wall with no positive width stops with error 0069.
                If mysurf.Inclination = 90 AndAlso mysurf.OBoundaryCondition = 3 Then
                    If mysurf.WallWidth <= 0 Then
                        ErrorAndExit(PM, FmtStr("FMT_FailedToAnalyseFacadeLengthZone", myZone.Name), "0069")
                    Else
                        fl = mysurf.WallWidth
                    End If
                    myZone.FacadeLength += fl
                ElseIf mysurf.Inclination = 180 AndAlso mysurf.OBoundaryCondition = 2 Then
                    PerimeterFlag = True
                End If
            Next
            ' The flag is set by any qualifying floor, whatever its position among the zone's
            ' surfaces.
            If PerimeterFlag Then
                myZone.ExposedPerimeter = myZone.FacadeLength
            End If
        Next
    End Sub

    ''' <summary>
    ''' Sets each lights entry's watts per floor area by its method: lightinglevel divides the level
    ''' by the zone's floor area, watts/area keeps the given value, and watts/person multiplies by
    ''' the density of the zone's PeopleIndex entry. Parked originals are skipped, and other methods
    ''' stop with 0107.
    ''' </summary>
    Public Sub FPCalculateLightsPerFloorArea(ByVal PM As clsProjectManager)
        Dim myZone As clsIDFZone
        Dim myLight As clsIDFLights
        Dim myPeople As clsIDFPeople
        For Each myLight In PM.IDF.Lights
            If myLight.ZoneIndex <> -1 Then
                myZone = PM.IDF.Zones(myLight.ZoneIndex)
                Select Case LCase(myLight.DesLvlCalcMethod)
                    Case "lightinglevel"
                        myLight.WattsPerFloorArea = myLight.LightingLevel / myZone.Area
                    Case "watts/area"
                        myLight.WattsPerFloorArea = myLight.WattsPerFloorArea

                    Case "watts/person"
                        myPeople = PM.IDF.People(myZone.PeopleIndex)
                        ' Example: 0.1 people per area at 100 per person gives 10 per area.
                        myLight.WattsPerFloorArea = myPeople.PeoplePerFloorArea * myLight.WattsPerPerson
                    Case Else
                        ErrorAndExit(PM, FmtStr("FMT_UnrecognisedCalcMethod", myLight.DesLvlCalcMethod), "0107")
                End Select
            End If
        Next
    End Sub

    Public Sub SchedValuesFromFile(ByVal PM As clsProjectManager, ByRef mySched As clsIDFAnnualSchedule)
        Dim FullPath As String = mySched.FilePath
        Dim FileLines() As String = IO.File.ReadAllLines(FullPath)
        Dim oneLineSplit() As String
        Dim FirstHour As Long = mySched.SkipRows
        Dim NextHour As Long = FirstHour + 8760
        Dim counter As Long = 0
        ' UBound is the last line's index, which has to reach FirstHour + 8759.
        If UBound(FileLines) < NextHour - 1 Then ErrorAndExit(PM, FmtStr("FMT_DataNotAvailableForAllHoursSched", mySched.Name), "0113")
        Do Until FirstHour >= NextHour
            oneLineSplit = Split(FileLines(FirstHour), ",")
            If (mySched.ColumnNo - 1) > UBound(oneLineSplit) Then ErrorAndExit(PM, FmtStr("FMT_DataMissingFromColumnSpecifiedSched", mySched.Name), "0114")
            Try
                ' The field string is converted on assignment; the Try turns a failed conversion
                ' into error 0168.
                mySched(counter) = oneLineSplit(mySched.ColumnNo - 1)
            Catch
                ' FirstHour + 1 reports the line number counted from 1.
                ErrorAndExit(PM, FmtStr("FMT_UnexpectedEntryInFileAt", IO.Path.GetFileName(FullPath), FirstHour + 1, mySched.ColumnNo, oneLineSplit(mySched.ColumnNo - 1)), "0168")
            End Try
            counter += 1

            FirstHour += 1
        Loop

    End Sub


    ''' <summary>
    ''' Estimates the sensible fraction of an occupant's heat output from metabolic rate mr at a
    ''' fixed air temperature ta of 20: a polynomial in mr and ta gives sensible heat, which is
    ''' divided by mr and clamped to 0 to 1. Example: mr 120 gives about 86.6, so about 0.72.
    ''' ProcessPeople passes 1 instead of calling this for a peak of 0.
    ''' </summary>
    Public Function SensPartFromMetRate(ByVal mr As Single)
        Dim ta As Single = 20
        Dim spf As Single = 6.461927F
        spf += 0.946892 * mr
        spf += 0.0000255737 * mr * mr
        spf += 7.139322 * ta
        spf -= 0.0627909 * ta * mr
        spf += 0.0000589172 * ta * mr * mr
        spf -= 0.19855 * ta * ta
        spf += 0.000940018 * ta * ta * mr
        spf -= 0.00000149532 * ta * ta * mr * mr
        ' mr is the divisor, so a call with 0 is kept out by ProcessPeople.
        spf /= mr
        If spf < 0 Then spf = 0
        If spf > 1 Then spf = 1
        Return spf
    End Function

    ''' <summary>
    ''' Splits a zone's largest surface while it holds more than 45 percent of the area of the
    ''' surfaces counted for that zone, checking the same zone again after every split and moving on
    ''' when the share falls or no split is possible. A zone counts its own surfaces and the
    ''' non-reverse surfaces whose OtherZoneIndex is that zone.
    ''' </summary>
    Private Sub ResolveMiscSurfaceIssues(ByVal PM As clsProjectManager)
        Dim largestSurfaceArea As Single
        Dim totalSurfaceArea As Single
        Dim largestSurface As clsIDFSurface
        Dim zoneMax As Integer = PM.IDF.Zones.Count - 1
        Dim idxZ As Integer = 0

        Do While idxZ <= zoneMax
            ' The list is rebuilt on each pass, so the trimmed surface and the new triangle are
            ' both counted.
            Dim mySurfaces = (From mySurf As clsIDFSurface In PM.IDF.Surfaces
                              Where mySurf.ParentZoneIndex = idxZ OrElse (Not (mySurf.IsTheReverseSide) AndAlso mySurf.OtherZoneIndex = idxZ)
                              Select mySurf).ToList
            largestSurfaceArea = 0
            totalSurfaceArea = 0
            largestSurface = Nothing
            For Each mySurf As clsIDFSurface In mySurfaces
                totalSurfaceArea += mySurf.SurfaceArea
                If mySurf.SurfaceArea > largestSurfaceArea Then
                    largestSurfaceArea = mySurf.SurfaceArea
                    largestSurface = mySurf
                End If
            Next
            'After a split the same zone is checked again
            If largestSurfaceArea > 0.45 * totalSurfaceArea AndAlso SplitLargeSurface(PM, largestSurface) Then Continue Do
            ' Example: surfaces of 50, 30 and 20 give 50 above 45 percent of 100, so the 50 is
            ' split and the zone is tested again before idxZ moves on.
            idxZ += 1
        Loop

    End Sub
    ''' <summary>
    ''' Cuts one triangular ear off a horizontal surface (inclination exactly 0 or 180) and adds it
    ''' as a new surface, returning True on success. Surfaces with condition 4 or 5, or hosting a
    ''' window, are left alone. The ear is found on a 2D form of the vertices, trying reversed order
    ''' if none is found; the ear vertex is dropped from the original, its area subtracted, and the
    ''' triangle gets a construction copy marked DuplicateForSplit that later splits of the same
    ''' construction reuse.
    ''' </summary>
    Private Function SplitLargeSurface(ByVal PM As clsProjectManager, ByVal Surf As clsIDFSurface) As Boolean

        Dim NewSurface As clsIDFSurface, CoordA() As Single, CoordB() As Single, CoordC() As Single
        Dim EarIndex2 As Integer
        Dim SurfaceArea As Single
        Dim vertex3 As Integer
        Dim Inclination As Single

        Select Case Surf.OBoundaryCondition
            Case 4, 5 : GoTo NoSplitAllowed
            Case Else
                ' A surface that hosts any window is not split.
                If PM.IDF.FenestrationSurfaces.Exists(Function(fs) fs.ParentSurface(PM) Is Surf) Then GoTo NoSplitAllowed
                If Not (Surf.Inclination = 0 OrElse Surf.Inclination = 180) Then GoTo NoSplitAllowed
        End Select

        ' NewSurface is built from Surf, then the three ear corners are inserted at the front of
        ' its vertex list below.
        NewSurface = New clsIDFSurface(Surf)
        ReDim CoordA(1), CoordB(1), CoordC(1)


        ' Ears are sought on a 2D form of the vertices, taken in Surf's orientation.
        Dim myPoly = TwoDPolyFromVH(PM, Surf.VH, Surf.Orientation, False)
        Dim EarFoundSw As Boolean = False
        Dim EarIndex As Integer
        For EarIndex = 0 To myPoly.NumVerts - 1
            EarFoundSw = IsPolygonEar(PM, myPoly, EarIndex, myPoly.AllowCoLocation)
            If EarFoundSw Then Exit For
        Next
        If Not (EarFoundSw) Then
            myPoly.Reverse()
            For EarIndex = 0 To myPoly.NumVerts - 1
                EarFoundSw = IsPolygonEar(PM, myPoly, EarIndex, myPoly.AllowCoLocation)
                If EarFoundSw Then Exit For
            Next
            If EarFoundSw = False Then
                SplitLargeSurface = False
                Exit Function
            Else
                ' Reversal flips positions, so ear k in reversed order is vertex NumVerts - k - 1
                ' of Surf.VH. Example: with 5 vertices, ear 1 after reversal is vertex 3.
                EarIndex2 = myPoly.NumVerts - EarIndex - 1
            End If
        Else
            EarIndex2 = EarIndex
        End If

        ' The triangle's area comes from the 2D ear and its two neighbours.
        CoordA = myPoly.GetPoint(EarIndex - 1)
        CoordB = myPoly.GetPoint(EarIndex)
        CoordC = myPoly.GetPoint(EarIndex + 1)
        SurfaceArea = TriangleAreaFromCoords(CoordA, CoordB, CoordC)

        ' Each insert goes to position 0, so the triangle ends ordered previous, next, ear;
        ' neighbour indices wrap at both ends of Surf.VH.
        NewSurface.VH.InsertVertex(0, Surf.VH(EarIndex2, 0), Surf.VH(EarIndex2, 1), Surf.VH(EarIndex2, 2))
        vertex3 = EarIndex2 + 1
        If vertex3 = Surf.VH.NumVerts Then vertex3 = 0
        NewSurface.VH.InsertVertex(0, Surf.VH(vertex3, 0), Surf.VH(vertex3, 1), Surf.VH(vertex3, 2))
        vertex3 = EarIndex2 - 1
        If vertex3 < 0 Then vertex3 = Surf.VH.NumVerts - 1
        NewSurface.VH.InsertVertex(0, Surf.VH(vertex3, 0), Surf.VH(vertex3, 1), Surf.VH(vertex3, 2))
        ' Dropping the ear vertex leaves Surf as the polygon without that triangle.
        Surf.VH.DropVertex(EarIndex2, False)
        Surf.SurfaceArea -= SurfaceArea
        NewSurface.SurfaceArea = SurfaceArea

        Inclination = AnglesAndArea(PM, NewSurface.VH, False)(1)
        ' If the triangle's measured inclination differs from the copied one by more than 0.1, its
        ' first and third corners are swapped to reverse its winding.
        If Not (IsWithin(0.1, Inclination, NewSurface.Inclination)) Then
            Dim vh As New clsIDFVertexHolder
            vh.CopyVH(NewSurface.VH)
            NewSurface.VH.AbsorbCoords(0, vh(2, 0), vh(2, 1), vh(2, 2))
            NewSurface.VH.AbsorbCoords(2, vh(0, 0), vh(0, 1), vh(0, 2))
        End If


        PM.IDF.Surfaces.Add(NewSurface)
        Surf.PlanPerimeter = PlanPerimeter(Surf.VH, Surf.Inclination)
        NewSurface.PlanPerimeter = PlanPerimeter(NewSurface.VH, NewSurface.Inclination)

        Dim SearchCloned = False

        'Find or create a duplicate of the construction for the split off part of the surface
        For Each MyC As clsIDFConstruction In PM.IDF.Constructions
            ' Any DuplicateForSplit construction whose name contains the surface's construction
            ' name is reused, the last such one in the list when several match.
            If MyC.DuplicateForSplit Then
                If MyC.Name.Contains(Surf.ConstructionName) Then
                    SearchCloned = True
                    NewSurface.ConstructionName = MyC.Name
                    NewSurface.ConstructionIndex = ConstructionNameToIndex(PM, MyC.Name, False)
                End If
            End If
        Next

        If SearchCloned = False Then
            ' With none found, a duplicate of the original construction is named FMT_Duplicate of
            ' it, logged and appended; its index is the new last position.
            Dim myCl = New clsIDFConstruction(PM.IDF.Constructions(Surf.ConstructionIndex), False)
            myCl.DuplicateForSplit = True
            myCl.Name = FmtStr("FMT_Duplicate", Surf.ConstructionName)
            AddCommentToLogFile(PM, FmtStr("FMT_SurfaceWithConstructionWasSplit", Surf.ConstructionName))
            PM.IDF.Constructions.Add(myCl)
            NewSurface.ConstructionName = myCl.Name
            NewSurface.ConstructionIndex = PM.IDF.Constructions.Count - 1
        End If

        SplitLargeSurface = True
        Exit Function

NoSplitAllowed:
        SplitLargeSurface = False
        Exit Function

    End Function

End Module

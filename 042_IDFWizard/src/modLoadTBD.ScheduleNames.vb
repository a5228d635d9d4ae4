' Points each thermostat, humidistat, infiltration, lights, equipment and people object whose zone
' sits in a multi-zone zone list at that list, and renames the schedules they use to match.
' Schedules are looked up by exact name, first in AnnualSchedules and then in EXPCompactSchedules,
' and any name found in neither is reported as export error "5005". A zone that belongs to no list
' is reported as "5006". All objects except thermostats swap a compact schedule flagged IgnoreMe
' for "Always On". Helper routines number the multi-zone lists, write a CSV of the annual
' schedules with ASType 3, and clear IsUsed on constructions that no surface uses. Renames change
' the shared schedule collections in place, so every later lookup in the same run sees the new
' names.
Partial Module modLoadTBD

    ''' <summary>
    ''' Runs one pass per object collection in a fixed order. In each pass the old zone name is
    ''' saved in t1 before it is overwritten, because every Replace removes that text from schedule
    ''' and object names. Example: lights in zone "Office" with schedule "Office Lights", in list
    ''' "Zone List 1", end up with ZoneName "Zone List 1" and schedule "Zone List 1 Lights".
    ''' </summary>
    Public Sub TI_IDFChangeSchedNames(PM As clsProjectManager)
        Dim t1 As String
        Dim zList As clsIDFZoneList
        Dim found As Boolean
        found = False

        ' Thermostats have only the multi-zone branch. Thermostats in a single-zone list get no
        ' schedule check and no "Always On" substitution.
        For Each T As clsIDFThermostatZC In PM.IDF.ThermostatZCs
            ' Returns the first zone list that holds this zone name. When no list holds it, the
            ' lookup reports "5006" and returns Nothing, so every zone used here is expected to
            ' belong to some list.
            zList = ZoneListFromZoneName(PM, T.ZoneName)
            If zList.ZoneNames.Count > 1 Then
                ' t1 has to be saved before ZoneName is replaced on the next line, because every
                ' Replace below searches for the old zone name.
                t1 = T.ZoneName
                T.ZoneName = zList.Name

                ' Only the first control slot is used: ControlIndex(0) selects the setpoint
                ' record, and ControlName(0) is kept equal to that record's renamed Name.
                With PM.IDF.ThermSetpoints(T.ControlIndex(0))
                    found = False
                    ' AnnualSchedules is searched before EXPCompactSchedules, so a name that
                    ' appears in both collections is renamed only in the annual one.
                    For Each AS1 In PM.IDF.AnnualSchedules
                        If AS1.Name = .CoolSetpointSchedName Then
                            ' Replace swaps every occurrence of the old zone name. A schedule
                            ' whose name lacks it keeps its name but is still reassigned to the
                            ' setpoint.
                            AS1.Name = AS1.Name.Replace(t1, zList.Name)
                            .CoolSetpointSchedName = AS1.Name
                            .Name = .Name.Replace(t1, zList.Name)
                            T.ControlName(0) = .Name
                            found = True
                            Exit For
                        End If
                    Next
                    If found = False Then
                        For Each EX In PM.IDF.EXPCompactSchedules
                            If EX.Name = .CoolSetpointSchedName Then
                                EX.Name = EX.Name.Replace(t1, zList.Name)
                                .CoolSetpointSchedName = EX.Name
                                .Name = .Name.Replace(t1, zList.Name)
                                T.ControlName(0) = .Name
                                found = True
                                Exit For
                            End If
                        Next
                    End If
                    If found = False Then
                        ErrorOhHeckExport(PM, "5005")
                    End If

                    ' found is reset so that the heating lookup is judged on its own, whatever the
                    ' cooling lookup found.
                    found = False
                    For Each AS1 In PM.IDF.AnnualSchedules
                        If AS1.Name = .HeatSetpointSchedName Then
                            AS1.Name = AS1.Name.Replace(t1, zList.Name)
                            .HeatSetpointSchedName = AS1.Name
                            .Name = .Name.Replace(t1, zList.Name)
                            T.ControlName(0) = .Name
                            found = True
                            Exit For
                        End If
                    Next
                    If found = False Then
                        For Each EX In PM.IDF.EXPCompactSchedules
                            If EX.Name = .HeatSetpointSchedName Then
                                EX.Name = EX.Name.Replace(t1, zList.Name)
                                .HeatSetpointSchedName = EX.Name
                                .Name = .Name.Replace(t1, zList.Name)
                                T.ControlName(0) = .Name
                                found = True
                                Exit For
                            End If
                        Next
                    End If
                    If found = False Then
                        ErrorOhHeckExport(PM, "5005")
                    End If
                End With
            End If
        Next

        ' Unlike the other passes, this pass leaves the humidistat's ZoneName unchanged. The copy
        ' pass below finds each humidistat's list by that zone name.
        For Each Hu In PM.IDF.Humidistats
            zList = ZoneListFromZoneName(PM, Hu.ZoneName)
            If zList.ZoneNames.Count > 1 Then
                t1 = Hu.ZoneName

                found = False
                ' The lower and upper limit schedules are looked up separately, and each one that
                ' is missing reports its own "5005".
                For Each AS1 In PM.IDF.AnnualSchedules
                    If AS1.Name = Hu.LowerLimSchedName Then
                        AS1.Name = AS1.Name.Replace(t1, zList.Name)
                        Hu.LowerLimSchedName = AS1.Name
                        found = True
                        Exit For
                    End If
                Next
                If found = False Then
                    For Each EX In PM.IDF.EXPCompactSchedules
                        If EX.Name = Hu.LowerLimSchedName Then
                            EX.Name = EX.Name.Replace(t1, zList.Name)
                            ' The ignored compact schedule is still renamed, but the humidistat
                            ' refers to "Always On" instead of to it.
                            If EX.IgnoreMe = True Then
                                Hu.LowerLimSchedName = "Always On"
                            Else
                                Hu.LowerLimSchedName = EX.Name
                            End If
                            found = True
                            Exit For
                        End If
                    Next
                End If
                If found = False Then
                    ErrorOhHeckExport(PM, "5005")
                End If

                found = False
                For Each AS1 In PM.IDF.AnnualSchedules
                    If AS1.Name = Hu.UpperLimSchedName Then
                        AS1.Name = AS1.Name.Replace(t1, zList.Name)
                        Hu.UpperLimSchedName = AS1.Name
                        found = True
                        Exit For
                    End If
                Next
                If found = False Then
                    For Each EX In PM.IDF.EXPCompactSchedules
                        If EX.Name = Hu.UpperLimSchedName Then
                            EX.Name = EX.Name.Replace(t1, zList.Name)
                            If EX.IgnoreMe = True Then
                                Hu.UpperLimSchedName = "Always On"
                            Else
                                Hu.UpperLimSchedName = EX.Name
                            End If
                            found = True
                            Exit For
                        End If
                    Next
                End If
                If found = False Then
                    ErrorOhHeckExport(PM, "5005")
                End If
            Else
                ' Lists with at most one zone fall here. The schedule is only checked for
                ' existence, and names are left alone except for the "Always On" substitution.
                found = False
                For Each AS1 In PM.IDF.AnnualSchedules
                    If AS1.Name = Hu.LowerLimSchedName Then
                        found = True
                        Exit For
                    End If
                Next
                If found = False Then
                    For Each EX In PM.IDF.EXPCompactSchedules
                        If EX.Name = Hu.LowerLimSchedName Then
                            ' Annual schedules are never substituted; only a compact schedule with
                            ' IgnoreMe set is replaced by "Always On".
                            If EX.IgnoreMe = True Then
                                Hu.LowerLimSchedName = "Always On"
                            End If
                            found = True
                            Exit For
                        End If
                    Next
                End If
                If found = False Then
                    ErrorOhHeckExport(PM, "5005")
                End If

                found = False
                For Each AS1 In PM.IDF.AnnualSchedules
                    If AS1.Name = Hu.UpperLimSchedName Then
                        found = True
                        Exit For
                    End If
                Next
                If found = False Then
                    For Each EX In PM.IDF.EXPCompactSchedules
                        If EX.Name = Hu.UpperLimSchedName Then
                            If EX.IgnoreMe = True Then
                                Hu.UpperLimSchedName = "Always On"
                            End If
                            found = True
                            Exit For
                        End If
                    Next
                End If
                If found = False Then
                    ErrorOhHeckExport(PM, "5005")
                End If
            End If
        Next

        ' create a new humidistat for each additional zone
        For i = 0 To PM.IDF.Humidistats.Count - 1
            ' The For bound above is fixed when the loop starts, so humidistats added in this pass
            ' are not visited again and do not produce further copies.
            Dim Hu = PM.IDF.Humidistats(i)
            ' This lookup works because the pass above left ZoneName as a real zone name rather
            ' than the list name.
            zList = ZoneListFromZoneName(PM, Hu.ZoneName)

            If zList.ZoneNames.Count > 1 Then
                ' Copies go only to list zones that have no humidistat yet.
                For J = 0 To zList.ZoneNames.Count - 1
                    ' The check covers every humidistat, including copies added earlier in this
                    ' pass, so two humidistats in the same list do not create duplicates for one
                    ' zone.
                    If Not HumidistatZoneExists(PM, zList.ZoneNames(J)) Then
                        Dim HuNew As New clsIDFHumidistat
                        ' With a humidistat in "A" and list zones "A", "B" and "C", this adds
                        ' "B Humidistat" and "C Humidistat".
                        HuNew.Name = zList.ZoneNames(J) & " " & "Humidistat"
                        HuNew.ZoneName = zList.ZoneNames(J)
                        ' Copies share the schedule names the pass above already rewrote, or
                        ' "Always On", and create no schedules of their own.
                        HuNew.LowerLimSchedName = Hu.LowerLimSchedName
                        HuNew.UpperLimSchedName = Hu.UpperLimSchedName
                        PM.IDF.Humidistats.Add(HuNew)
                    End If
                Next
            End If
        Next

        ' Same pattern as lights, equipment and people: a multi-zone object moves to the list name
        ' and its schedule is renamed; a single-zone object only has its schedule checked.
        For Each inf In PM.IDF.Infiltrations
            zList = ZoneListFromZoneName(PM, inf.ZoneName)
            If zList.ZoneNames.Count > 1 Then
                t1 = inf.ZoneName
                inf.ZoneName = zList.Name

                found = False
                For Each AS1 In PM.IDF.AnnualSchedules
                    If AS1.Name = inf.SchedName Then
                        AS1.Name = AS1.Name.Replace(t1, zList.Name)
                        inf.SchedName = AS1.Name
                        ' The object name is rewritten only when its schedule is found. If the
                        ' lookup fails, ZoneName has already changed but Name and SchedName keep
                        ' the old zone text.
                        inf.Name = inf.Name.Replace(t1, zList.Name)
                        found = True
                        Exit For
                    End If
                Next
                If found = False Then
                    For Each EX In PM.IDF.EXPCompactSchedules
                        If EX.Name = inf.SchedName Then
                            EX.Name = EX.Name.Replace(t1, zList.Name)
                            If EX.IgnoreMe = True Then
                                inf.SchedName = "Always On"
                            Else
                                inf.SchedName = EX.Name
                            End If
                            ' In the compact branch the name is rewritten whether or not IgnoreMe
                            ' was set.
                            inf.Name = inf.Name.Replace(t1, zList.Name)
                            found = True
                            Exit For
                        End If
                    Next
                End If
                If found = False Then
                    ErrorOhHeckExport(PM, "5005")
                End If
            Else
                ' No names change in this branch. The schedule is checked for existence and an
                ' ignored compact schedule becomes "Always On".
                found = False
                For Each AS1 In PM.IDF.AnnualSchedules
                    If AS1.Name = inf.SchedName Then
                        found = True
                        Exit For
                    End If
                Next
                If found = False Then
                    For Each EX In PM.IDF.EXPCompactSchedules
                        If EX.Name = inf.SchedName Then
                            If EX.IgnoreMe = True Then
                                inf.SchedName = "Always On"
                            End If
                            found = True
                            Exit For
                        End If
                    Next
                End If
                If found = False Then
                    ErrorOhHeckExport(PM, "5005")
                End If
            End If
        Next

        ' The lights pass matches the infiltration pass and adds a log line when a design-level
        ' calculation method is present.
        For Each L In PM.IDF.Lights
            zList = ZoneListFromZoneName(PM, L.ZoneName)
            If zList.ZoneNames.Count > 1 Then
                t1 = L.ZoneName
                L.ZoneName = zList.Name

                found = False
                For Each AS1 In PM.IDF.AnnualSchedules
                    If AS1.Name = L.SchedName Then
                        AS1.Name = AS1.Name.Replace(t1, zList.Name)
                        L.SchedName = AS1.Name
                        L.Name = L.Name.Replace(t1, zList.Name)
                        found = True
                        Exit For
                    End If
                Next
                If found = False Then
                    For Each EX In PM.IDF.EXPCompactSchedules
                        If EX.Name = L.SchedName Then
                            EX.Name = EX.Name.Replace(t1, zList.Name)
                            If EX.IgnoreMe = True Then
                                L.SchedName = "Always On"
                            Else
                                L.SchedName = EX.Name
                            End If
                            L.Name = L.Name.Replace(t1, zList.Name)
                            found = True
                            Exit For
                        End If
                    Next
                End If
                If found = False Then
                    ErrorOhHeckExport(PM, "5005")
                End If
            Else
                found = False
                For Each AS1 In PM.IDF.AnnualSchedules
                    If AS1.Name = L.SchedName Then
                        found = True
                        Exit For
                    End If
                Next
                If found = False Then
                    For Each EX In PM.IDF.EXPCompactSchedules
                        If EX.Name = L.SchedName Then
                            If EX.IgnoreMe = True Then
                                L.SchedName = "Always On"
                            End If
                            found = True
                            Exit For
                        End If
                    Next
                End If
                If found = False Then
                    ErrorOhHeckExport(PM, "5005")
                End If
            End If

            ' Runs after both branches, so the log line shows the final, possibly renamed, object
            ' name. Lights with an empty DesLvlCalcMethod write nothing.
            If L.DesLvlCalcMethod <> "" Then
                AddCommentToLogFile(PM, FmtStr("FMT_RadPropEstimated", L.Name, L.DesLvlCalcMethod))
            End If
        Next

        ' Equipment follows the same steps as lights, using SchedName and DesLvlCalcMethod.
        For Each Eq In PM.IDF.Equipments
            zList = ZoneListFromZoneName(PM, Eq.ZoneName)
            If zList.ZoneNames.Count > 1 Then
                t1 = Eq.ZoneName
                Eq.ZoneName = zList.Name

                found = False
                For Each AS1 In PM.IDF.AnnualSchedules
                    If AS1.Name = Eq.SchedName Then
                        AS1.Name = AS1.Name.Replace(t1, zList.Name)
                        Eq.SchedName = AS1.Name
                        Eq.Name = Eq.Name.Replace(t1, zList.Name)
                        found = True
                        Exit For
                    End If
                Next
                If found = False Then
                    For Each EX In PM.IDF.EXPCompactSchedules
                        If EX.Name = Eq.SchedName Then
                            EX.Name = EX.Name.Replace(t1, zList.Name)
                            If EX.IgnoreMe = True Then
                                Eq.SchedName = "Always On"
                            Else
                                Eq.SchedName = EX.Name
                            End If
                            Eq.Name = Eq.Name.Replace(t1, zList.Name)
                            found = True
                            Exit For
                        End If
                    Next
                End If
                If found = False Then
                    ErrorOhHeckExport(PM, "5005")
                End If
            Else
                found = False
                For Each AS1 In PM.IDF.AnnualSchedules
                    If AS1.Name = Eq.SchedName Then
                        found = True
                        Exit For
                    End If
                Next
                If found = False Then
                    For Each EX In PM.IDF.EXPCompactSchedules
                        If EX.Name = Eq.SchedName Then
                            If EX.IgnoreMe = True Then
                                Eq.SchedName = "Always On"
                            End If
                            found = True
                            Exit For
                        End If
                    Next
                End If
                If found = False Then
                    ErrorOhHeckExport(PM, "5005")
                End If
            End If

            ' Logs with the format key "FMT_SensHeatFractEstimated" and the equipment's
            ' calculation method text.
            If Eq.DesLvlCalcMethod <> "" Then
                AddCommentToLogFile(PM, FmtStr("FMT_SensHeatFractEstimated", Eq.Name, Eq.DesLvlCalcMethod))
            End If
        Next

        ' People use NOPSchedName as their schedule reference. The renaming and checking otherwise
        ' match the other object passes.
        For Each p In PM.IDF.People
            zList = ZoneListFromZoneName(PM, p.ZoneName)
            If zList.ZoneNames.Count > 1 Then
                t1 = p.ZoneName
                p.ZoneName = zList.Name

                found = False
                For Each AS1 In PM.IDF.AnnualSchedules
                    If AS1.Name = p.NOPSchedName Then
                        AS1.Name = AS1.Name.Replace(t1, zList.Name)
                        p.NOPSchedName = AS1.Name
                        p.Name = p.Name.Replace(t1, zList.Name)
                        found = True
                        Exit For
                    End If
                Next
                If found = False Then
                    For Each EX In PM.IDF.EXPCompactSchedules
                        If EX.Name = p.NOPSchedName Then
                            EX.Name = EX.Name.Replace(t1, zList.Name)
                            If EX.IgnoreMe = True Then
                                p.NOPSchedName = "Always On"
                            Else
                                p.NOPSchedName = EX.Name
                            End If
                            p.Name = p.Name.Replace(t1, zList.Name)
                            found = True
                            Exit For
                        End If
                    Next
                End If
                If found = False Then
                    ErrorOhHeckExport(PM, "5005")
                End If
            Else
                found = False
                For Each AS1 In PM.IDF.AnnualSchedules
                    If AS1.Name = p.NOPSchedName Then
                        found = True
                        Exit For
                    End If
                Next
                If found = False Then
                    For Each EX In PM.IDF.EXPCompactSchedules
                        If EX.Name = p.NOPSchedName Then
                            If EX.IgnoreMe = True Then
                                p.NOPSchedName = "Always On"
                            End If
                            found = True
                            Exit For
                        End If
                    Next
                End If
                If found = False Then
                    ErrorOhHeckExport(PM, "5005")
                End If
            End If

            ' Uses the same format key as equipment, but fills it with NOPCalculationMethod.
            If p.NOPCalculationMethod <> "" Then
                AddCommentToLogFile(PM, FmtStr("FMT_SensHeatFractEstimated", p.Name, p.NOPCalculationMethod))
            End If
        Next
    End Sub

    ''' <summary>
    ''' Scans the lists in collection order and each list's zone names in order, so a zone listed in
    ''' two lists resolves to the first one.
    ''' </summary>
    Public Function ZoneListFromZoneName(PM As clsProjectManager, myName As String) As clsIDFZoneList
        For Each ZL In PM.IDF.ZoneLists
            For Each ZN In ZL.ZoneNames
                If ZN = myName Then
                    ZoneListFromZoneName = ZL
                    Exit Function
                End If
            Next
        Next
        ' Reached only when no list contains myName. The caller receives Nothing after the "5006"
        ' report.
        ErrorOhHeckExport(PM, "5006")
        ZoneListFromZoneName = Nothing
    End Function

    ''' <summary>
    ''' Compares against the ZoneName of every humidistat currently in the collection, including
    ''' copies added by the copy pass.
    ''' </summary>
    Private Function HumidistatZoneExists(PM As clsProjectManager, zName As String) As Boolean
        For Each H In PM.IDF.Humidistats
            If H.ZoneName = zName Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Numbers only the lists with more than one zone, counting from 1 in collection order.
    ''' Single-zone lists keep their names and do not use up a number.
    ''' </summary>
    Public Sub TI_IDFRenameZoneLists(PM As clsProjectManager)
        Dim i As Long
        i = 1
        For Each ZL In PM.IDF.ZoneLists
            If ZL.ZoneNames.Count > 1 Then
                ' With lists of 1, 3 and 2 zones, the second becomes "Zone List 1" and the third
                ' "Zone List 2".
                ZL.Name = "Zone List " & i
                i = i + 1
            End If
        Next
    End Sub

    ' extra CSV file to test annual schedules
    Public Sub WriteScheduleCSV(PM As clsProjectManager, csvPath As String)
        ' Builds the header row first: each annual schedule with ASType 3 adds its name followed
        ' by a comma, so the row ends with a trailing comma.
        Dim myString As String
        Dim myStream As IO.StreamWriter
        myString = ""
        For Each AS1 As clsIDFAnnualSchedule In PM.IDF.AnnualSchedules
            ' The data rows below use the same filter in the same order, so each value lines up
            ' under its header column.
            If AS1.ASType = 3 Then
                myString = myString & AS1.Name & ","
            End If
        Next
        ' No file is created when no schedule has ASType 3.
        If myString <> "" Then
            ' This StreamWriter constructor creates the file or overwrites an existing one at
            ' csvPath. The Using block closes it when writing ends.
            myStream = New IO.StreamWriter(csvPath)
            Using myStream
                myStream.Write(myString)
                ' Writes 8760 data rows, using indexes 0 to 8759 of each schedule, one for each
                ' hour of a 365-day year.
                For i = 0 To 8759
                    ' The line break is written before each row rather than after it, so the file
                    ' ends without a final line break.
                    myStream.Write(vbCrLf)
                    myString = ""
                    For Each AS1 As clsIDFAnnualSchedule In PM.IDF.AnnualSchedules
                        If AS1.ASType = 3 Then
                            ' AS1(i) reads the schedule's default indexed property at index i.
                            ' Like the header, each row ends with a comma.
                            myString = myString & AS1(i) & ","
                        End If
                    Next
                    myStream.Write(myString)
                Next
            End Using
            myStream = Nothing
        End If
    End Sub

    ''' <summary>
    ''' For each construction, checks whether any surface or fenestration surface uses it by exact
    ''' name. A construction that nothing uses is marked unused.
    ''' </summary>
    Public Sub TI_CheckConstructionsUsed(PM As clsProjectManager)
        Dim b As Boolean

        For Each Cons In PM.IDF.Constructions
            b = False

            For Each S In PM.IDF.Surfaces
                If S.ConstructionName = Cons.Name Then
                    b = True
                    Exit For
                End If
            Next
            ' Fenestration surfaces are searched only when no regular surface has already matched.
            If b = False Then
                For Each S In PM.IDF.FenestrationSurfaces
                    If S.ConstructionName = Cons.Name Then
                        b = True
                        Exit For
                    End If
                Next
            End If

            ' The flag is only ever cleared. A construction that is in use keeps whatever IsUsed
            ' value it already had.
            If b = False Then
                Cons.IsUsed = False
            End If
        Next
    End Sub

End Module

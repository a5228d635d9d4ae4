' Runs a background import that loads the project's source sets and then, for each HVAC setup
' model in the building, copies zones, zone groups, HVAC systems, surfaces and design days from
' every source TBD document into that model. Run resets ThreadResult and starts the worker; DoWork
' does all reading and reconciling; ProgressChanged turns each reported code into a progress bar
' update, a label update or a tree message; RunWorkerCompleted raises ImportComplete. Any failure
' in DoWork lands in one catch block, which sets ThreadResult to Cancel, so callers should read
' ThreadResult once ImportComplete fires.
Imports TBD.tbdEnums
Imports System.ComponentModel
Imports System.Collections.ObjectModel
Imports EDSL.Controls
Imports UKBRData

Class ImportTBDThread
    ''' <summary>
    ''' Declared WithEvents so the Handles clauses below can bind DoWork, ProgressChanged and
    ''' RunWorkerCompleted to this worker.
    ''' </summary>
    Private WithEvents TheThread As BackgroundWorker
    Event ImportComplete()
    Dim sourceField As String
    ''' <summary>
    ''' Typed as Object, so the Text assignment in ProgressChanged is resolved late-bound at run
    ''' time and works with any control that has a Text property.
    ''' </summary>
    Dim labelField As Object
    Dim progField As ProgressBar
    Dim treeField As TreeView
    Dim bUpdateSourceSetField As Boolean
    Dim projField As Project
    Public bRepeatField As Boolean
    ''' <summary>
    ''' Stays OK unless the catch block in DoWork runs; Run sets it back to OK before each start, so
    ''' a reused instance does not keep an earlier failure.
    ''' </summary>
    Public ThreadResult As DialogResult = DialogResult.OK

    ''' <summary>
    ''' Only stores the targets and creates the worker; nothing is read or imported until Run is
    ''' called.
    ''' </summary>
    Sub New(ByVal source As String, ByVal proj As Project, ByVal lbl As Object, ByVal prog As ProgressBar, ByVal tree As TreeView, ByVal bUpdateSS As Boolean, ByVal bRepeat As Boolean)
        sourceField = source
        projField = proj
        labelField = lbl
        progField = prog
        treeField = tree
        bUpdateSourceSetField = bUpdateSS
        bRepeatField = bRepeat
        TheThread = New BackgroundWorker
        ' Without this, every ReportProgress call in DoWork would throw InvalidOperationException
        ' and send the import to the failure path.
        TheThread.WorkerReportsProgress = True
    End Sub

    Public Sub Run()
        ThreadResult = DialogResult.OK
        ' RunWorkerAsync throws if the worker is still busy, so Run must not be called again
        ' before RunWorkerCompleted has fired.
        TheThread.RunWorkerAsync()
    End Sub

    Private Sub importTBDthread_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles TheThread.DoWork
        Try
            ' A False result is turned into an exception so that it takes the same failure path as
            ' every other error below.
            If projField.Building.LoadSourceSet(sourceField, bUpdateSourceSetField, TheThread) = False Then Throw New Exception("Loading source set failed")

            Dim bImport As Boolean = False
            If bUpdateSourceSetField Then
                TheThread.ReportProgress(8, "Updating Information for HVAC Setup")
            Else
                bImport = True
                TheThread.ReportProgress(8, "Importing Information for HVAC Setup")
            End If

            ' Creates an empty source model on first use so later code can rely on it being set.
            If projField.Building.TPDxSource Is Nothing Then projField.Building.TPDxSource = New TPDx.Model

            ' Each setup is reconciled separately: surfaces are marked for removal, every source
            ' set adds or updates what it finds, and anything not found afterwards is removed or
            ' hidden.
            For Each sm In projField.Building.TPDxSetups
                ' Collects the GUID of every output zone seen in any source set for this setup;
                ' the backward loop after the source sets removes model zones whose GUID never
                ' appears here.
                Dim foundZones As New Collection(Of String)
                For Each ts In sm.Surfaces
                    ' Mark-and-sweep: the surface loop clears bRemove on each surface it finds
                    ' again, and the sweep at the end of this setup deletes the rest.
                    ts.bRemove = True
                Next
                For Each bldSouceSet As UKBRData.SourceSet In projField.Building.SourceSets
                    ' ToDictionary throws on duplicate GUIDs, so a setup holding two zones with
                    ' the same GUID fails the whole import here.
                    Dim zoneGUIDs As Dictionary(Of String, TPDx.Zone) = sm.Zones.ToDictionary(Function(x) x.GUID)
                    Dim tbdDoc As TBD.TBDDocument = Nothing
                    ' If the file cannot be opened, this throws so that the common failure path
                    ' marks the import as failed.
                    If FileAccess.TryOpenFileReadOnly(bldSouceSet.SourceTBD.FilePath, False) = False Then Throw New Exception("Cannot open source tbd: " & bldSouceSet.SourceTBD.FilePath)
                    ' Creating the COM document is wrapped in Retry.RetryAction; if every attempt
                    ' fails the exception ends the import through the catch block.
                    Call Retry.RetryAction(Sub()
                                               tbdDoc = New TBD.TBDDocument
                                           End Sub, 5, 100)

                    tbdDoc.openReadOnly(bldSouceSet.SourceTBD.FilePath)

                    Dim tzone As TBD.zone = Nothing
                    Dim i As Integer
                    Dim j As Integer
                    Dim tzg As TBD.ZoneGroup = Nothing
                    Dim tsurface As TBD.SurfaceOutputSpec = Nothing
                    Dim tzs As TBD.zoneSurface = Nothing

                    '--- Checks - we don't yet apply control tbd, schedules, and also we reject
                    'IBD zones assigned to everything other than activity buildings
                    Dim tap As TBD.ApertureType = Nothing
                    Dim tse As TBD.SubstituteElement = Nothing
                    Dim tfs As TBD.FeatureShade = Nothing
                    Dim tZAM As TBD.IZAM = Nothing
                    Dim tsh As TBD.HeatingDesignDay = Nothing
                    Dim tcd As TBD.CoolingDesignDay = Nothing
                    Dim tic As TBD.InternalCondition = Nothing

                    i = 0
                    ' Each Get call is indexed from 0 until it returns Nothing. A missing day type
                    ' at index 0 only adds a warning (code -1) and does not stop the import; the
                    ' same pattern repeats for the next three element kinds.
                    tap = tbdDoc.Building.GetApertureType(i)
                    While Not tap Is Nothing
                        If tap.GetDayType(0) Is Nothing Then TheThread.ReportProgress(-1, tap.name & " has no daytypes applied.")
                        i += 1
                        tap = tbdDoc.Building.GetApertureType(i)
                    End While

                    i = 0
                    tse = tbdDoc.Building.GetSubstituteElement(i)
                    While Not tse Is Nothing
                        If tse.GetDayType(0) Is Nothing Then TheThread.ReportProgress(-1, tse.name & " has no daytypes applied.")
                        i += 1
                        tse = tbdDoc.Building.GetSubstituteElement(i)
                    End While

                    i = 0
                    tfs = tbdDoc.Building.GetFeatureShade(i)
                    While Not tfs Is Nothing
                        If tfs.GetDayType(0) Is Nothing Then TheThread.ReportProgress(-1, tfs.name & " has no daytypes applied.")
                        i += 1
                        tfs = tbdDoc.Building.GetFeatureShade(i)
                    End While

                    i = 0
                    tZAM = tbdDoc.Building.GetIZAM(i)
                    While Not tZAM Is Nothing
                        If tZAM.GetDayType(0) Is Nothing Then TheThread.ReportProgress(-1, tZAM.name & " has no daytypes applied.")
                        i += 1
                        tZAM = tbdDoc.Building.GetIZAM(i)
                    End While

                    ' Unlike the checks above, any schedule found on an internal condition aborts
                    ' the import.
                    i = 0
                    tic = tbdDoc.Building.GetIC(i)
                    While Not tic Is Nothing
                        'Check for any profiles being applied
                        Dim bProfile As Boolean = False
                        ' Profiles 1 to 21 of both the internal gain and the thermostat are
                        ' checked, and the heating and cooling emitter profiles after the loop;
                        ' one schedule anywhere is enough to set bProfile.
                        For j = 1 To 21
                            If Not CType(tic.GetInternalGain(), TBD.IInternalGain).GetProfile(j) Is Nothing AndAlso Not CType(tic.GetInternalGain(), TBD.IInternalGain).GetProfile(j).schedule Is Nothing Then bProfile = True
                            If Not CType(tic.GetThermostat(), TBD.IThermostat).GetProfile(j) Is Nothing AndAlso Not CType(tic.GetThermostat(), TBD.IThermostat).GetProfile(j).schedule Is Nothing Then bProfile = True

                        Next
                        If Not CType(tic.GetHeatingEmitter(), TBD.IEmitter).GetProfile.schedule Is Nothing Then bProfile = True
                        If Not CType(tic.GetCoolingEmitter(), TBD.IEmitter).GetProfile.schedule Is Nothing Then bProfile = True

                        If bProfile Then
                            Dim msg As String = "Cannot proceed - Internal Condition """ & tic.name & """ has one or more schedules applied."
                            TheThread.ReportProgress(-2, msg)
                            ' The COM document is released before throwing because the catch block
                            ' never releases it.
                            FileAccess.ClearCOMObject(tbdDoc)
                            tbdDoc = Nothing
                            Throw New Exception(msg)
                        End If

                        i += 1
                        tic = tbdDoc.Building.GetIC(i)
                    End While

                    i = 0
                    ' Both branches advance i, so every zone index is visited once, whether or not
                    ' the zone has output enabled.
                    While tbdDoc.Building.GetZone(i) IsNot Nothing
                        tzone = tbdDoc.Building.GetZone(i)
                        If tzone.output = True Then
                            foundZones.Add(tzone.GUID)
                            Dim nextZone As TPDx.Zone
                            Try
                                ' The dictionary indexer throws KeyNotFoundException for an
                                ' unknown GUID, and the catch uses that to create the zone and
                                ' append it to the setup; the new zone is not added to zoneGUIDs,
                                ' which is rebuilt after this loop.
                                nextZone = zoneGUIDs(tzone.GUID)
                            Catch exp As Exception
                                nextZone = New TPDx.Zone(tzone.name, CDbl(tzone.volume), CDbl(tzone.floorArea))
                                nextZone.GUID = tzone.GUID
                                sm.Zones.Add(nextZone)
                            End Try
                            ' Name, volume and area are refreshed for existing zones too, so the
                            ' model follows the source document on every update.
                            nextZone.SetName(tzone.name)
                            nextZone.SetVolume(tzone.volume)
                            nextZone.SetArea(tzone.floorArea)
                            If Not tzone.GetIC(0) Is Nothing Then
                                ' Delta T limits come from the zone only when it has an internal
                                ' condition; otherwise the fixed fallback values below are
                                ' written.
                                nextZone.UpperLimit = CType(tzone, TBD.IZone).GetUpperLimitForDeltaT
                                nextZone.LowerLimit = CType(tzone, TBD.IZone).GetLowerLimitForDeltaT
                            Else
                                nextZone.UpperLimit = 150
                                nextZone.LowerLimit = -50
                            End If
                            ' A zone is shown only if ZoneOKToImport accepts it and its facade
                            ' length differs from -1; output zones that fail either test are still
                            ' added to foundZones but stay hidden.
                            If ZoneOKToImport(tzone) And CType(tzone, TBD.IZone).facadeLength <> -1 Then
                                nextZone.Visible = True
                            Else
                                nextZone.Visible = False
                            End If
                            ' Runs after every output zone, over all zones in the setup, so any
                            ' zone hidden so far is detached from its system and DHW group before
                            ' systems are assigned.
                            For Each zn In sm.Zones
                                If zn.Visible = False Then
                                    If Not zn.System Is Nothing Then
                                        zn.System.RemoveZone(zn)
                                        zn.System = Nothing
                                    End If

                                    zn.DHWGroup = Nothing 'remove zones from DHW
                                End If
                            Next
                            ' Memberships are rebuilt from scratch each time, so groups the zone
                            ' no longer belongs to in the source document are dropped.
                            nextZone.ZoneGroups.Clear()

                            j = 0
                            tzg = CType(tzone, TBD.IZone).GetZoneGroup(j)
                            ' Bounded by the group count, not by a Nothing result, so a missing
                            ' group only logs to the console and the index still advances.
                            While j < tzone.GetZoneGroupCount
                                If Not tzg Is Nothing Then
                                    ' Groups are matched by name, so a group that already exists
                                    ' in the setup is reused instead of duplicated.
                                    Dim actZoneGroup = sm.ZoneGroupByName(CType(tzg, TBD.IZoneGroup).name)
                                    If actZoneGroup Is Nothing Then
                                        actZoneGroup = New TPDx.ZoneGroup
                                        actZoneGroup.Name = CType(tzg, TBD.IZoneGroup).name
                                        sm.ZoneGroups.Add(actZoneGroup)
                                    End If
                                    If Not nextZone.ZoneGroups.Contains(actZoneGroup) Then
                                        nextZone.ZoneGroups.Add(actZoneGroup)
                                    End If
                                Else
                                    Console.WriteLine("zg not found")
                                End If
                                j += 1
                                tzg = CType(tzone, TBD.IZone).GetZoneGroup(j)
                            End While
                            ' A second internal condition at index 1 makes the zone ambiguous, so
                            ' the import is aborted after releasing the document.
                            If Not tzone.GetIC(1) Is Nothing Then
                                Dim msg As String = "Zone """ & tzone.name & """  has more than one internal condition."
                                TheThread.ReportProgress(-2, msg)
                                FileAccess.ClearCOMObject(tbdDoc)
                                tbdDoc = Nothing
                                Throw New Exception(msg)
                            End If
                            i += 1
                        Else
                            i += 1 'zone will need to be deleted
                            'Need to review zones in the model where "outputs" have been disabled and deal with them
                            'accordingly
                        End If
                    End While

                    ' The setup is checked as a whole here, not only the zones from this document,
                    ' so zones kept from earlier source sets can let the import continue.
                    If sm.Zones.Count = 0 Then
                        FileAccess.ClearCOMObject(tbdDoc)
                        tbdDoc = Nothing
                        Dim msg As String = "No servicable zones in model." & vbCrLf &
                                            "Ensure that your zones have the latest version of the NCM internal conditions applied."
                        TheThread.ReportProgress(-2, msg)
                        Throw New Exception(msg)
                    End If

                    ' At least one visible zone is required; if every zone was rejected by
                    ' ZoneOKToImport or the facade test, the import fails with the same message as
                    ' the empty case.
                    Dim bVisibleZoneOK As Boolean = False
                    For Each zn In sm.Zones
                        If zn.Visible Then
                            bVisibleZoneOK = True
                            Exit For
                        End If
                    Next

                    If bVisibleZoneOK = False Then
                        FileAccess.ClearCOMObject(tbdDoc)
                        tbdDoc = Nothing
                        Dim msg As String = "No servicable zones in model." & vbCrLf &
                                                                "Ensure that your zones have the latest version of the NCM internal conditions applied."
                        TheThread.ReportProgress(-2, msg)
                        Throw New Exception(msg)
                    End If

                    'reset zoneGUIDs dictionary because a new zone might have been added to the model
                    zoneGUIDs = sm.Zones.ToDictionary(Function(x) x.GUID)
                    ' Systems are created only on a first import; when the source set is being
                    ' updated, existing system assignments are kept.
                    If bImport Then
                        i = 0
                        tzg = CType((tbdDoc.Building), TBD.IBuilding).GetzoneGroup(i)
                        While Not tzg Is Nothing
                            If CType(tzg, TBD.IZoneGroup).type = TBD.ZoneGroupType.zgHVAC Then
                                ' The system class is picked from the HVAC zone group's name by
                                ' SystemIntelligentGuess; any guess other than the
                                ' occupied-and-unheated type is reported under code -3.
                                Dim nextSystem As TPDx.HVACSystem = SystemIntelligentGuess(CType(tzg, TBD.IZoneGroup).name)
                                If nextSystem.Type <> TPDx.tpdxEnums.SystemType.sysOccupiedAndUnheated Then TheThread.ReportProgress(-3, CType(tzg, TBD.IZoneGroup).name & " system type detected.")
                                nextSystem.Name = CType(tzg, TBD.IZoneGroup).name
                                nextSystem.Multiplicity = 1
                                j = 0
                                tzone = CType(tzg, TBD.IZoneGroup).GetZone(j)
                                While Not tzone Is Nothing
                                    ' ZoneOKToImport fails for zones without output, so any zone
                                    ' that passes was added to the setup in the zone loop, and the
                                    ' zoneGUIDs lookup finds it.
                                    If ZoneOKToImport(tzone) Then
                                        Dim tpdxZone As TPDx.Zone = zoneGUIDs(CType(tzone, TBD.IZone).GUID)
                                        ' A zone already given a system keeps it, so when HVAC
                                        ' groups overlap, the first group visited claims the zone.
                                        If tpdxZone.Visible AndAlso tpdxZone.System Is Nothing Then nextSystem.AddZone(tpdxZone)
                                    End If
                                    j += 1
                                    tzone = CType(tzg, TBD.IZoneGroup).GetZone(j)
                                End While
                                ' Systems that claimed no zones are discarded rather than added
                                ' empty.
                                If nextSystem.Zones.Count > 0 Then sm.Systems.Add(nextSystem)
                            End If
                            i += 1
                            tzg = CType(tbdDoc.Building, TBD.IBuilding).GetzoneGroup(i)
                        End While
                    End If

                    i = 0
                    tsurface = CType(tbdDoc.Building, TBD.IBuilding).GetSurfaceOutputSpec(i)
                    While Not tsurface Is Nothing
                        Dim bPVEligible As Boolean = False
                        Dim bSolarEligible As Boolean = False
                        Dim bDisplacementEligibility As Boolean = False
                        ' The COM interface reports True as -1, so each flag is set when the
                        ' matching output option is on for this surface output spec.
                        If CType(tsurface, TBD.ISurfaceOutputSpec).solarGain = -1 Then bPVEligible = True
                        If CType(tsurface, TBD.ISurfaceOutputSpec).solarGain = -1 Then bSolarEligible = True
                        If CType(tsurface, TBD.ISurfaceOutputSpec).dryBulbTemp = -1 Then bDisplacementEligibility = True

                        'loop through surfaces to see if any are linked up to the surface output spec
                        j = 0
                        ' An output spec with no surface at index 0 only raises a warning; it
                        ' creates nothing.
                        tzs = CType(tsurface, TBD.ISurfaceOutputSpec).GetSurface(j)
                        If tzs Is Nothing Then
                            TheThread.ReportProgress(-1, CType(tsurface, TBD.ISurfaceOutputSpec).name & " is not applied to any surfaces.")
                        Else
                            While Not tzs Is Nothing
                                ' Surfaces of zones with output disabled are skipped, but the
                                ' index still advances so the loop ends.
                                If CType(tzs, TBD.IZoneSurface).zone.output = True Then
                                    Dim bNotApplied As Boolean = False
                                    ' Existing surfaces are matched on zone GUID plus surface
                                    ' number; bNotApplied is set True when such a match is found
                                    ' and refreshed.
                                    For Each ts In sm.Surfaces
                                        With CType(tzs, TBD.IZoneSurface)
                                            Dim nextzone As TBD.zone = .zone
                                            If ts.Zone.GUID = nextzone.GUID AndAlso ts.Number = CType(tzs, TBD.IZoneSurface).number Then
                                                ts.bRemove = False
                                                ts.Area = CType(tzs, TBD.IZoneSurface).area
                                                ts.DisplacementEligible = bDisplacementEligibility
                                                ts.SolarEligible = bSolarEligible
                                                ts.PVEligible = bPVEligible
                                                If Not .buildingElement Is Nothing Then ts.BEName = CType(tzs, TBD.IZoneSurface).buildingElement.name
                                                bNotApplied = True
                                            End If
                                        End With
                                    Next
                                    ' With no match, a new surface is built for the zone found
                                    ' through zoneGUIDs, which is why that dictionary had to be
                                    ' rebuilt after new zones were added.
                                    If Not bNotApplied Then
                                        Dim ts As New TPDx.Surface(zoneGUIDs(CType(tzs, TBD.IZoneSurface).zone.GUID), bPVEligible, bSolarEligible, bDisplacementEligibility, CType(tzs, TBD.IZoneSurface).number, CType(tzs, TBD.IZoneSurface).area)
                                        If Not CType(tzs, TBD.IZoneSurface).buildingElement Is Nothing Then ts.BEName = CType(tzs, TBD.IZoneSurface).buildingElement.name
                                        ts.bRemove = False
                                        sm.Surfaces.Add(ts)
                                    End If
                                    j += 1
                                    tzs = CType(tsurface, TBD.ISurfaceOutputSpec).GetSurface(j)
                                Else
                                    'unestablished outputs
                                    j += 1
                                    tzs = CType(tsurface, TBD.ISurfaceOutputSpec).GetSurface(j)
                                End If
                            End While
                        End If
                        i += 1
                        tsurface = CType(tbdDoc.Building, TBD.IBuilding).GetSurfaceOutputSpec(i)
                    End While

                    i = 0
                    tsh = CType(tbdDoc.Building, TBD.IBuilding).GetHeatingDesignDay(i)
                    ' The warning is raised once per document, only when there is at least one
                    ' heating design day.
                    If Not tsh Is Nothing Then TheThread.ReportProgress(-1, "Source tbd contains heating design days.")

                    While Not tsh Is Nothing
                        Dim nextDc As New TPDx.DesignCondition(TPDx.tpdxEnums.DesignConditionType.HeatingDay, CType(tsh, TBD.IHeatingDesignDay).name, 1, 24)
                        Dim bExisting = False
                        ' Design conditions are matched by name alone, so a name that already
                        ' exists, heating or cooling, is not added again.
                        For Each cdc In sm.Plantroom.DesignConditions
                            If cdc.Name = nextDc.Name Then
                                bExisting = True
                                Exit For
                            End If
                        Next
                        If Not bExisting Then sm.Plantroom.DesignConditions.Add(nextDc)
                        i += 1
                        tsh = CType(tbdDoc.Building, TBD.IBuilding).GetHeatingDesignDay(i)
                    End While

                    i = 0
                    tcd = CType(tbdDoc.Building, TBD.IBuilding).GetCoolingDesignDay(i)
                    If Not tcd Is Nothing Then TheThread.ReportProgress(-1, "Source tbd contains cooling design days.")
                    ' Same name-based check as for heating days, against the same design condition
                    ' list.
                    While Not tcd Is Nothing
                        Dim nextDc As New TPDx.DesignCondition(TPDx.tpdxEnums.DesignConditionType.CoolingDay, CType(tcd, TBD.ICoolingDesignDay).name, 1, 24)
                        Dim bExisting = False
                        For Each cdc In sm.Plantroom.DesignConditions
                            If cdc.Name = nextDc.Name Then
                                bExisting = True
                                Exit For
                            End If
                        Next
                        If Not bExisting Then sm.Plantroom.DesignConditions.Add(nextDc)
                        i += 1
                        tcd = CType(tbdDoc.Building, TBD.IBuilding).GetCoolingDesignDay(i)
                    End While

                    ' Code 0 falls through to the default case in ProgressChanged, resetting the
                    ' progress bar to 0 and clearing the label before the next document.
                    TheThread.ReportProgress(0, "")
                    ' Releasing the COM document on every path that leaves this loop keeps the
                    ' source file from staying open.
                    FileAccess.ClearCOMObject(tbdDoc)
                    tbdDoc = Nothing
                Next

                Dim lZone As TPDx.Zone
                Dim actZone As UKBRData.Zone
                ' Iterates backward so that removing a zone does not shift zones not yet visited.
                For i = sm.Zones.Count - 1 To 0 Step -1
                    lZone = sm.Zones(i)
                    actZone = projField.Building.GetZoneByGUID(lZone.GUID)
                    If actZone Is Nothing = False Then
                        ' A zone whose GUID was not found with output enabled in any source set is
                        ' detached from its system and removed; one whose activity ID has no
                        ' lookup entry is kept but hidden and detached.
                        If foundZones.Contains(lZone.GUID) = False Then
                            If Not lZone.System Is Nothing Then lZone.System.RemoveZone(lZone)
                            sm.Zones.Remove(lZone)
                        ElseIf projField.ActivityLookupv4_1d(actZone.ActivityID) Is Nothing Then
                            lZone.Visible = False
                            If Not lZone.System Is Nothing Then lZone.System.RemoveZone(lZone)
                        End If
                    Else
                        'Legacy for models which had this situation and were created in a previous release at v5
                        lZone.Visible = False
                    End If
                Next

                'Check for bad members with zones
                For Each sys In sm.Systems
                    ' Backward loop again: a member is removed when its zone is missing from the
                    ' setup or hidden, but only the missing case is reported.
                    For i = sys.Members.Count - 1 To 0 Step -1
                        Dim zGUID As String = sys.Members.Item(i).Zone.GUID
                        Dim lZN As TPDx.Zone = sm.ZoneByGUID(zGUID)
                        If lZN Is Nothing OrElse lZN.Visible = False Then
                            If lZN Is Nothing Then TheThread.ReportProgress(-3, "Disparity between system and zone models caused " & sys.Members.Item(i).Zone.Name & " to have its system unassigned.")
                            sys.RemoveZone(sys.Members.Item(i).Zone)
                        End If
                    Next
                    ' The reverse check: each zone listed on a system must also have a member
                    ' entry, or it is unassigned and reported.
                    For i = sys.Zones.Count - 1 To 0 Step -1
                        If sys.FindMemberByGUID(sys.Zones.Item(i).GUID) Is Nothing Then
                            TheThread.ReportProgress(-3, "Disparity between system and zone models caused " & sys.Zones.Item(i).Name & " to have its system unassigned.")
                            sys.RemoveZone(sys.Zones.Item(i))
                        End If
                    Next
                Next

                Dim tSurf As TPDx.Surface = Nothing
                ' The sweep half of the mark-and-sweep started at the top of this setup: every
                ' surface still flagged was not matched by any source document.
                For i = sm.Surfaces.Count - 1 To 0 Step -1
                    tSurf = sm.Surfaces(i)
                    If tSurf.bRemove Then
                        sm.Surfaces.Remove(tSurf)
                        tSurf = Nothing
                    End If
                Next
            Next

            ' Reached only when every setup and source set finished without an exception.
            TheThread.ReportProgress(-4, "Import Successful!")
        Catch ex As Exception
            ' Every error thrown above ends here, including those raised after an earlier progress
            ' message with code -2, so the caller sees a single Cancel result.
            ThreadResult = DialogResult.Cancel
            TheThread.ReportProgress(-5, "Import failed, check the source tbd is valid for Part L.")
            ' The exception text, such as the messages built for schedules or zone counts, is
            ' shown to the user in a message box.
            MsgBox("Error: " & ex.Message, , "Error")
        End Try
    End Sub

    ''' <summary>
    ''' Accepts a zone only if every check passes: output enabled, a first internal condition whose
    ''' name contains "_v4.1.4" (case-insensitive), an activity ID known to the project lookup and
    ''' not flagged isNotinNCM, and a fixed convection coefficient other than -4.
    ''' </summary>
    Private Function ZoneOKToImport(tbdZone As TBD.zone) As Boolean
        If Not CType(tbdZone, TBD.IZone).output Then Return False
        'if we didn't apply the DEC Internal condition we will potentially have problems later on
        Dim tic As TBD.InternalCondition = CType(tbdZone, TBD.IZone).GetIC(0)
        If tic Is Nothing Then Return False
        If InStr(CType(tic, TBD.IInternalCondition).name, "_v4.1.4", vbTextCompare) = 0 Then Return False
        Dim ad As UKBRData.HelperClasses.ActivityData = projField.ActivityLookupv4_1d(CType(CType(tic, TBD.IInternalCondition).GetInternalGain(), TBD.IInternalGain).activityID)
        If ad Is Nothing OrElse ad.isNotinNCM Then Return False
        If CType(tbdZone, TBD.IZone).fixedConvectionCoefficient = -4 Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Normalises the name by lower-casing it and removing spaces, so "Fan Coil" becomes "fancoil"
    ''' and matches the fancoil case.
    ''' </summary>
    Private Function SystemIntelligentGuess(sysName As String) As TPDx.HVACSystem
        Dim lsys As TPDx.HVACSystem = Nothing
        sysName = sysName.ToLower
        sysName = sysName.Replace(" ", "")
        ' Select Case True takes the first case that holds, so the order matters: "FAT VAV" gives
        ' "fatvav" and matches before the plain "vav" case, and "Mech Vent with Extract" gives
        ' "mechventwithextract" and matches the extract case before mech vent.
        Select Case True
            Case sysName.Contains("nat") And sysName.Contains("vent")
                lsys = New TPDx.sysNatVent
            Case sysName.Contains("fancoil")
                lsys = New TPDx.sysFancoil
            Case sysName.Contains("extract")
                lsys = New TPDx.sysExtractOnly
            Case sysName.Contains("mixedmode")
                lsys = New TPDx.sysMixedMode
            Case sysName.Contains("mech") And sysName.Contains("vent")
                lsys = New TPDx.sysMechVent
            Case sysName.Contains("vrf")
                lsys = New TPDx.sysVRF
            Case sysName.Contains("fatvav")
                lsys = New TPDx.sysFATVAV
            Case sysName.Contains("vav")
                lsys = New TPDx.sysVAV
            Case sysName.Contains("chilled")
                lsys = New TPDx.sysChilledCeilingChilledBeam
            Case sysName.Contains("dispvent") OrElse sysName.Contains("displacement")
                lsys = New TPDx.sysDisplacementVent
            ' CAV names are split further: "CAV Rooftop" gives "cavrooftop", the roof case; a CAV
            ' name with neither "term" nor "roof" gets the reheat class.
            Case sysName.Contains("cav")
                Select Case True
                    Case sysName.Contains("term")
                        lsys = New TPDx.sysCAVTerminal
                    Case sysName.Contains("roof")
                        lsys = New TPDx.sysCAVRooftop
                    Case Else
                        lsys = New TPDx.sysCAVReheat
                End Select
            ' A name that matches no pattern gets the occupied-unheated class, which DoWork does
            ' not report as a detected type.
            Case Else
                lsys = New TPDx.sysOccupiedUnheated
        End Select
        Return lsys
    End Function
    ''' <summary>
    ''' BackgroundWorker raises this on the thread that called RunWorkerAsync when that thread has a
    ''' synchronization context, so the controls can be updated here directly.
    ''' </summary>
    Private Sub importTBDObject_ProgressChanged(sender As Object, e As System.ComponentModel.ProgressChangedEventArgs) Handles TheThread.ProgressChanged
        ' Negative codes are messages for the tree, with -1 to -5 shown as image indices 6 to 10;
        ' any other code is treated as a progress value with its label text.
        Select Case e.ProgressPercentage
            Case -1
                ' Tree messages are dropped when no tree was passed, while the default case always
                ' uses the progress bar and label.
                If Not treeField Is Nothing Then treeField.Nodes.Add(New TreeNode(e.UserState, 6, 6))
            Case -2
                If Not treeField Is Nothing Then treeField.Nodes.Add(New TreeNode(e.UserState, 7, 7))
            Case -3
                If Not treeField Is Nothing Then treeField.Nodes.Add(New TreeNode(e.UserState, 8, 8))
            Case -4
                If Not treeField Is Nothing Then treeField.Nodes.Add(New TreeNode(e.UserState, 9, 9))
            Case -5
                If Not treeField Is Nothing Then treeField.Nodes.Add(New TreeNode(e.UserState, 10, 10))
            Case Else
                progField.Value = e.ProgressPercentage
                labelField.Text = e.UserState
        End Select

        Select Case e.ProgressPercentage
            Case 20
            Case 45
            Case 60
        End Select
    End Sub

    Private Sub importTBDObject_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles TheThread.RunWorkerCompleted
        ' Raised whether the import succeeded or failed; subscribers tell the two apart through
        ' ThreadResult.
        RaiseEvent ImportComplete()
        If frmMain.AutomatedTest = False Then
            ' Deselecting and then reselecting the first page makes the list raise selection
            ' changes even if that page was already selected; automated test runs skip this.
            frmMain.lstPages.Items.Item(0).Selected = False
            frmMain.lstPages.Items.Item(0).Selected = True
        End If
    End Sub

End Class

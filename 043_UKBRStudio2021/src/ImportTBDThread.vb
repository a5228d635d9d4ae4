''' <summary>
''' Runs an import on a BackgroundWorker that first loads a source set into the project's building
''' and then merges each source TBD into every TPDx setup model. The lighting setups gain any new
''' zones, and each source TBD is opened read-only and validated. Its zones, zone groups, guessed
''' systems, surfaces and design days are then copied into every setup. Messages travel through
''' ReportProgress: coded ones become icon nodes in the tree, and the rest drive the progress bar
''' and label. Callers construct the object, call Run and wait for ImportComplete, then read
''' ThreadResult, which the single Catch sets to Cancel when any step throws.
''' </summary>
Class ImportTBDThread

    ''' <summary>
    ''' Declared WithEvents so the Handles clauses bind DoWork, ProgressChanged and
    ''' RunWorkerCompleted; the constructor enables progress reporting, without which every
    ''' ReportProgress call in DoWork would throw InvalidOperationException.
    ''' </summary>
    Private WithEvents TheThread As System.ComponentModel.BackgroundWorker
    Private sourceField As String
    ''' <summary>
    ''' Late-bound: only its Text property is assigned, in ProgressChanged, so any object exposing a
    ''' settable Text works here.
    ''' </summary>
    Private labelField As Object
    Private progField As ProgressBar
    Private treeField As TreeView
    Private projField As UKBRData2021.Project
    ''' <summary>
    ''' True means an update of an existing import: the progress text says "Updating" and DoWork
    ''' skips guessing HVAC systems from the source zone groups.
    ''' </summary>
    Private bUpdateSourceSetField As Boolean
    Public bRepeatField As Boolean
    ''' <summary>
    ''' Stays OK unless DoWork reaches its Catch; listeners of ImportComplete read it to tell
    ''' success from failure.
    ''' </summary>
    Public ThreadResult As DialogResult = DialogResult.OK
    ''' <summary>
    ''' Raised from RunWorkerCompleted, so it fires after both successful and failed imports.
    ''' </summary>
    Public Event ImportComplete()

    ''' <summary>
    ''' The tree may be Nothing because ProgressChanged checks it, but the progress bar and label
    ''' are written directly for uncoded progress values and must be set.
    ''' </summary>
    Public Sub New(ByVal source As String, ByVal proj As UKBRData2021.Project, ByVal lbl As Object, ByVal prog As Windows.Forms.ProgressBar, ByVal tree As TreeView, ByVal bUpdateSS As Boolean, ByVal bRepeat As Boolean)
        sourceField = source
        projField = proj
        labelField = lbl
        progField = prog
        treeField = tree
        bUpdateSourceSetField = bUpdateSS
        bRepeatField = bRepeat
        TheThread = New System.ComponentModel.BackgroundWorker
        TheThread.WorkerReportsProgress = True
    End Sub

    Public Sub Run()
        ' Reset on each run so a failure recorded by an earlier run on this instance does not
        ' carry over.
        ThreadResult = DialogResult.OK
        ' RunWorkerAsync throws if the worker is still busy, so Run must not be called again
        ' before ImportComplete has fired.
        TheThread.RunWorkerAsync()
    End Sub

#Region "ThreadLoadSourceSet"
    ''' <summary>
    ''' Runs off the UI thread and touches the UI only through ReportProgress; every validation
    ''' failure below throws into the one Catch, which marks the result as Cancel and shows the
    ''' message.
    ''' </summary>
    Private Sub importTBDthread_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles TheThread.DoWork

        Try

            ' The worker is passed in so LoadSourceSet can report its own progress; a False return
            ' is turned into an exception so it takes the common failure path.
            If Not projField.Building.LoadSourceSet(sourceField, bUpdateSourceSetField, TheThread) Then
                Throw New Exception("Loading source set failed")
            End If


            If bUpdateSourceSetField Then
                TheThread.ReportProgress(8, "Updating Information for Lighting Design")
            Else
                TheThread.ReportProgress(8, "Importing Information for Lighting Design")
            End If

            ' Update the lighting information
            For Each ss In projField.Building.SourceSets
                Dim currZoneGUID = ""
                For Each z In ss.Zones
                    currZoneGUID = z.GUID
                    ' Every lighting setup lacking the zone's GUID (IndexFromGUID gives -1) gets
                    ' the GUID and the zone's cloned current lights appended together, keeping
                    ' ZoneGUIDs and LightingDetails index-aligned; zones already present keep
                    ' their existing details.
                    For Each lSetup In projField.Building.LightSetups
                        If lSetup.IndexFromGUID(currZoneGUID) = -1 Then
                            lSetup.ZoneGUIDs.Add(currZoneGUID)
                            lSetup.LightingDetails.Add(z.CurrentLights.Clone())
                        End If
                    Next
                Next
            Next

            ' Runs after every setup has the new zones, so the selected setup already holds
            ' entries for them.
            projField.Building.SetCurrentLightingSetup(projField.Building.LightingSetupSource)

            ' Set only on a fresh import; it gates the Systems section further down.
            Dim bImportFirstPart As Boolean = False
            If bUpdateSourceSetField Then
                TheThread.ReportProgress(8, "Updating Information for HVAC Setup")
            Else
                bImportFirstPart = True
                TheThread.ReportProgress(8, "Importing Information for HVAC Setup")
            End If
            If projField.Building.TPDxSource Is Nothing Then
                projField.Building.TPDxSource = New TPDx2021.Model
            End If

            'Add new zones to the tpcsource
            For Each m In projField.Building.TPDxSetups

                ' Gathers GUIDs of output zones seen in any source TBD for this setup; after all
                ' sources are read, zones not in it are dropped from the model.
                Dim collectionZoneGUID As New ObjectModel.Collection(Of String)

                ' Mark-and-sweep: every existing surface starts marked for removal, a surface
                ' matched in any source's output specs is unmarked, and those still marked are
                ' deleted once all sources are processed.
                For Each s In m.Surfaces
                    s.bRemove = True
                Next

                For Each ss In projField.Building.SourceSets

#Region "Find Zones"

                    ' Keyed by zone GUID for lookup of existing TPDx zones; ToDictionary throws if
                    ' two zones share a GUID.
                    Dim dictZones = m.Zones.ToDictionary(Function(x) x.GUID)

                    Dim srcTBD As TBD.TBDDocument = Nothing

                    Dim i, j As Integer
                    Dim tbdGroup As TBD.ZoneGroup = Nothing
                    Dim tbdZone As TBD.zone = Nothing, tbdSpec As TBD.SurfaceOutputSpec = Nothing, tbdSurface As TBD.zoneSurface = Nothing
                    Dim strTBDFile As String = ss.SourceTBD.FilePath
                    ' If the file cannot be opened, this throws so that the common failure path
                    ' marks the import as failed.
                    If Not EDSL.Controls.FileAccess.TryOpenFileReadOnly(strTBDFile, frmMain.AutomatedTest) Then Throw New Exception("Cannot open source tbd: " & strTBDFile)
                    srcTBD = Nothing
                    ' The COM document is created through the retry helper, and then opens the
                    ' file whose read-only access was just checked.
                    EDSL.Controls.Retry.RetryAction(Sub() srcTBD = New TBD.TBDDocumentClass, 5, 100)
                    srcTBD.openReadOnly(strTBDFile)
                    'Getting rid of misbehaved/outputs
                    Dim tbdPolyType As TBD.ApertureType = Nothing
                    Dim tbdSubElem As TBD.SubstituteElement = Nothing
                    Dim tbdIZAM As TBD.IZAM = Nothing
                    Dim tbdShade As TBD.FeatureShade = Nothing
                    Dim HeatDesignDay As TBD.HeatingDesignDay = Nothing
                    Dim CoolDesignDay As TBD.CoolingDesignDay = Nothing
                    Dim IC As TBD.InternalCondition = Nothing

                    ' Aperture types, substitute elements, feature shades and IZAMs are each
                    ' walked by index until the getter returns Nothing; a missing first day type
                    ' yields only a warning, never a failure.
                    i = 0
                    tbdPolyType = srcTBD.Building.GetApertureType(i)
                    While (Not tbdPolyType Is Nothing)
                        Dim daytype As TBD.DayType
                        daytype = tbdPolyType.GetDayType(0)
                        If daytype Is Nothing Then
                            TheThread.ReportProgress(ThreadProgress.ImportTBDProgress.LoadSourceFileWarning, tbdPolyType.name + " has no daytypes applied.")
                        End If
                        i = i + 1
                        tbdPolyType = srcTBD.Building.GetApertureType(i)
                    End While

                    i = 0
                    tbdSubElem = srcTBD.Building.GetSubstituteElement(i)
                    While (Not tbdSubElem Is Nothing)
                        Dim daytype As TBD.DayType
                        daytype = tbdSubElem.GetDayType(0)
                        If daytype Is Nothing Then
                            TheThread.ReportProgress(ThreadProgress.ImportTBDProgress.LoadSourceFileWarning, tbdSubElem.name + " has no daytypes applied.")
                        End If
                        i = i + 1
                        tbdSubElem = srcTBD.Building.GetSubstituteElement(i)
                    End While

                    i = 0
                    tbdShade = srcTBD.Building.GetFeatureShade(i)
                    While (Not tbdShade Is Nothing)
                        Dim daytype As TBD.DayType
                        daytype = tbdShade.GetDayType(0)
                        If daytype Is Nothing Then
                            TheThread.ReportProgress(ThreadProgress.ImportTBDProgress.LoadSourceFileWarning, tbdShade.name + " has no daytypes applied.")
                        End If
                        i = i + 1
                        tbdShade = srcTBD.Building.GetFeatureShade(i)
                    End While

                    i = 0
                    tbdIZAM = srcTBD.Building.GetIZAM(i)
                    While (Not tbdIZAM Is Nothing)
                        Dim daytype As TBD.DayType
                        daytype = tbdIZAM.GetDayType(0)
                        If daytype Is Nothing Then
                            TheThread.ReportProgress(ThreadProgress.ImportTBDProgress.LoadSourceFileWarning, tbdIZAM.name + " has no daytypes applied.")
                        End If
                        i = i + 1
                        tbdIZAM = srcTBD.Building.GetIZAM(i)
                    End While

                    'prevent import as tbd source if discovering schedules in IC
                    i = 0
                    ' Only internal conditions assigned to at least one zone are checked; any
                    ' schedule on their gain, thermostat or emitter profiles aborts the import
                    ' after releasing the document.
                    IC = srcTBD.Building.GetIC(i)
                    While (Not IC Is Nothing)
                        If Not IC.GetZone(0) Is Nothing Then
                            Dim bScheduleApplied As Boolean = False
                            ' Profile indices 1 to 21 inclusive are probed; a missing profile at
                            ' an index is skipped rather than ending the scan.
                            For j = 1 To 21
                                If Not IC.GetInternalGain.GetProfile(j) Is Nothing AndAlso Not IC.GetInternalGain.GetProfile(j).schedule Is Nothing Then bScheduleApplied = True
                                If Not IC.GetThermostat.GetProfile(j) Is Nothing AndAlso Not IC.GetThermostat.GetProfile(j).schedule Is Nothing Then bScheduleApplied = True
                            Next
                            If Not IC.GetHeatingEmitter.GetProfile.schedule Is Nothing Then bScheduleApplied = True
                            If Not IC.GetCoolingEmitter.GetProfile.schedule Is Nothing Then bScheduleApplied = True
                            If bScheduleApplied Then
                                Dim msg As String = "Cannot proceed - Internal Condition """ & IC.name & """ has one or more schedules applied."
                                TheThread.ReportProgress(ThreadProgress.ImportTBDProgress.LoadSourceFileError, msg)
                                EDSL.Controls.FileAccess.ClearCOMObject(srcTBD)
                                srcTBD = Nothing
                                Throw New Exception(msg)
                            End If
                        End If
                        i = i + 1
                        IC = srcTBD.Building.GetIC(i)
                    End While

                    'Checking there are shading days.
                    Dim shadeDays As Object = srcTBD.Building.GetShadeDays()
                    ' Bubble sort of entries 1 to 365 into ascending order: pass i compares pairs
                    ' j and j+1 for j up to 365-i, so the first pass compares 1..364 against
                    ' 2..365 and the last pass compares nothing.
                    For i = 1 To 365
                        Dim stopAt As Integer = 365 - i
                        For j = 1 To stopAt
                            If shadeDays(j + 1) < shadeDays(j) Then
                                Dim tempVal As Long = shadeDays(j)
                                shadeDays(j) = shadeDays(j + 1)
                                shadeDays(j + 1) = tempVal
                            End If
                        Next
                    Next
                    ' After sorting, the scan looks for the first entry that is not -1 and leaves
                    ' the loop early when it finds one.
                    For i = 1 To 365
                        If Not shadeDays(i) = -1 Then
                            If i + 1 < 366 Then
                                Exit For
                            End If
                        End If
                    Next
                    ' A For loop that finishes without Exit For leaves its counter at 366, which
                    ' is the case that means no usable shading entry was found; it is reported as
                    ' a warning, not an error.
                    If i >= 366 Then
                        Dim errmsg As String = "No shading data in source file. It is not possible to generate buildings unless the 3D file is exported with shading data."
                        TheThread.ReportProgress(ThreadProgress.ImportTBDProgress.LoadSourceFileWarning, errmsg)
                    End If

                    'Zones
                    i = 0
                    ' Zones whose output flag is off are skipped and never collected; each output
                    ' zone is matched by GUID to an existing TPDx zone or created and added, and
                    ' its name, volume and area are refreshed on every import.
                    While (Not srcTBD.Building.GetZone(i) Is Nothing)
                        tbdZone = srcTBD.Building.GetZone(i)
                        If Not tbdZone.output Then
                            i = i + 1
                            Continue While
                        End If

                        collectionZoneGUID.Add(tbdZone.GUID)
                        Dim tpdZone As TPDx2021.Zone

                        If dictZones.Keys.Contains(tbdZone.GUID) Then
                            tpdZone = dictZones.Item(tbdZone.GUID)
                        Else
                            tpdZone = New TPDx2021.Zone(m, tbdZone.name, tbdZone.volume, tbdZone.floorArea)
                            tpdZone.GUID = tbdZone.GUID
                            m.Zones.Add(tpdZone)
                        End If
                        tpdZone.SetName(tbdZone.name)
                        tpdZone.SetVolume(tbdZone.volume)
                        tpdZone.SetArea(tbdZone.floorArea)
                        ' Temperature limits come from the source only when the zone has an
                        ' internal condition; otherwise the fixed values 150 and -50 are used.
                        If Not tbdZone.GetIC(0) Is Nothing Then
                            tpdZone.UpperLimit = tbdZone.GetUpperLimitForDeltaT
                            tpdZone.LowerLimit = tbdZone.GetLowerLimitForDeltaT
                        Else
                            tpdZone.UpperLimit = 150
                            tpdZone.LowerLimit = -50
                        End If
                        ' A zone is visible only if ZoneOKToImport accepts it and its facade
                        ' length is not -1; visibility drives system membership and the later
                        ' checks.
                        If ZoneOKToImport(tbdZone) AndAlso tbdZone.facadeLength <> -1 Then
                            tpdZone.Visible = True
                        Else
                            tpdZone.Visible = False
                        End If
                        ' Sweeps the whole model, not just this zone, each time a source zone is
                        ' processed: every invisible zone loses its system and DHW group,
                        ' including zones hidden earlier or by another source.
                        For Each z In m.Zones
                            If Not z.Visible Then
                                If Not z.System Is Nothing Then
                                    z.System.RemoveZone(z)
                                    z.System = Nothing
                                End If
                                z.DHWGroup = Nothing
                            End If
                        Next
                        ' Group membership is rebuilt from the source each time; groups are
                        ' matched by name across the model, created when missing, and added to a
                        ' zone at most once.
                        tpdZone.ZoneGroups.Clear()

                        j = 0
                        tbdGroup = tbdZone.GetZoneGroup(j)
                        ' Bounded by GetZoneGroupCount rather than by a Nothing result, so a
                        ' missing group only writes a console line and the loop moves on.
                        While (j < tbdZone.GetZoneGroupCount)

                            If Not tbdGroup Is Nothing Then
                                Dim tpdGroup = m.ZoneGroupByName(tbdGroup.name)

                                If tpdGroup Is Nothing Then
                                    tpdGroup = New TPDx2021.ZoneGroup(m)
                                    tpdGroup.Name = tbdGroup.name
                                    m.ZoneGroups.Add(tpdGroup)
                                End If
                                If Not tpdZone.ZoneGroups.Contains(tpdGroup) Then
                                    tpdZone.ZoneGroups.Add(tpdGroup)
                                End If

                            Else
                                Console.WriteLine("zg not found")
                            End If
                            j = j + 1
                            tbdGroup = tbdZone.GetZoneGroup(j)
                        End While
                        ' A second internal condition at index 1 aborts the import; a zone may
                        ' carry at most one.
                        If Not tbdZone.GetIC(1) Is Nothing Then
                            Dim msg = "Zone """ & tbdZone.name & """  has more than one internal condition."
                            TheThread.ReportProgress(ThreadProgress.ImportTBDProgress.LoadSourceFileError, msg)
                            EDSL.Controls.FileAccess.ClearCOMObject(srcTBD)
                            srcTBD = Nothing
                            Throw New Exception(msg)
                        End If
                        i = i + 1
                    End While

                    ' Both this check and the visibility check below release the document before
                    ' throwing the same message.
                    If m.Zones.Count = 0 Then
                        EDSL.Controls.FileAccess.ClearCOMObject(srcTBD)
                        srcTBD = Nothing
                        Dim msg2 = "No servicable zones in model." & vbNewLine &
                            "Ensure that your zones have the latest version of the NCM internal conditions applied."
                        TheThread.ReportProgress(ThreadProgress.ImportTBDProgress.LoadSourceFileError, msg2)
                        Throw New Exception(msg2)
                    End If

                    Dim bServicableZoneExists = False
                    For Each z In m.Zones
                        If z.Visible Then
                            bServicableZoneExists = True
                            Exit For
                        End If
                    Next
                    If Not bServicableZoneExists Then
                        EDSL.Controls.FileAccess.ClearCOMObject(srcTBD)
                        srcTBD = Nothing
                        Dim msg2 = "No servicable zones in model." & vbNewLine & "Ensure that your zones have the latest version of the NCM internal conditions applied."
                        TheThread.ReportProgress(ThreadProgress.ImportTBDProgress.LoadSourceFileError, msg2)
                        Throw New Exception(msg2)
                    End If

                    ' Rebuilt so zones created above resolve by GUID in the Systems and Surfaces
                    ' sections.
                    dictZones = m.Zones.ToDictionary(Function(x) x.GUID)
                    If bImportFirstPart Then
                        'Systems
                        i = 0
                        tbdGroup = srcTBD.Building.GetZoneGroup(i)
                        While (Not tbdGroup Is Nothing)
                            ' Only source zone groups whose type is 1 are turned into systems.
                            If tbdGroup.type = 1 Then
                                Dim sys As TPDx2021.HVACSystem = SystemIntelligentGuess(m, tbdGroup.name)

                                ' A warning naming the group is reported whenever the guessed
                                ' system's Type is not RefurbishmentSystem.
                                If sys.Type <> TPDx2021.tpdxEnums.SystemType.RefurbishmentSystem Then TheThread.ReportProgress(ThreadProgress.ImportTBDProgress.SystemsWarning, tbdGroup.name + " system type detected.")
                                sys.Name = tbdGroup.name
                                sys.Multiplicity = 1

                                j = 0
                                ' Zones rejected by ZoneOKToImport are skipped; accepted ones are
                                ' output zones added above, so the dictionary lookup finds them.
                                ' Only visible zones without a system are added, so a zone in two
                                ' such groups joins the first one.
                                While Not tbdGroup.GetZone(j) Is Nothing
                                    tbdZone = tbdGroup.GetZone(j)
                                    If Not ZoneOKToImport(tbdZone) Then
                                        j += 1
                                        Continue While
                                    End If
                                    Dim tpdZone = dictZones.Item(tbdZone.GUID)
                                    If tpdZone.Visible AndAlso tpdZone.System Is Nothing Then sys.AddZone(tpdZone)
                                    j = j + 1
                                End While
                                ' A system that gained no zones is discarded rather than added to
                                ' the model.
                                If sys.Zones.Count > 0 Then m.Systems.Add(sys)
                            End If
                            i = i + 1
                            tbdGroup = srcTBD.Building.GetZoneGroup(i)
                        End While
                    End If

                    'Standard Surfaces
                    i = 0
                    ' Eligibility flags come from the spec: a solarGain of -1 makes its surfaces
                    ' both PV and solar eligible, and a dryBulbTemp of -1 makes them displacement
                    ' eligible.
                    tbdSpec = srcTBD.Building.GetSurfaceOutputSpec(i)
                    While (Not tbdSpec Is Nothing)
                        Dim bInsertPv As Boolean = False
                        Dim bInsertSolar As Boolean = False
                        Dim bInsertDisplacement As Boolean = False
                        If tbdSpec.solarGain = -1 Then
                            bInsertPv = True
                        End If

                        If tbdSpec.solarGain = -1 Then
                            bInsertSolar = True
                        End If

                        If tbdSpec.dryBulbTemp = -1 Then
                            bInsertDisplacement = True
                        End If

                        j = 0
                        tbdSurface = tbdSpec.GetSurface(j)
                        If tbdSurface Is Nothing Then
                            TheThread.ReportProgress(ThreadProgress.ImportTBDProgress.LoadSourceFileWarning, tbdSpec.name + " is not applied to any surfaces.")
                        End If

                        While (Not tbdSurface Is Nothing)

                            ' Surfaces of non-output zones are skipped, matching the zone loop,
                            ' which never created TPDx zones for them.
                            If Not tbdSurface.zone.output Then
                                j += 1
                                tbdSurface = tbdSpec.GetSurface(j)
                                Continue While
                            End If

                            'Found a corresponding surface either update or add a new one.
                            Dim bUpdatingSurface As Boolean = False
                            Dim tpdSurface As TPDx2021.Surface
                            ' A surface is matched by its zone's GUID plus surface number; a match
                            ' is updated in place and unmarked, otherwise a new surface is built
                            ' for the zone found in dictZones.
                            For Each s In m.Surfaces
                                Dim currTBDZone As TBD.zone = tbdSurface.zone
                                If s.Zone.GUID = currTBDZone.GUID AndAlso s.Number = tbdSurface.number Then
                                    s.bRemove = False
                                    s.Area = tbdSurface.area
                                    s.DisplacementEligible = bInsertDisplacement
                                    s.SolarEligible = bInsertSolar
                                    s.PVEligible = bInsertPv

                                    If Not tbdSurface.buildingElement Is Nothing Then
                                        s.BEName = tbdSurface.buildingElement.name
                                    End If
                                    bUpdatingSurface = True
                                    Exit For
                                End If
                            Next
                            If Not bUpdatingSurface Then
                                'Surface not found, creating it now.
                                tpdSurface = New TPDx2021.Surface(m, dictZones(tbdSurface.zone.GUID), bInsertPv, bInsertSolar, bInsertDisplacement, tbdSurface.number, tbdSurface.area)
                                If Not tbdSurface.buildingElement Is Nothing Then
                                    tpdSurface.BEName = tbdSurface.buildingElement.name
                                End If
                                tpdSurface.bRemove = False
                                m.Surfaces.Add(tpdSurface)
                            End If


                            j = j + 1
                            tbdSurface = tbdSpec.GetSurface(j)
                        End While

                        i = i + 1
                        tbdSpec = srcTBD.Building.GetSurfaceOutputSpec(i)
                    End While

                    'Heating Design Days
                    i = 0
                    ' The warning is reported once if any heating design day exists; each day
                    ' becomes a DesignCondition unless one with the same name already exists.
                    HeatDesignDay = srcTBD.Building.GetHeatingDesignDay(i)
                    If Not HeatDesignDay Is Nothing Then
                        TheThread.ReportProgress(ThreadProgress.ImportTBDProgress.LoadSourceFileWarning, "Source tbd contains heating design days.")
                    End If
                    While (Not HeatDesignDay Is Nothing)
                        Dim newDD As TPDx2021.DesignCondition
                        newDD = New TPDx2021.DesignCondition(TPDx2021.tpdxEnums.DesignConditionType.HeatingDay, HeatDesignDay.name, 1, 24)
                        Dim alreadyImported As Boolean = False
                        ' The duplicate test compares names only, across all plantroom design
                        ' conditions of either type.
                        For Each dd In m.Plantroom.DesignConditions
                            If dd.Name = newDD.Name Then
                                alreadyImported = True
                                Exit For
                            End If
                        Next
                        If Not alreadyImported Then
                            m.Plantroom.DesignConditions.Add(newDD)
                        End If
                        i = i + 1
                        HeatDesignDay = srcTBD.Building.GetHeatingDesignDay(i)
                    End While

                    'Cooling Design Days
                    i = 0
                    ' Handled exactly like heating design days, but with the CoolingDay condition
                    ' type.
                    CoolDesignDay = srcTBD.Building.GetCoolingDesignDay(i)
                    If Not CoolDesignDay Is Nothing Then
                        TheThread.ReportProgress(ThreadProgress.ImportTBDProgress.LoadSourceFileWarning, "Source tbd contains cooling design days.")
                    End If
                    While (Not CoolDesignDay Is Nothing)
                        Dim newDD As TPDx2021.DesignCondition
                        newDD = New TPDx2021.DesignCondition(TPDx2021.tpdxEnums.DesignConditionType.CoolingDay, CoolDesignDay.name, 1, 24)
                        Dim alreadyImported As Boolean = False
                        For Each dd In m.Plantroom.DesignConditions
                            If dd.Name = newDD.Name Then
                                alreadyImported = True
                                Exit For
                            End If
                        Next
                        If Not alreadyImported Then
                            m.Plantroom.DesignConditions.Add(newDD)
                        End If
                        i = i + 1
                        CoolDesignDay = srcTBD.Building.GetCoolingDesignDay(i)
                    End While
                    TheThread.ReportProgress(0, "")

                    ' Closed and released after each source so the next source set opens a fresh
                    ' document.
                    srcTBD.close()
                    EDSL.Controls.FileAccess.ClearCOMObject(srcTBD)
                    srcTBD = Nothing

#End Region
                Next

                ' Walks backwards so removals do not shift unvisited indices. A zone present in
                ' the building and seen in a source is hidden and unassigned if its activity ID
                ' has no lookup entry. Seen in the building only, it is removed. Missing from the
                ' building, it is only hidden.
                For i = m.Zones.Count - 1 To 0 Step -1
                    Dim z As TPDx2021.Zone = m.Zones(i)
                    Dim ucz = projField.Building.GetZoneByGUID(z.GUID)
                    If Not ucz Is Nothing Then
                        If collectionZoneGUID.Contains(z.GUID) Then
                            If UKBRData2021.Project.ActivityLookupv2021(ucz.ActivityID) Is Nothing Then
                                z.Visible = False
                                If Not z.System Is Nothing Then z.System.RemoveZone(z)
                            End If
                        Else
                            If Not z.System Is Nothing Then z.System.RemoveZone(z)
                            m.Zones.Remove(z)
                        End If
                    Else
                        z.Visible = False
                    End If
                Next

                ' Reconciles each system in both directions, again iterating backwards because
                ' RemoveZone shrinks the lists being walked.
                For Each sys In m.Systems
                    For i = sys.Members.Count - 1 To 0 Step -1
                        Dim currGUID = sys.Members(i).Zone.GUID
                        Dim corZone = m.ZoneByGUID(currGUID)
                        ' Members whose zone is gone or hidden are removed, but only a zone that
                        ' is gone from the model produces a warning.
                        If corZone Is Nothing OrElse Not corZone.Visible Then
                            If corZone Is Nothing Then
                                TheThread.ReportProgress(ThreadProgress.ImportTBDProgress.SystemsWarning, "Disparity between system and zone models caused " & sys.Members(i).Zone.Name & " to have its system unassigned.")
                            End If
                            sys.RemoveZone(sys.Members(i).Zone)
                        End If
                    Next
                    ' Zones in the system that have no matching member record are removed with a
                    ' warning.
                    For i = sys.Zones.Count - 1 To 0 Step -1
                        Dim corZone = sys.FindMemberByGUID(sys.Zones(i).GUID)
                        If corZone Is Nothing Then
                            TheThread.ReportProgress(ThreadProgress.ImportTBDProgress.SystemsWarning, "Disparity between system and zone models caused " & sys.Zones(i).Name & " to have its system unassigned.")
                            sys.RemoveZone(sys.Zones(i))
                        End If
                    Next
                Next

                Dim surf As TPDx2021.Surface = Nothing
                ' The sweep half of the surface mark-and-sweep: any surface no source output spec
                ' claimed is deleted.
                For i = m.Surfaces.Count - 1 To 0 Step -1
                    surf = m.Surfaces(i)
                    If surf.bRemove Then
                        m.Surfaces.Remove(surf)
                        surf = Nothing
                    End If
                Next
            Next

            TheThread.ReportProgress(ThreadProgress.ImportTBDProgress.TBDLoaded, "Import Successful!")

        Catch ex As Exception
            ' Any exception ends the whole import here, so changes made to the models before the
            ' failure stay in place.
            ThreadResult = DialogResult.Cancel
            TheThread.ReportProgress(ThreadProgress.ImportTBDProgress.GenericError, "Import failed, check the source tbd is valid for Part L.")
            MsgBox("Error: " & ex.Message, MsgBoxStyle.OkOnly, "Error")
        End Try

    End Sub

    ''' <summary>
    ''' Accepts a zone only if it is an output zone, has a first internal condition, and passes the
    ''' name, activity and convection coefficient checks below.
    ''' </summary>
    Private Function ZoneOKToImport(ByVal tbdZone As TBD.zone) As Boolean
        If Not tbdZone.output Then Return False
        Dim ic As TBD.InternalCondition = tbdZone.GetIC(0)
        If ic Is Nothing Then
            Return False
        Else
            ' InStr with text comparison is case-insensitive and returns 0 when the text is
            ' absent, so "Office_V6.1" passes and "Office_v6.0" is rejected.
            If InStr(ic.name, "_v6.1", CompareMethod.Text) = 0 Then
                Return False 'Importing 6.1 Zones in 2022
            Else
                ' The activity ID comes from the internal gain; an ID with no lookup entry, or one
                ' flagged isNotinNCM, rejects the zone.
                Dim actData As UKBRData2021.HelperClasses.ActivityData = UKBRData2021.Project.ActivityLookupv2021(ic.GetInternalGain.activityID)
                If actData Is Nothing OrElse actData.isNotinNCM Then
                    Return False
                ElseIf tbdZone.fixedConvectionCoefficient = -4 Then
                    Return False
                Else
                    Return True
                End If
            End If


        End If
    End Function

    ''' <summary>
    ''' Lower-cases the name and strips spaces, then the first matching case wins, so order matters.
    ''' "Fan Coil VAV" becomes "fancoilvav" and yields sysFancoil before the vav case. "FAT VAV"
    ''' matches fatvav before vav. "Mech Vent Extract" matches extract before mech and vent.
    ''' </summary>
    Private Function SystemIntelligentGuess(ByVal proj As TPDx2021.Model, ByVal sysName As String) As TPDx2021.HVACSystem
        Dim sys As TPDx2021.HVACSystem = Nothing
        sysName = sysName.ToLower
        sysName = sysName.Replace(" ", "")
        Select Case True
            Case sysName.Contains("nat") And sysName.Contains("vent")
                sys = New TPDx2021.sysNatVent(proj)
            Case sysName.Contains("fan") And sysName.Contains("coil")
                sys = New TPDx2021.sysFancoil(proj)
            Case sysName.Contains("extract")
                sys = New TPDx2021.sysExtractOnly(proj)
            Case sysName.Contains("mixed") And sysName.Contains("mode")
                sys = New TPDx2021.sysMixedMode(proj)
            Case sysName.Contains("mech") And sysName.Contains("vent")
                sys = New TPDx2021.sysMechVent(proj)
            Case sysName.Contains("vrf")
                sys = New TPDx2021.sysVRF(proj)
            Case sysName.Contains("fatvav")
                sys = New TPDx2021.sysFATVAV(proj)
            Case sysName.Contains("vav")
                sys = New TPDx2021.sysVAV(proj)
            Case sysName.Contains("chilled")
                sys = New TPDx2021.sysChilledCeilingChilledBeam(proj)
            ' Either substring alone selects displacement ventilation.
            Case sysName.Contains("dispvent"), sysName.Contains("displacement")
                sys = New TPDx2021.sysDisplacementVent(proj)
            ' Within CAV names, "term" is tested before "roof", so "CAV Roof Terminal" gives
            ' sysCAVTerminal; any other CAV name gives sysCAVReheat.
            Case sysName.Contains("cav")
                Select Case True
                    Case sysName.Contains("term")
                        sys = New TPDx2021.sysCAVTerminal(proj)
                    Case sysName.Contains("roof")
                        sys = New TPDx2021.sysCAVRooftop(proj)
                    Case Else
                        sys = New TPDx2021.sysCAVReheat(proj)
                End Select
            Case Else
                ' A name matching none of the cases yields sysOccupiedUnheated, so this function
                ' never returns Nothing.
                sys = New TPDx2021.sysOccupiedUnheated(proj)
        End Select
        Return sys
    End Function

    ''' <summary>
    ''' The BackgroundWorker raises this on the starting thread's synchronization context, so the
    ''' tree, bar and label are updated there. Codes from ThreadProgress become tree nodes with
    ''' image indices 6 to 10, silently dropped when no tree was given. Any other value becomes the
    ''' bar's Value, which throws if it lies outside the bar's Minimum to Maximum range.
    ''' </summary>
    Private Sub importTBDObject_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles TheThread.ProgressChanged
        Select Case e.ProgressPercentage
            Case ThreadProgress.ImportTBDProgress.LoadSourceFileWarning
                If Not treeField Is Nothing Then treeField.Nodes.Add(New System.Windows.Forms.TreeNode(e.UserState, 6, 6))
            Case ThreadProgress.ImportTBDProgress.LoadSourceFileError
                If Not treeField Is Nothing Then treeField.Nodes.Add(New System.Windows.Forms.TreeNode(e.UserState, 7, 7))
            Case ThreadProgress.ImportTBDProgress.SystemsWarning
                If Not treeField Is Nothing Then treeField.Nodes.Add(New System.Windows.Forms.TreeNode(e.UserState, 8, 8))
            Case ThreadProgress.ImportTBDProgress.TBDLoaded
                If Not treeField Is Nothing Then treeField.Nodes.Add(New System.Windows.Forms.TreeNode(e.UserState, 9, 9))
            Case ThreadProgress.ImportTBDProgress.GenericError
                If Not treeField Is Nothing Then treeField.Nodes.Add(New System.Windows.Forms.TreeNode(e.UserState, 10, 10))
            Case Else
                progField.Value = e.ProgressPercentage
                labelField.Text = e.UserState
        End Select
    End Sub

    ''' <summary>
    ''' Raised after DoWork returns or has caught its exception, so listeners see the final
    ''' ThreadResult. Outside automated tests the main form's page list is then set back to index 0.
    ''' </summary>
    Private Sub importTBDObject_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles TheThread.RunWorkerCompleted
        RaiseEvent ImportComplete()
        If Not frmMain.AutomatedTest Then frmMain.lstPages.SelectedIndex = 0
    End Sub

#End Region

End Class

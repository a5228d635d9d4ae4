' Runs a multi-page wizard that builds a systems project model in one of three ways: from newly
' added results files, from an existing project file, or from the zones, systems and circuits of
' the currently open TPD document. The Next and Back handlers work out a page step from the
' current page index and the selected options, then initialise the destination page's panel with
' the shared model, which is saved after each forward move. Results files are imported on a
' BackgroundWorker whose progress events update the list and progress bar on the UI thread, and
' the wizard stays locked until the worker completes. SetPointer must be called before Launch,
' because Launch shows the form modally and page setup reads the active document.
Imports System.Text
Imports EDSL.Controls.FileAccess

''' <summary>
''' The three GUID constants below are the identities registered for the class, its interface and
''' its events, so changing any of them changes what COM clients bind to.
''' </summary>
<ComClass(frmHost.ClassId, frmHost.InterfaceId, frmHost.EventsId)>
Public Class frmHost

#Region "COM GUIDs"
    Public Const ClassId As String = "d43d3381-bece-4c81-a376-64dd3e571e43"
    Public Const InterfaceId As String = "7953f3b3-04d9-4f8d-b51a-5efa23557030"
    Public Const EventsId As String = "12bb4e33-b0e9-41ac-8108-72c542e3c5f7"
#End Region

    ''' <summary>
    ''' Combo entry that pairs display text with a plant room. ToString returns the text so the
    ''' combo shows it, and a Nothing plant room marks the create-new entry, which DoTPDImport turns
    ''' into a Nothing ExistingPlantroom.
    ''' </summary>
    Private Class PlantComboItem
        Public text As String
        Public plantroom As TPD.PlantRoom
        Public Sub New(_text As String, _plantroom As TPD.PlantRoom)
            text = _text
            plantroom = _plantroom
        End Sub
        Public Overrides Function ToString() As String
            Return text
        End Function
    End Class

    ''' <summary>
    ''' Model shared by every page. It is Nothing until a project is created, opened, imported or
    ''' passed to InitModel, and it is saved after each forward step once set.
    ''' </summary>
    Private TheProject As Model
    ''' <summary>
    ''' Step is how many pages to advance, and 0 keeps the current page. The first Select adjusts
    ''' the step by page index and validates; the second prepares the destination page (index +
    ''' step). Example: on page 1 with radOld checked, the step is 2, so the wizard lands on page 3
    ''' and btnImport_Click opens the project picker straight away.
    ''' </summary>
    Private Sub WizardForm1_Next(ByVal sender As Object, ByVal e As EDSL.Controls.Wizard.WizardForm.EventNextArgs) Handles WizardForm1.Next
        ' The export stage page starts with a step of 0, so Next stays put there unless a
        ' page-index case below overrides it.
        If e.CurrentPage.GetType Is GetType(pnlStageExport) Then
            e.Step = 0
        Else
            e.Step = 1
        End If
        Select Case WizardForm1.PageIndex
            Case 1
                Select Case True
                    ' Routes from page 1: radNew goes to page 2 (results list), radOld goes to
                    ' page 3 (existing project), and radCurrent goes to page 4 only after
                    ' DoTPDImport has built the model. If that import fails, the wizard stays on
                    ' page 1.
                    Case radNew.Checked
                        ExistingFile = False
                        e.Step = 1
                    Case radOld.Checked
                        ExistingFile = False
                        e.step = 2
                    Case radCurrent.Checked
                        e.Step = 3
                        ExistingFile = True
                        If Not DoTPDImport() Then
                            e.Step = 0
                            Exit Sub
                        End If
                End Select
            Case 2
                 ' Page 2 needs at least one imported results file. A step of 2 skips page 3,
                 ' which is only for opening an existing project.
                 If lvwTSD.Items.Count = 0 Then
                        e.Step = 0
                    Else
                        e.Step = 2
                 End If
            Case 3
                ' txtImport is filled only when btnImport_Click has opened the project and
                ' resolved all its file paths, so an empty box blocks the move.
                If txtImport.Text = "" Then
                    e.Step = 0
                Else
                    e.Step = 1
                End If
            ' With no systems, or only unassigned (imported) systems, a step of 2 skips page 5 and lands on page 6.
            ' Back from page 6 applies the same rule.
            Case 4
                Dim aircon As Boolean = True
                For Each sys As HVACSystem In TheProject.Systems
                    If sys.Type <> tpdxEnums.SystemType.sysUnassigned Then
                        aircon = False
                        Exit For
                    End If
                Next
                If aircon Then
                    e.Step = 2
                Else
                    e.Step = 1
                End If
            ' Pages 0 and 13 have no panel validation.
            Case 0, 13
            Case Else
                ' Other pages host a pnlBase as their first control; a failed ValidatePage keeps
                ' the user on the page and skips the save below.
                If Not CType(e.CurrentPage.Controls(0), pnlBase).ValidatePage() Then
                    e.Step = 0
                    Exit Sub
                End If
        End Select
        Dim pnl As pnlBase
        ' Prepares the page about to be shown.
        Select Case WizardForm1.PageIndex + e.Step
            ' The plant room list is rebuilt each time page 1 is entered. Index 0 is the
            ' create-new entry, followed by the document's plant rooms fetched by one-based index.
            ' radCurrent is offered only when the document holds results data.
            Case 1
                cmbPlantroom.Items.Clear()
                cmbPlantroom.Items.Add(New PlantComboItem("<Create New Plantroom>", Nothing))
                For i = 1 To activeDoc.EnergyCentre.GetPlantRoomCount
                    Dim plr As TPD.PlantRoom = activeDoc.EnergyCentre.GetPlantRoom(i)
                    cmbPlantroom.Items.Add(New PlantComboItem(plr.Name, plr))
                Next
                cmbPlantroom.SelectedIndex = 0
                If activeDoc.EnergyCentre.GetTSDDataCount > 0 Then
                    radCurrent.Enabled = True
                Else
                    radCurrent.Enabled = False
                End If
            ' Entering page 2 hides the progress display and opens the add-results dialog
            ' immediately.
            Case 2
                lblImport.Visible = False
                progImport.Visible = False
                btnAddTSD_Click(Nothing, Nothing)
            ' Entering page 3 opens the project picker immediately; the success label is hidden
            ' only while no file has been chosen yet.
            Case 3
                If txtImport.Text = "" Then
                    lblImportDone.Visible = False
                End If
                btnImport_Click(Nothing, Nothing)
            Case 0, 13
            Case Else
                ' All other destinations get their panel initialised with the current model.
                pnl = WizardForm1.Pages(WizardForm1.PageIndex + e.Step).Controls(0)
                pnl.Initialise(TheProject)
                TasAssert(Not TheProject Is Nothing)
        End Select
        ' Reached even when the step is 0 (for example, an empty results list), so the project
        ' file is rewritten whenever the handler did not exit early.
        If Not TheProject Is Nothing Then
            SaveProject(TheProject, TheProject.Path)
        End If
    End Sub
    ''' <summary>
    ''' Resets the model and the shared converter and plant room state left from an earlier run,
    ''' localises every page, then blocks in ShowDialog until the form closes.
    ''' </summary>
    Public Sub Launch()
        ' Must come before the resource lookups below, because they read the current UI culture.
        Threading.Thread.CurrentThread.CurrentUICulture = Globalization.CultureInfo.GetCultureInfo(OurLanguage)
        ' Releases the COM converter from a previous run before dropping the reference.
        ClearCOMObject(Converter)
        Converter = Nothing
        TheProject = Nothing
        ExistingPlantroom = Nothing
        SetLaunchClient(LaunchClientType.Systems)
        dlgOpen.Filter = FmtStr("FMT_TasResultsFilter", "(*.tsd)|*.tsd")
        dlgOpen.Title = RM.GetString("LBL_AddTSD")
        WizardWelcomePage1.Description2 = RM.GetString("STR_ThisToolWillGuideYouThrough")
        WizardWelcomePage1.Title = RM.GetString("LBL_WelcomeTasSystemsProjectWizard")
        WizardPageBase11.Description = RM.GetString("STR_SelectNewOrExisting")
        WizardPageBase11.Title = RM.GetString("LBL_ProjectType")
        radNew.Text = RM.GetString("LBL_CreateANewProject")
        radOld.Text = RM.GetString("LBL_ImportAnExistingTPDXProject")
        lblPlantroom.Text = RM.GetString("LBL_Plantroom")
        radCurrent.Text = RM.GetString("STR_ModifyTheExistingSystemsProject")
        WizardPageBase10.Description = RM.GetString("STR_SelectWhichFilesWillBeUsed")
        WizardPageBase10.Title = RM.GetString("LBL_ProjectSetup")
        ColumnHeader1.Text = RM.GetString("LBL_ResultsFileTSD")
        ColumnHeader2.Text = RM.GetString("LBL_BuildingDesignerFileTBD")
        btnAddTSD.Text = RM.GetString("LBL_AddDotTSD")
        lblImport.Text = RM.GetString("LBL_ImportDetails")
        WizardPageBase12.Description = RM.GetString("STR_SelectTheExistingProjectToImport")
        WizardPageBase12.Title = RM.GetString("LBL_ProjectSetup")
        lblImportDone.Text = RM.GetString("LBL_ImportSuccessful")
        WizardPageBase1.Description = RM.GetString("STR_CreateSystemGroupsByDragging")
        WizardPageBase1.Title = RM.GetString("LBL_ZoneAssignment")
        WizardPageBase2.Description = RM.GetString("STR_SelectAndConfigureSystems")
        WizardPageBase2.Title = RM.GetString("LBL_AirSideConfiguration")
        WizardPageBase4.Description = RM.GetString("STR_CreateAndConfigureHeatingCircuits")
        WizardPageBase4.Title = RM.GetString("LBL_HeatingCircuitConfiguration")
        WizardPageBase5.Description = RM.GetString("STR_CreateAndConfigureCoolingCircuits")
        WizardPageBase5.Title = RM.GetString("LBL_CoolingCircuitConfiguration")
        WizardPageBase6.Description = RM.GetString("STR_CreateAndConfigureDHWCircuits")
        WizardPageBase6.Title = RM.GetString("LBL_DHWCircuitConfiguration")
        WizardPageBase8.Description = RM.GetString("STR_CreateAndConfigureRenewables")
        WizardPageBase8.Title = RM.GetString("LBL_RenewablesConfiguration")
        WizardPageBase7.Description = RM.GetString("STR_CreateAndConfigureFuelSources")
        WizardPageBase7.Title = RM.GetString("LBL_FuelSourceConfiguration")
        WizardPageBase9.Description = RM.GetString("STR_CreateAndConfigureDesignConditions")
        WizardPageBase9.Title = RM.GetString("LBL_DesignConditionConfiguration")
        WizardPageBase3.Description = RM.GetString("STR_SelectFilepathForTPDFile")
        WizardPageBase3.Title = RM.GetString("LBL_FileCreation")
        dlgTPDx.Filter = FmtStr("FMT_TPDXFilter", "(*.tpdx2021)|*.tpdx2021", "(*.tpdx2013)|*.tpdx2013", "(*.tpdx)|*.tpdx")
        dlgTplp.Filter = FmtStr("FMT_TPLPFilter", "(*.tplp2021)|*.tplp2021")
        Text = RM.GetString("LBL_TasSystemsProjectWizard")
        radCurrent.Text = RM.GetString("LBL_AddNewPlantRoomToExisting")
        ' The plant room picker starts hidden; radCurrent_CheckedChanged changes only whether it
        ' is enabled.
        lblPlantroom.Visible = False
        cmbPlantroom.Visible = False
        ' Modal, so Launch returns only after the form has closed and FormClosing has closed the
        ' project.
        ShowDialog()

    End Sub
     
    ''' <summary>
    ''' Lets a caller supply a model directly; later Initialise calls on pages use it.
    ''' </summary>
    Public Sub InitModel(ByVal myModel As Model)
        TheProject = myModel
    End Sub

    ''' <summary>
    ''' Reads from the model, so it throws NullReferenceException if no model has been set.
    ''' </summary>
    Function GetTPDPath() As String
        Return TheProject.TPDFilePath
    End Function

    ''' <summary>
    ''' Sets the launch client type before handing out the pages collection.
    ''' </summary>
    Function GetWizardPages(type As LaunchClientType) As EDSL.Controls.Wizard.WizardForm.WizardPagesCollection
        SetLaunchClient(type)
        Return WizardForm1.Pages
    End Function

    ''' <summary>
    ''' Step here is subtracted from the page index. The button set depends only on whether the
    ''' current page is the first.
    ''' </summary>
    Private Sub WizardForm1_Back(ByVal sender As Object, ByVal e As EDSL.Controls.Wizard.WizardForm.EventNextArgs) Handles WizardForm1.Back
        If WizardForm1.PageIndex = 0 Then
            WizardForm1.WizardButtons = CType(2, EDSL.Controls.Wizard.WizardForm.TWizardsButtons)
        Else
            WizardForm1.WizardButtons = CType(51, EDSL.Controls.Wizard.WizardForm.TWizardsButtons)
        End If
        Select Case WizardForm1.PageIndex
            ' Back from page 3 uses a step of 2 to land on page 1, mirroring the forward route
            ' that jumps from page 1 to page 3 when importing a project.
            Case 2
                e.Step = 1
            Case 3
                e.Step = 2
            ' Once page 4 is reached the model exists, so Back is refused with a message.
            Case 4
                e.Step = 0
                MsgBox(RM.GetString("STR_ModelAlreadyInitialised"))
            Case 6
                Dim aircon As Boolean = True
                For Each sys As HVACSystem In TheProject.Systems
                    If sys.Type <> tpdxEnums.SystemType.sysUnassigned Then
                        aircon = False
                        Exit For
                    End If
                Next
                If aircon Then
                    e.Step = 2
                Else
                    e.Step = 1
                End If
        End Select
        Dim pnl As pnlBase
        ' Pages 0 to 3 and 13 are not reinitialised; every other destination re-reads the model
        ' through Initialise.
        If Not WizardForm1.PageIndex - e.Step = 13 Then
            Select Case WizardForm1.PageIndex - e.Step
                Case 0, 1, 2, 3
                Case Else
                    pnl = WizardForm1.Pages(WizardForm1.PageIndex - e.Step).Controls(0)
                    pnl.Initialise(TheProject)
            End Select
        End If


    End Sub

    ''' <summary>
    ''' Releases, saves and closes the project, then forces a collection so unreferenced COM
    ''' wrappers can be finalised before the form closes. Close also raises FormClosing, which calls
    ''' CloseProject again.
    ''' </summary>
    Public Sub SetLastPage()
        TheProject.ReleaseAll()
        SaveProject(TheProject, TheProject.Path)
        CloseProject(TheProject)
        GC.Collect()
        Close()
    End Sub

#Region "File Import"

#Region "TSD File Import"

    ''' <summary>
    ''' Declared WithEvents, so each new BackgroundWorker assigned here is attached to the Handles
    ''' clauses below.
    ''' </summary>
    Private WithEvents tsdImportThread As System.ComponentModel.BackgroundWorker
    ''' <summary>
    ''' Adds one results file. The first file also creates the project next to it: C:\p\b.tsd gives
    ''' C:\p\b.tpdx2021, or b(1).tpdx2021 if that exists, then b(2), and so on. Replace swaps every
    ''' occurrence of ".tsd" without regard to case.
    ''' </summary>
    Private Sub btnAddTSD_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddTSD.Click
        Dim res As DialogResult = dlgOpen.ShowDialog()
        If res = DialogResult.OK Then
            Dim selectedTSD As String = dlgOpen.FileName
            Model.ProjectDirectory = IO.Path.GetDirectoryName(selectedTSD)
            If TheProject Is Nothing Then
                Dim ext As String = ""
                Dim extInt As Integer = 0
                Do While IO.File.Exists(Strings.Replace(selectedTSD, ".tsd", ext + ".tpdx2021", 1, -1, CompareMethod.Text))
                    extInt += 1
                    ext = "(" & extInt.ToString & ")"
                Loop
                Dim TPDPath As String = Strings.Replace(selectedTSD, ".tsd", ext + ".tpdx2021", 1, -1, CompareMethod.Text)
                NewProject(TheProject, TPDPath)
            ElseIf TheProject.TSDs.Contains(selectedTSD) Then
                MsgBox(RM.GetString("STR_ProjectAlreadyContainsThisFile"), , RM.GetString("LBL_Error"))
                Return
            End If

            ' The progress bar accepts values 0 to 7; DoWork reports 1 and 2 itself and passes the
            ' worker on to ImportTSD.
            progImport.Maximum = 7
            progImport.Value = 0
            lblImport.Text = ""
            progImport.Visible = True
            lblImport.Visible = True
            tsdImportThread = New System.ComponentModel.BackgroundWorker
            With tsdImportThread
                .WorkerReportsProgress = True
            End With
            ' Navigation and further adds stay blocked until RunWorkerCompleted, because the
            ' worker modifies TheProject in the meantime.
            WizardForm1.LockControls()
            btnAddTSD.Enabled = False
            tsdImportThread.RunWorkerAsync(selectedTSD)
        End If
    End Sub
#End Region

#End Region

    ''' <summary>
    ''' Stores the document and its path in shared state. Page 1 and DoTPDImport read them, and the
    ''' path-fixing code compares activePath with the project's TPD path to reuse the open document
    ''' instead of opening a second copy.
    ''' </summary>
    Public Sub SetPointer(doc As TPD.TPDDoc, ByVal path As String)
        activeDoc = Nothing
        activeDoc = doc
        activePath = path
    End Sub
    ''' <summary>
    ''' Builds a new model from the active document. It creates a zone per zone load, using the
    ''' building file for limits and zone groups. Zones served by other plant rooms are dropped,
    ''' while zones of the chosen plant room are regrouped by system. Design conditions, circuits
    ''' and fuel sources are then copied. It returns False only when a building file is missing, and
    ''' any other exception propagates. TheProject is replaced only at the end.
    ''' </summary>
    Private Function DoTPDImport() As Boolean
        ' The create-new entry yields Nothing here. No plant room then matches it below, so every
        ' zone attached to any system is removed and no circuits are copied.
        ExistingPlantroom = CType(cmbPlantroom.SelectedItem, PlantComboItem).plantroom
        Dim tempProject As New Model
        ' Maps zone GUID to model zone. The first zone with a given GUID is kept when several
        ' results entries contain it.
        Dim zonesDict As New Dictionary(Of String, Zone)

        Dim TBDIn As TBD.TBDDocument = Nothing
        Dim success As Boolean = False

        For tsdID As Integer = 1 To activeDoc.EnergyCentre.GetTSDDataCount
            ' Reset per results entry, so a failure on any entry returns False.
            success = False
            Try
                Dim tsd As TPD.TSDData = activeDoc.EnergyCentre.GetTSDData(tsdID)
                TBDIn = New TBD.TBDDocument
                ' A missing building file is reported through the FileNotFoundException handler
                ' below, which makes the import return False.
                If Not IO.File.Exists(tsd.TBDPath) Then
                    Throw New IO.FileNotFoundException("File not found: " & tsd.TBDPath & ". Please update the TBD path in the source TSD and then reload the TSD in the TPD.")
                End If
                TBDIn.openReadOnly(tsd.TBDPath)
                Dim tbdZones As New Dictionary(Of String, TBD.zone)
                Dim zoneCount As Integer = 0
                ' Building zones are zero-based and read until GetZone returns Nothing.
                Do While Not TBDIn.Building.GetZone(zoneCount) Is Nothing
                    Dim bldZone As TBD.zone = TBDIn.Building.GetZone(zoneCount)
                    ' A repeated GUID within one building would make Add throw, and only
                    ' FileNotFoundException is caught here.
                    tbdZones.Add(bldZone.GUID, bldZone)
                    zoneCount += 1
                Loop

                For z = 1 To tsd.GetZoneLoadCount
                    Dim zone As TPD.ZoneLoad = tsd.GetZoneLoad(z)
                    ' Each zone load's GUID must exist in the building; otherwise
                    ' KeyNotFoundException propagates.
                    Dim tbdZone As TBD.zone = tbdZones(zone.GUID)
                    Dim tpdxZone As New Zone(tempProject, zone.Name, zone.Volume, zone.FloorArea)
                    tpdxZone.GUID = zone.GUID
                    ' Limits come from the building zone when GetIC(0) returns an object;
                    ' otherwise the fixed limits 150 and -50 are used.
                    If Not tbdZone.GetIC(0) Is Nothing Then
                        tpdxZone.UpperLimit = tbdZone.GetUpperLimitForDeltaT
                        tpdxZone.LowerLimit = tbdZone.GetLowerLimitForDeltaT
                    Else
                        tpdxZone.UpperLimit = 150
                        tpdxZone.LowerLimit = -50
                    End If
                    tempProject.Zones.Add(tpdxZone)
                    If Not zonesDict.ContainsKey(tpdxZone.GUID) Then zonesDict.Add(tpdxZone.GUID, tpdxZone)
                    tpdxZone.ZoneGroups.Clear()
                    ' Building zone groups are zero-based. Groups are merged into the model by
                    ' name, so zones sharing a name share one ZoneGroup, and Nothing entries are
                    ' counted but skipped.
                    Dim i As Integer = 0
                    Dim zoneGroup As TBD.ZoneGroup = tbdZone.GetZoneGroup(i)
                    Do Until i >= tbdZone.GetZoneGroupCount
                        Dim tpdxZoneGroup As ZoneGroup
                        If Not zoneGroup Is Nothing Then
                            tpdxZoneGroup = tempProject.ZoneGroupByName(zoneGroup.name)
                            If tpdxZoneGroup Is Nothing Then
                                tpdxZoneGroup = New ZoneGroup(tempProject)
                                tpdxZoneGroup.Name = zoneGroup.name
                                tempProject.ZoneGroups.Add(tpdxZoneGroup)
                            End If
                            If Not tpdxZone.ZoneGroups.Contains(tpdxZoneGroup) Then
                                tpdxZone.ZoneGroups.Add(tpdxZoneGroup)
                            End If
                        End If
                        i += 1
                        zoneGroup = tbdZone.GetZoneGroup(i)
                    Loop

                    For j = 1 To zone.GetSurfaceCount
                        Dim surf As TPD.SurfaceLoad = zone.GetSurface(j)
                        ' Only surfaces with an odd OutputSpec and Marked 0 are kept. Example:
                        ' OutputSpec 3 gives 3 Mod 2 = 1, so it is kept; OutputSpec 2 gives 0, so
                        ' it is skipped. A negative odd value gives -1 and is also skipped.
                        If (surf.OutputSpec Mod 2) = 1 AndAlso surf.Marked = 0 Then
                            Dim ourSurf As New Surface(tempProject, tpdxZone, True, True, True, surf.SurfaceNumber, surf.Area)
                            ourSurf.BEName = surf.BEName
                            tempProject.Surfaces.Add(ourSurf)
                        End If
                    Next

                Next
                success = True
            Catch fileEx As IO.FileNotFoundException
                MsgBox(fileEx.Message())
            Finally
                ' The building document is released whether or not this entry succeeded.
                If Not TBDIn Is Nothing Then ClearCOMObject(TBDIn)
                TBDIn = Nothing
            End Try
            If Not success Then
                Return False
            End If
        Next

        ' Collects the zone components of the chosen plant room; they are reassigned below rather
        ' than deleted.
        Dim ZonesToDelete As New ObjectModel.Collection(Of TPD.SystemZone)
        For p = 1 To activeDoc.EnergyCentre.GetPlantRoomCount
            Dim plr As TPD.PlantRoom = activeDoc.EnergyCentre.GetPlantRoom(p)
            For i = 1 To plr.GetSystemCount
                Dim sys As TPD.System = plr.GetSystem(i)
                For j = 1 To sys.GetComponentCount
                    Dim comp As TPD.SystemComponent = sys.GetComponent(j)
                    ' The assignment throws when the component is not a SystemZone, and the empty
                    ' Catch skips it. This acts as a type test; the ComponentGroup block below
                    ' uses the same pattern.
                    Try
                        Dim zoneComp As TPD.SystemZone = comp
                        If ExistingPlantroom Is plr Then
                            ZonesToDelete.Add(zoneComp)
                        Else
                            ' Zones served by other plant rooms leave both the model and the
                            ' dictionary, so they cannot be assigned later. An unknown GUID throws
                            ' and is swallowed by the same Catch.
                            Dim zoneLoad As TPD.ZoneLoad = zoneComp.GetZoneLoad(1)
                            Dim modelZone As Zone = zonesDict.Item(zoneLoad.GUID)
                            tempProject.Zones.Remove(modelZone)
                            zonesDict.Remove(zoneLoad.GUID)
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        Dim compGrp As TPD.ComponentGroup = comp
                        Dim zoneComponents As ObjectModel.Collection(Of TPD.SystemZone) = GetZoneComponents(compGrp)
                        ' Drains the list by removing its first item each round.
                        Do While zoneComponents.Count > 0
                            Dim zoneComp As TPD.SystemZone = zoneComponents.First
                            zoneComponents.Remove(zoneComp)
                            If ExistingPlantroom Is plr Then
                                ZonesToDelete.Add(zoneComp)
                            Else
                                Dim zoneLoad As TPD.ZoneLoad = zoneComp.GetZoneLoad(1)
                                Dim modelZone As Zone = zonesDict.Item(zoneLoad.GUID)
                                tempProject.Zones.Remove(modelZone)
                                zonesDict.Remove(zoneLoad.GUID)
                            End If
                        Loop
                    Catch ex As Exception
                    End Try
                Next
            Next
        Next

        ' Maps document systems to the new model systems. Only systems with zones in the chosen
        ' plant room get entries, so coils or radiators on other systems fail the lookup below and
        ' are skipped.
        Dim tbdSysDict As New Dictionary(Of TPD.System, HVACSystem)
        ' Each zone of the chosen plant room loses its building groups and joins one group named
        ' after its document system. The first zone of a system creates the group (with the
        ' system's GUID) and its HVACSystem; later zones reuse the group's system.
        For Each z In ZonesToDelete
            Dim zoneLoad As TPD.ZoneLoad = z.GetZoneLoad(1)
            Dim modelZone As Zone = zonesDict.Item(zoneLoad.GUID)
            Dim modelSys As TPD.System = z.GetSystem
            modelZone.ZoneGroups.Clear()
            Dim TBDZoneGroup As ZoneGroup = tempProject.ZoneGroupByName(modelSys.Name)
            Dim TBDSys As HVACSystem = Nothing
            If TBDZoneGroup Is Nothing Then
                TBDZoneGroup = New ZoneGroup(tempProject, modelSys.Name, True, modelSys.GUID)
                tempProject.ZoneGroups.Add(TBDZoneGroup)
                TBDSys = New HVACSystem(tempProject)
                TBDSys.Name = modelSys.Name
                TBDZoneGroup.System = TBDSys
                tempProject.Systems.Add(TBDSys)
                tbdSysDict.Add(modelSys, TBDSys)
            Else
                TBDSys = TBDZoneGroup.System
            End If
            modelZone.System = TBDSys
            TBDSys.AddZone(modelZone)
            modelZone.ZoneGroups.Add(TBDZoneGroup)
            ' Links the model zone to its existing component in the document.
            modelZone.TPDObject = z
        Next

        ' Each document design condition becomes an imported, already-exported condition, and
        ' dcDict maps them so components can find theirs.
        Dim dcDict As New Dictionary(Of TPD.DesignConditionLoad, DesignCondition)
        Dim altDesignCondition As DesignCondition = Nothing
        Dim altDCAdded As Boolean = False
        ' With more than one condition, a shared alternative condition is prepared for items tied
        ' to several conditions. It joins the plant room only if something uses it.
        If activeDoc.EnergyCentre.GetDesignConditionCount > 1 Then
            altDesignCondition = New DesignCondition(DesignConditionType.Imported, RM.GetString("LBL_ExistingItemsToBeIgnored"), -1, -1)
            altDesignCondition.Description = RM.GetString("STR_ItemsAppliedToThisDesignConditionAfterExporting")
            altDesignCondition.AlreadyExported = True
            altDesignCondition.IsMulti = True
        End If

        For dc = 1 To activeDoc.EnergyCentre.GetDesignConditionCount
            Dim dcLoad = activeDoc.EnergyCentre.GetDesignCondition(dc)
            Dim importedDC As New DesignCondition(DesignConditionType.Imported, dcLoad.Name, dcLoad.StartHour, dcLoad.EndHour)
            importedDC.TPDObject = dcLoad
            importedDC.AlreadyExported = True
            tempProject.Plantroom.DesignConditions.Add(importedDC)
            dcDict.Add(dcLoad, importedDC)
        Next
        ' Sentinel that records a component with no condition. It is never added to the plant
        ' room.
        Dim nullDC As New DesignCondition(DesignConditionType.Imported, RM.GetString("LBL_Null"), -1, -1)

        If Not ExistingPlantroom Is Nothing Then
            For hc = 1 To ExistingPlantroom.GetHeatingGroupCount
                Dim heatingGroup As TPD.HeatingGroup = ExistingPlantroom.GetHeatingGroup(hc)
                ' Each heating group becomes an already-exported circuit holding a HeatGroup
                ' linked to the document group.
                Dim circuit As New BaseCircuit(tempProject.Plantroom)
                circuit.Name = FmtStr("FMT_ExistingCircuit", heatingGroup.name)
                circuit.AlreadyExported = True
                Dim heatGroup = New HeatGroup(circuit)
                heatGroup.TPDObject = heatingGroup
                tempProject.Plantroom.Circuits.Add(circuit)
                tempProject.Plantroom.HeatGroups.Add(heatGroup)
                Dim heatGroupDCs As New ObjectModel.Collection(Of DesignCondition)
                For hgComp = 1 To heatingGroup.GetComponentCount
                    ' Each component is tried first as a heating coil and then as a radiator. The
                    ' wrong cast throws, and the empty Catch skips that branch.
                    Try
                        Dim heatingCoil As TPD.HeatingCoil = heatingGroup.GetComponent(hgComp)
                        Dim TBDSys = tbdSysDict(heatingCoil.GetSystem)
                        Dim heatComp As New compHeatCoil(TBDSys)
                        heatComp.TPDObject = heatingCoil
                        heatComp.Name = heatingCoil.GetSystem.Name + ": " + heatingCoil.Name
                        heatComp.HeatingGroup = heatGroup
                        ' 0 conditions gives Nothing plus the sentinel, 1 gives its mapped
                        ' condition, and more gives the alternative condition.
                        Select Case heatingCoil.GetDesignConditionCount
                            Case 0
                                heatComp.DesignCondition = Nothing
                                If Not heatGroupDCs.Contains(nullDC) Then heatGroupDCs.Add(nullDC)
                            Case 1
                                heatComp.DesignCondition = dcDict(heatingCoil.GetDesignCondition(1))
                                If Not heatGroupDCs.Contains(dcDict(heatingCoil.GetDesignCondition(1))) Then heatGroupDCs.Add(dcDict(heatingCoil.GetDesignCondition(1)))
                            Case Else
                                heatComp.DesignCondition = altDesignCondition
                                If Not heatGroupDCs.Contains(altDesignCondition) Then heatGroupDCs.Add(altDesignCondition)
                                altDCAdded = True
                        End Select
                        TBDSys.Components.Add(heatComp)
                    Catch ex As Exception
                    End Try
                    Try
                        Dim radiator As TPD.Radiator = heatingGroup.GetComponent(hgComp)
                        Dim TBDSys = tbdSysDict(radiator.GetSystem)
                        Dim heatComp As New compZoneHeating(TBDSys)
                        heatComp.Type = RM.GetString("LBL_Radiator")
                        heatComp.TPDObject = radiator
                        heatComp.Name = radiator.GetSystem.Name + ": " + radiator.Name
                        heatComp.Group = heatGroup
                        Select Case radiator.GetDesignConditionCount
                            Case 0
                                heatComp.DesignCondition = Nothing
                                If Not heatGroupDCs.Contains(nullDC) Then heatGroupDCs.Add(nullDC)
                            Case 1
                                heatComp.DesignCondition = dcDict(radiator.GetDesignCondition(1))
                                If Not heatGroupDCs.Contains(dcDict(radiator.GetDesignCondition(1))) Then heatGroupDCs.Add(dcDict(radiator.GetDesignCondition(1)))
                            Case Else
                                heatComp.DesignCondition = altDesignCondition
                                If Not heatGroupDCs.Contains(altDesignCondition) Then heatGroupDCs.Add(altDesignCondition)
                                altDCAdded = True
                        End Select
                        TBDSys.Components.Add(heatComp)
                    Catch ex As Exception
                    End Try
                Next
                ' First true case wins. Examples: conditions A and B give the alternative; only
                ' the sentinel gives Nothing; only A gives A; A plus the sentinel is a count of 2
                ' and gives the alternative; no components give Nothing.
                Select Case True
                    Case heatGroupDCs.Count > 1
                        heatGroup.DesignCondition = altDesignCondition
                    Case heatGroupDCs.Contains(altDesignCondition)
                        heatGroup.DesignCondition = altDesignCondition
                    Case heatGroupDCs.Count = 1
                        If heatGroupDCs.Contains(nullDC) Then
                            heatGroup.DesignCondition = Nothing
                        Else
                            heatGroup.DesignCondition = heatGroupDCs.First
                        End If
                    Case heatGroupDCs.Count = 0
                        heatGroup.DesignCondition = Nothing
                End Select
            Next
            ' Cooling groups follow the same rules as heating, but only cooling coils are mapped.
            For cc = 1 To ExistingPlantroom.GetCoolingGroupCount
                Dim coolingGroup As TPD.CoolingGroup = ExistingPlantroom.GetCoolingGroup(cc)
                Dim circuit As New BaseCircuit(tempProject.Plantroom)
                circuit.Name = FmtStr("FMT_ExistingCircuit", coolingGroup.name)
                circuit.AlreadyExported = True
                Dim coolGroup = New CoolGroup(circuit)
                coolGroup.TPDObject = coolingGroup
                tempProject.Plantroom.Circuits.Add(circuit)
                tempProject.Plantroom.CoolGroups.Add(coolGroup)

                Dim coolGroupDCs As New ObjectModel.Collection(Of DesignCondition)

                For cgComp = 1 To coolingGroup.GetComponentCount
                    Try
                        Dim coolingCoil As TPD.CoolingCoil = coolingGroup.GetComponent(cgComp)
                        Dim TBDSys = tbdSysDict(coolingCoil.GetSystem)
                        Dim coolComp As New compCoolCoil(TBDSys)
                        coolComp.TPDObject = coolingCoil
                        coolComp.Name = coolingCoil.GetSystem.Name + ": " + coolingCoil.Name
                        coolComp.CoolGroup = coolGroup
                        Select Case coolingCoil.GetDesignConditionCount
                            Case 0
                                coolComp.DesignCondition = Nothing
                                If Not coolGroupDCs.Contains(nullDC) Then coolGroupDCs.Add(nullDC)
                            Case 1
                                coolComp.DesignCondition = dcDict(coolingCoil.GetDesignCondition(1))
                                If Not coolGroupDCs.Contains(dcDict(coolingCoil.GetDesignCondition(1))) Then coolGroupDCs.Add(dcDict(coolingCoil.GetDesignCondition(1)))
                            Case Else
                                coolComp.DesignCondition = altDesignCondition
                                If Not coolGroupDCs.Contains(altDesignCondition) Then coolGroupDCs.Add(altDesignCondition)
                                altDCAdded = True
                        End Select
                        TBDSys.Components.Add(coolComp)
                    Catch ex As Exception
                    End Try
                Next
                Select Case True
                    Case coolGroupDCs.Count > 1
                        coolGroup.DesignCondition = altDesignCondition
                    Case coolGroupDCs.Contains(altDesignCondition)
                        coolGroup.DesignCondition = altDesignCondition
                    Case coolGroupDCs.Count = 1
                        If coolGroupDCs.Contains(nullDC) Then
                            coolGroup.DesignCondition = Nothing
                        Else
                            coolGroup.DesignCondition = coolGroupDCs.First
                        End If
                    Case coolGroupDCs.Count = 0
                        coolGroup.DesignCondition = Nothing
                End Select
            Next
            ' Refrigerant groups become circuits with no components and no design condition.
            For rc = 1 To ExistingPlantroom.GetRefrigerantGroupCount
                Dim refrigerantGroup As TPD.RefrigerantGroup = ExistingPlantroom.GetRefrigerantGroup(rc)
                Dim circuit As New BaseCircuit(tempProject.Plantroom)
                circuit.Name = FmtStr("FMT_ExistingCircuit", refrigerantGroup.name)
                circuit.AlreadyExported = True
                Dim refGroup = New RefGroup(circuit)
                refGroup.TPDObject = refrigerantGroup
                tempProject.Plantroom.Circuits.Add(circuit)
                tempProject.Plantroom.RefrigerantGroups.Add(refGroup)
                refGroup.DesignCondition = Nothing
            Next
            ' For DHW groups, each zone component in the group is linked to the DHW group, and the
            ' zone's TPDObject becomes that component.
            For dc = 1 To ExistingPlantroom.GetDHWGroupCount
                Dim dhwGroup As TPD.DHWGroup = ExistingPlantroom.GetDHWGroup(dc)
                Dim circuit As New BaseCircuit(tempProject.Plantroom)
                circuit.Name = FmtStr("FMT_ExistingCircuit", dhwGroup.name)
                circuit.AlreadyExported = True
                Dim dhwGrp = New DHWGroup(circuit)
                dhwGrp.TPDObject = dhwGroup
                tempProject.Plantroom.Circuits.Add(circuit)
                tempProject.Plantroom.DHWGroups.Add(dhwGrp)
                For comp = 1 To dhwGroup.GetComponentCount
                    Try
                        Dim tpdxZone As TPD.SystemZone = dhwGroup.GetComponent(comp)
                        Dim ourZone As Zone = zonesDict(tpdxZone.GetZoneLoad(1).GUID)
                        ourZone.TPDObject = tpdxZone
                        ourZone.DHWGroup = dhwGrp
                    Catch ex As Exception
                    End Try
                Next
            Next
            ' Electrical groups are copied as ElecGroup circuits, keeping name and type.
            For ec = 1 To ExistingPlantroom.GetElectricalGroupCount
                Dim elecGroup As TPD.ElectricalGroup = ExistingPlantroom.GetElectricalGroup(ec)
                Dim circuit As New ElecGroup(tempProject.Plantroom)
                circuit.Name = elecGroup.Name
                circuit.ElectricalGroupType = elecGroup.ElectricalGroupType
                circuit.TPDObject = elecGroup
                circuit.AlreadyExported = True
                tempProject.Plantroom.ElectricGroups.Add(circuit)
            Next
        End If

        ' Added only after the circuits, and only if some component actually used it.
        If altDCAdded Then
            tempProject.Plantroom.DesignConditions.Add(altDesignCondition)
        End If
        ' Fuel sources are copied from the whole document, whichever plant room was chosen.
        For sc = 1 To activeDoc.EnergyCentre.GetFuelSourceCount
            Dim fuelSource As TPD.FuelSource = activeDoc.EnergyCentre.GetFuelSource(sc)
            Dim TBDfuelSource As New FuelSourceTPDImport(fuelSource, True)
            tempProject.Plantroom.FuelSources.Add(TBDfuelSource)
        Next

        ' Replaced only here, so an earlier failure leaves the previous model in place.
        TheProject = tempProject

        ' Drops the combo items' references to the document's plant rooms before the list is
        ' emptied.
        For Each item As PlantComboItem In cmbPlantroom.Items
            item.plantroom = Nothing
        Next
        cmbPlantroom.Items.Clear()

        Return True


    End Function
    ''' <summary>
    ''' Flattens nested component groups depth first, skipping components that are neither zones nor
    ''' groups. Example: [zone A, group [zone B, zone C], zone D] gives A, B, C, D.
    ''' </summary>
    Private Function GetZoneComponents(ByVal group As TPD.ComponentGroup) As ObjectModel.Collection(Of TPD.SystemZone)
        Dim theZones As New ObjectModel.Collection(Of TPD.SystemZone)
        For i = 1 To group.GetComponentCount
            Dim comp As TPD.SystemComponent = group.GetComponent(i)
            Try
                Dim zoneComp As TPD.SystemZone = comp
                theZones.Add(zoneComp)
            Catch ex As Exception
            End Try
            Try
                Dim compGrp As TPD.ComponentGroup = comp
                Dim zoneComponents As ObjectModel.Collection(Of TPD.SystemZone) = GetZoneComponents(compGrp)
                Do While zoneComponents.Count > 0
                    Dim zoneComp As TPD.SystemZone = zoneComponents.First
                    zoneComponents.Remove(zoneComp)
                    theZones.Add(zoneComp)
                Loop
            Catch ex As Exception
            End Try
        Next
        Return theZones
    End Function

    ''' <summary>
    ''' Opens an existing project and checks every results file and building file it references,
    ''' letting the user relink each one. Any cancel exits before txtImport is filled, so Next on
    ''' page 3 stays blocked.
    ''' </summary>
    Private Sub btnImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImport.Click
        If dlgTPDx.ShowDialog = DialogResult.OK Then
            ' Cleared first so any early exit below leaves page 3 blocked.
            txtImport.Text = ""

            Try
                ' Older tpdx formats are converted first. If conversion throws, a message is shown
                ' and the project is not opened.
                If Evolution.NeedsEvolving(dlgTPDx.FileName) Then
                    Dim newFile As String = Evolution.EvolveFile(dlgTPDx.FileName)
                    dlgTPDx.FileName = newFile
                End If
            Catch ex As Exception
                MsgBox($"Error Evolving TPDx2021 file: {ex.Message}")
                Exit Sub
            End Try

            ' The code below reads TheProject's paths, so it relies on TheProject referring to the
            ' opened project after this call.
            OpenProject(TheProject, dlgTPDx.FileName)
            Dim newDlgOpen As New OpenFileDialog
            newDlgOpen.InitialDirectory = IO.Path.GetDirectoryName(TheProject.Path)
            newDlgOpen.CheckFileExists = True
            newDlgOpen.Multiselect = False
            ' Ties the project to the active document's path; later comparisons with activePath
            ' decide whether to reuse that document.
            TheProject.TPDFilePath = activePath
            If TheProject.TSDs.Count = 0 Then DBGMSG("DEBUG: TSD COUNT IS ZERO!!!!!")
            For i = 0 To TheProject.TSDs.Count - 1
                Dim curPath As String = TheProject.TSDs(i)
                ' The user may keep each results file or pick another before its path is tested.
                If (MsgBox(FmtStr("FMT_YesToContinueNoToUSEDifferent", IO.Path.GetFileName(curPath)), MsgBoxStyle.YesNo) = MsgBoxResult.No) Then
                    TestChangeProjectTSDPath(i)
                    curPath = TheProject.TSDs(i)
                End If
                If Not TryOpenFile(curPath) Then
                    If MsgBox(FmtStr("FMT_TSDFilePathCannotBeAccessedLocateFile", vbNewLine, curPath), MsgBoxStyle.OkCancel) <> MsgBoxResult.Ok Then Exit Sub
                    TestChangeProjectTSDPath(i)
                    ' The path is unchanged if the user cancelled or refused a name mismatch, so
                    ' the import stops.
                    If TheProject.TSDs(i) = curPath Then Exit Sub
                End If

            Next
            ' When a building file is relinked, every results file that pointed at the old path is
            ' updated and saved. The matching entries in the TPD document are updated too, and the
            ' project is saved.
            For i = 0 To TheProject.TBDFilePaths.Count - 1
                Dim curPath As String = TheProject.TBDFilePaths(i)
                If Not TryOpenFile(curPath) Then
                    If MsgBox(FmtStr("FMT_TBDFilePathCannotBeAccessedLocateFile", vbNewLine, curPath), MsgBoxStyle.OkCancel) <> MsgBoxResult.Ok Then Exit Sub
                    newDlgOpen.Filter = FmtStr("FMT_TBDFileFilterShort", "|*.tbd")
                    ' Example: folder C:\p and D:\old\b.tbd give C:\p\b.tbd.
                    newDlgOpen.FileName = IO.Path.Combine(newDlgOpen.InitialDirectory, IO.Path.GetFileName(curPath))
                    If newDlgOpen.ShowDialog <> DialogResult.OK Then
                        Exit Sub
                    Else
                        TheProject.TBDFilePaths(i) = newDlgOpen.FileName
                        For Each tsdPath In TheProject.TSDs
                            Dim TSDInt As New TSD.TSDDocumentClass
                            If TSDInt.open(tsdPath) Then
                                If TSDInt.SimulationData.buildingPath = curPath Then
                                    TSDInt.SimulationData.buildingPath = newDlgOpen.FileName
                                    TSDInt.save()
                                End If
                                TSDInt.close()
                            Else
                                MsgBox(RM.GetString("STR_TSDFileCouldNotBeOpenedTBD"), MsgBoxStyle.Critical)
                            End If
                            ClearCOMObject(TSDInt)
                        Next
                        Dim tpdDoc2 As TPD.TPDDoc = Nothing
                        ' The active document is updated in memory only. A separately opened copy
                        ' is saved, closed and released here.
                        If activePath = TheProject.TPDFilePath Then
                            tpdDoc2 = activeDoc
                        Else
                            tpdDoc2 = New TPD.TPDDocClass
                            If Not tpdDoc2.Open(TheProject.TPDFilePath) Then
                                ClearCOMObject(tpdDoc2)
                                MsgBox(RM.GetString("STR_TPDFileCouldNotBeOpenedTBD"), MsgBoxStyle.Critical)
                                Exit Sub
                            End If
                        End If
                        For j = 1 To tpdDoc2.EnergyCentre.GetTSDDataCount
                            Dim tsd As TPD.TSDData = tpdDoc2.EnergyCentre.GetTSDData(j)
                            If tsd.TBDPath = curPath Then tsd.TBDPath = newDlgOpen.FileName
                        Next
                        If activePath <> TheProject.TPDFilePath Then
                            tpdDoc2.Save()
                            tpdDoc2.Close()
                            ClearCOMObject(tpdDoc2)
                        End If
                        SaveProject(TheProject, TheProject.Path)
                    End If
                End If
            Next
            ' Only reached when every path has been resolved.
            txtImport.Text = dlgTPDx.FileName
            lblImportDone.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Relinks results file i through a dialog that starts in the project folder with the old name.
    ''' A different name must be confirmed. Entries in the TPD document that match the old path are
    ''' repointed, and the project entry reverts if the document cannot be opened. The caller
    ''' detects a cancel because the path is unchanged.
    ''' </summary>
    Private Sub TestChangeProjectTSDPath(i As Integer)
        Dim curPath As String = TheProject.TSDs(i)
        Using newDlgOpen As New OpenFileDialog
            newDlgOpen.InitialDirectory = IO.Path.GetDirectoryName(TheProject.Path)
            newDlgOpen.CheckFileExists = True
            newDlgOpen.Multiselect = False
            newDlgOpen.Filter = FmtStr("FMT_TSDFilesFilterShort", "|*.tsd")
            newDlgOpen.FileName = IO.Path.Combine(newDlgOpen.InitialDirectory, IO.Path.GetFileName(curPath))
            If newDlgOpen.ShowDialog = DialogResult.OK Then
                If (IO.Path.GetFileName(curPath).ToLower() <> IO.Path.GetFileName(newDlgOpen.FileName).ToLower()) Then
                    If MsgBox(RM.GetString("LBL_FileNameDoesNotMatchPreviousFile"), MsgBoxStyle.OkCancel) <> MsgBoxResult.Ok Then Exit Sub
                End If
                TheProject.TSDs(i) = newDlgOpen.FileName
                Dim tpdDoc2 As TPD.TPDDoc = Nothing
                If activePath = TheProject.TPDFilePath Then
                    tpdDoc2 = activeDoc
                Else
                    tpdDoc2 = New TPD.TPDDocClass
                    If Not tpdDoc2.Open(TheProject.TPDFilePath) Then
                        ClearCOMObject(tpdDoc2)
                        TheProject.TSDs(i) = curPath
                        MsgBox(RM.GetString("STR_TPDFileCouldNotBeOpenedTSD"), MsgBoxStyle.Critical)
                        Exit Sub
                    End If
                End If
                For j = 1 To tpdDoc2.EnergyCentre.GetTSDDataCount
                    Dim tsd As TPD.TSDData = tpdDoc2.EnergyCentre.GetTSDData(j)
                    If tsd.TSDPath = curPath Then tsd.TSDPath = newDlgOpen.FileName
                Next
                If activePath <> TheProject.TPDFilePath Then
                    tpdDoc2.Save()
                    tpdDoc2.Close()
                    ClearCOMObject(tpdDoc2)
                End If
                SaveProject(TheProject, TheProject.Path)
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Empties the shared custom fuel source list and resets its populated flag; AddCustomSource
    ''' appends to the same list.
    ''' </summary>
    Public Sub ClearCustomSources()
        CustomFuelSources.Clear()
        CustomPopulated = False
    End Sub
    Public Sub AddCustomSource(src As TPD.FuelSource)
        CustomFuelSources.Add(src)
    End Sub


    ''' <summary>
    ''' Also runs after SetLastPage closes the form.
    ''' </summary>
    Private Sub frmHost_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        CloseProject(TheProject)

    End Sub

    ''' <summary>
    ''' Runs on the worker thread, which has its own UI culture, so the culture is set again. On
    ''' success it reports -1 with the results and building paths. If openReadOnly fails, e.Result
    ''' stays Nothing, CBool gives False, and the document is released.
    ''' </summary>
    Private Sub tsdImportThread_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles tsdImportThread.DoWork
        Threading.Thread.CurrentThread.CurrentUICulture = Globalization.CultureInfo.GetCultureInfo(OurLanguage)
        Dim tsdPath As String = e.Argument
        tsdImportThread.ReportProgress(1, FmtStr("FMT_TBDOpeningPathDotDotDot", tsdPath))
        Dim tsdDoc As TSD.TSDDocument = New TSD.TSDDocumentClass()
        If tsdDoc.openReadOnly(tsdPath) Then
            Try
                Dim bldPath As String = tsdDoc.SimulationData.buildingPath
                tsdImportThread.ReportProgress(2, RM.GetString("LBL_StartingImport"))
                ' ImportTSD fills TheProject from this thread while the wizard is locked.
                If ImportTSD(TheProject, tsdDoc, tsdImportThread) Then
                    Dim strColl As New ObjectModel.Collection(Of String)
                    strColl.Add(tsdPath)
                    strColl.Add(bldPath)
                    ' -1 is a marker rather than a percentage, so the UI thread adds the file to
                    ' the project list.
                    tsdImportThread.ReportProgress(-1, strColl)
                    e.Result = True
                Else
                    e.Result = False
                End If
            Finally
                ' On success ImportTSD has already released the document.
                If Not CBool(e.Result) Then tsdDoc.close()
            End Try
        End If
        If Not CBool(e.Result) Then ClearCOMObject(tsdDoc)

    End Sub

    ''' <summary>
    ''' Raised on the UI thread. A -1 records a finished file; any other value must fit the bar's 0
    ''' to 7 range.
    ''' </summary>
    Private Sub tsdImportThread_ProgressChanged(sender As Object, e As System.ComponentModel.ProgressChangedEventArgs) Handles tsdImportThread.ProgressChanged
        If e.ProgressPercentage = -1 Then
            Dim res As ObjectModel.Collection(Of String) = e.UserState
            TheProject.TSDs.Add(res(0))
            Dim tsdFilename As String = res(0)
            Dim bldFilename As String = res(1)
            ' Handles both separators: "C:\a/b\c.tsd" gives "c.tsd".
            tsdFilename = tsdFilename.Split("/").Last().Split("\").Last()
            bldFilename = bldFilename.Split("/").Last().Split("\").Last()
            Dim lvi As New ListViewItem(tsdFilename)
            lvi.SubItems.Add(bldFilename)
            lvwTSD.Items.Add(lvi)
        Else
            progImport.Value = e.ProgressPercentage
            lblImport.Text = e.UserState
        End If
    End Sub

    ''' <summary>
    ''' Always unlocks the wizard. AndAlso matters because reading Result throws when Error is set;
    ''' a Nothing Result converts to False and shows the failure message.
    ''' </summary>
    Private Sub tsdImportThread_RunWorkerCompleted(sender As System.Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles tsdImportThread.RunWorkerCompleted
        WizardForm1.UnlockControls()
        btnAddTSD.Enabled = True
        If e.Error Is Nothing AndAlso e.Result Then
            progImport.Visible = False
            lblImport.Visible = False
        Else
            MsgBox(RM.GetString("STR_ImportFailed") & vbNewLine & RM.GetString("STR_FixIssuesTSDAndRestart"))
        End If
    End Sub

    ''' <summary>
    ''' Launch hides these controls, and this handler changes only whether they are enabled.
    ''' </summary>
    Private Sub radCurrent_CheckedChanged(sender As Object, e As EventArgs) Handles radCurrent.CheckedChanged
        If radCurrent.Checked Then
            lblPlantroom.Enabled = True
            cmbPlantroom.Enabled = True
        Else
            lblPlantroom.Enabled = False
            cmbPlantroom.Enabled = False
        End If
    End Sub
End Class

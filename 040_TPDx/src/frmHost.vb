Imports System.Collections.ObjectModel
Imports System.IO
Imports System.Xml
Imports EDSL.Controls.FileAccess

''' <summary>
''' Class for hosting the other frames.
''' </summary>
<ComClass("9c6807c1-c39f-4b31-a2ba-a43a54c4b51a", "da206367-44fe-41a5-916b-15a566827ae5", "adbebd7c-3888-40fc-9e0e-82218f177223")>
Public Class frmHost

#Region "Dummy Code"
    ''' <summary>
    ''' These must equal the GUIDs in the ComClass attribute. COM clients are registered against
    ''' them.
    ''' </summary>
    Public Const ClassId As String = "9c6807c1-c39f-4b31-a2ba-a43a54c4b51a"
    Public Const InterfaceId As String = "da206367-44fe-41a5-916b-15a566827ae5"
    Public Const EventsId As String = "adbebd7c-3888-40fc-9e0e-82218f177223"
#End Region
    ''' <summary>
    ''' Resource manager for static strings
    ''' </summary>
    ''' <remarks>Direct access to the resource strings prevents unwanted changed of these resources.</remarks>
    Private rm As System.Resources.ResourceManager = My.Resources.Resources.ResourceManager
    ''' <summary>
    ''' Handles the Next event of <seealso cref="WizardForm1"/>.<br/>
    ''' Determines how many pages to step ahead from the current page, validates the current page
    ''' and initialises the page that will be displayed.
    ''' </summary>
    ''' <param name="sender">The wizard raising the event.</param>
    ''' <param name="e">The event arguments holding the current page and the step.</param>
    Private Sub WizardForm1_Next(sender As Object, e As EDSL.Controls.Wizard.WizardForm.EventNextArgs) Handles WizardForm1.Next
        'init step
        If e.CurrentPage.GetType Is GetType(pnlStageExport) Then
            e.Step = 0
        Else
            e.Step = 1
        End If

        'determine how many pages to step ahead from the current page
        Select Case WizardForm1.PageIndex
            ' PageIndex is the page being left. New goes to page 2 (tsd files), Old to page 3
            ' (tpdx import), and Current to page 4 (zone assignment), skipping both setup pages.
            Case 1
                Select Case True
                    Case radNew.Checked
                        ExistingFile = False
                        e.Step = 1
                    Case radOld.Checked
                        ExistingFile = False
                        e.Step = 2
                    Case radCurrent.Checked
                        e.Step = 3
                        ExistingFile = True
                        ' The import must run before page 4 is initialised below, because that
                        ' page reads TheProject.
                        DoTPDImport()
                End Select
            Case 2
                'if no files are added, stay on the current page
                If lvwTSD.Items.Count = 0 Then
                    e.Step = 0
                Else
                    'the .tsd files are imported, so skip the project selection page
                    e.Step = 2
                End If
            Case 3
                'if no project is selected, stay on current page as selection is necessary.
                If txtImport.Text = "" Then
                    e.Step = 0
                Else
                    e.Step = 1
                End If
            ' Pages 1 to 4 never pass through ValidatePage. From page 4, if every system still has
            ' type None (or there are no systems), page 5 is skipped and the wizard lands on page
            ' 6. WizardForm1_Back applies the same test from page 6.
            Case 4
                'instead of checking the project type (all being "") we check if they are all new.
                Dim NewFile As Boolean = True
                For Each sys In TheProject.Systems
                    If sys.Type <> SystemType.sysUnassigned Then
                        NewFile = False
                        Exit For
                    End If
                Next
                If NewFile Then
                    e.Step = 2
                Else
                    e.Step = 1
                End If
            Case 0, 13
            Case Else
                'validate the current page
                If Not DirectCast(e.CurrentPage.Controls(0), pnlBase).ValidatePage Then
                    e.Step = 0
                    Exit Sub
                End If
        End Select

        'initialise the page that will be displayed
        Select Case WizardForm1.PageIndex + e.Step
            Case 1
                cmbPlantroom.Items.Clear()
                ' The first entry carries no plantroom, and DoTPDImport reads that as "create a
                ' new plantroom". SelectedIndex 0 makes it the default.
                cmbPlantroom.Items.Add(New PlantComboItem("<Create New Plantroom>", Nothing))
                For i = 1 To activeDoc.EnergyCentre.GetPlantRoomCount
                    Dim pr As TPD.PlantRoom = activeDoc.EnergyCentre.GetPlantRoom(i)
                    cmbPlantroom.Items.Add(New PlantComboItem(pr.Name, pr))
                Next
                cmbPlantroom.SelectedIndex = 0
                ' Modifying the active project is offered only when the active document already
                ' holds tsd data.
                If activeDoc.EnergyCentre.GetTSDDataCount > 0 Then
                    radCurrent.Enabled = True
                Else
                    radCurrent.Enabled = False
                End If
            Case 2
                lblImport.Visible = False
                progImport.Visible = False
                btnAddTSD_Click(Nothing, Nothing)
            Case 3
                If txtImport.Text = "" Then
                    lblImportDone.Visible = False
                End If
                btnImport_Click(Nothing, Nothing)
            Case 0, 13
            Case Else
                DirectCast(WizardForm1.Pages(WizardForm1.PageIndex + e.Step).Controls(0), pnlBase).Initialise()
        End Select
        ' This runs after every Next that gets past validation, including the step-0 cases. On
        ' page 2 or page 3 with nothing selected, the target is the same page, so its file dialog
        ' opens again.
        SaveProject()
    End Sub
#Region "User Interface"
    ''' <summary>
    ''' Interface function. Clarifies 'ownership' when instance of class is created.
    ''' </summary>
    Public Sub Launch()
        ' The culture must be set before any resource string below is read.
        Threading.Thread.CurrentThread.CurrentUICulture = Globalization.CultureInfo.GetCultureInfo(OurLanguage)
        ' Converter, TheProject and ExistingPlantroom are cleared so nothing from a previous run
        ' is reused.
        ClearCOMObject(Converter)
        Converter = Nothing
        TheProject = Nothing
        ExistingPlantroom = Nothing
        SetLaunchClient(tpdxEnums.LaunchClientType.Systems)

        'Initialise GUI text
        dlgOpen.Filter = String.Format(rm.GetString("FMT_TasResultsFilter"), "(*.tsd)|*.tsd")
        dlgOpen.Title = rm.GetString("LBL_AddTSD")

        WizardWelcomePage1.Description2 = rm.GetString("STR_ThisToolWillGuideYouThrough")
        WizardWelcomePage1.Title = rm.GetString("LBL_WelcomeTasSystemsProjectWizard")

        WizardPageBase11.Description = rm.GetString("STR_SelectNewOrExisting")
        WizardPageBase11.Title = rm.GetString("LBL_ProjectType")
        radNew.Text = rm.GetString("LBL_CreateANewProject")
        radOld.Text = rm.GetString("LBL_ImportAnExistingTPDXProject")
        lblPlantroom.Text = rm.GetString("LBL_Plantroom")
        radCurrent.Text = rm.GetString("STR_ModifyTheExistingSystemsProject")

        WizardPageBase10.Description = rm.GetString("STR_SelectWhichFilesWillBeUsed")
        WizardPageBase10.Title = rm.GetString("LBL_ProjectSetup")
        ColumnHeader1.Text = rm.GetString("LBL_ResultsFileTSD")
        ColumnHeader2.Text = rm.GetString("LBL_BuildingDesignerFileTBD")
        btnAddTSD.Text = rm.GetString("LBL_AddDotTSD")
        lblImport.Text = rm.GetString("LBL_ImportDetails")

        WizardPageBase12.Description = rm.GetString("STR_SelectTheExistingProjectToImport")
        WizardPageBase12.Title = rm.GetString("LBL_ProjectSetup")
        lblImportDone.Text = rm.GetString("LBL_ImportSuccessful")

        WizardPageBase1.Description = rm.GetString("STR_CreateSystemGroupsByDragging")
        WizardPageBase1.Title = rm.GetString("LBL_ZoneAssignment")

        WizardPageBase2.Description = rm.GetString("STR_SelectAndConfigureSystems")
        WizardPageBase2.Title = rm.GetString("LBL_AirSideConfiguration")

        WizardPageBase4.Description = rm.GetString("STR_CreateAndConfigureHeatingCircuits")
        WizardPageBase4.Title = rm.GetString("LBL_HeatingCircuitConfiguration")

        WizardPageBase5.Description = rm.GetString("STR_CreateAndConfigureCoolingCircuits")
        WizardPageBase5.Title = rm.GetString("LBL_CoolingCircuitConfiguration")

        WizardPageBase6.Description = rm.GetString("STR_CreateAndConfigureDHWCircuits")
        WizardPageBase6.Title = rm.GetString("LBL_DHWCircuitConfiguration")

        WizardPageBase8.Description = rm.GetString("STR_CreateAndConfigureRenewables")
        WizardPageBase8.Title = rm.GetString("LBL_RenewablesConfiguration")

        WizardPageBase7.Description = rm.GetString("STR_CreateAndConfigureFuelSources")
        WizardPageBase7.Title = rm.GetString("LBL_FuelSourceConfiguration")

        WizardPageBase9.Description = rm.GetString("STR_CreateAndConfigureDesignConditions")
        WizardPageBase9.Title = rm.GetString("LBL_DesignConditionConfiguration")

        WizardPageBase3.Description = rm.GetString("STR_SelectFilepathForTPDFile")
        WizardPageBase3.Title = rm.GetString("LBL_FileCreation")

        dlgTPDx.Filter = String.Format(rm.GetString("FMT_TPDXFilter"), "(*.tpdx)|*.tpdx")
        dlgTplp.Filter = String.Format(rm.GetString("FMT_TPLPFilter"), "(*.tplp)|*.tplp")

        Text = rm.GetString("LBL_TasSystemsProjectWizard")

        ' The dialog is modal, so Launch returns only when the wizard closes.
        ShowDialog()
    End Sub
    ''' <summary>
    ''' Initilaises the model for use in the Wizard.
    ''' </summary>
    Public Sub InitModel(myModel As Model)
        'set so the project can be acceced from plugins
        TheProject = myModel
    End Sub
    ''' <summary>
    ''' Returns the file path of the tpd when it is asked for
    ''' </summary>
    Public Function GetTPDPath() As String
        Return TheProject.TPDFilePath
    End Function

    ''' <summary>
    ''' Accessor function. Reurns the WizardPages that wish to be placed in Tree Outside the wizard
    ''' </summary>
    ''' <param name="type">The type of client launching</param>
    Public Function GetWizardPages(type As tpdxEnums.LaunchClientType) As EDSL.Controls.Wizard.WizardForm.WizardPagesCollection
        SetLaunchClient(type)
        Return WizardForm1.Pages
    End Function
    ''' <summary>
    ''' Handles the Back event of <seealso cref="WizardForm1"/>.<br/>
    ''' Sets the available wizard buttons, determines how many pages to step back
    ''' and initialises the page that will be displayed.
    ''' </summary>
    ''' <param name="sender">The wizard raising the event.</param>
    ''' <param name="e">The event arguments holding the current page and the step.</param>
    Private Sub WizardForm1_Back(sender As Object, e As EDSL.Controls.Wizard.WizardForm.EventNextArgs) Handles WizardForm1.Back
        ' The buttons are chosen from the page being left, before any step is applied.
        If WizardForm1.PageIndex = 0 Then
            WizardForm1.WizardButtons = EDSL.Controls.Wizard.WizardForm.TWizardsButtons.wBNext
        Else
            WizardForm1.WizardButtons = EDSL.Controls.Wizard.WizardForm.TWizardsButtons.wBNext Or EDSL.Controls.Wizard.WizardForm.TWizardsButtons.wBBack Or EDSL.Controls.Wizard.WizardForm.TWizardsButtons.wBCancel Or EDSL.Controls.Wizard.WizardForm.TWizardsButtons.wBFinished
        End If

        ' Back from page 3 steps 2, to page 1, so page 2 is not revisited. Page 4 refuses to go
        ' back once the model has been built.
        Select Case WizardForm1.PageIndex
            Case 2
                e.Step = 1
            Case 3
                e.Step = 2
            Case 4
                e.Step = 0
                MsgBox(rm.GetString("STR_ModelAlreadyInitialised"))
            Case 6
                Dim NewFile As Boolean = True
                For Each sys In TheProject.Systems
                    If sys.Type <> SystemType.sysUnassigned Then
                        NewFile = False
                        Exit For
                    End If
                Next
                If NewFile Then
                    e.Step = 2
                Else
                    e.Step = 1
                End If
        End Select

        'the setup pages are not initialised again
        Select Case WizardForm1.PageIndex - e.Step
            ' The setup pages 0 to 3 keep their state when revisited and are not initialised
            ' again.
            Case 0 To 3, 13
            Case Else
                DirectCast(WizardForm1.Pages(WizardForm1.PageIndex - e.Step).Controls(0), pnlBase).Initialise()
        End Select
    End Sub
    ''' <summary>
    ''' Interface function. Is executed after last page is displayed.
    ''' </summary>
    ''' <remark>
    ''' TheProject must be saved at this point
    ''' </remark>
    Public Sub SetLastPage()
        'release refs in the model otherwise it'll corrupt the next project being made
        TheProject.ReleaseAll()
        'save and close
        SaveProject()
        ' FormClosing calls CloseProject again when Me.Close runs, so it must cope with an already
        ' closed project.
        CloseProject()
        'release ALL refs and run the garbage collector to get all this alive stuff deleted
        GC.Collect()
        Me.Close()
    End Sub
    Private WithEvents tsdImportThread As System.ComponentModel.BackgroundWorker

    Private Sub btnAddTSD_Click(sender As Object, e As EventArgs) Handles btnAddTSD.Click
        If dlgOpen.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim tsdPath As String = dlgOpen.FileName
            Model.ProjectDirectory = System.IO.Path.GetDirectoryName(tsdPath)
            If TheProject Is Nothing Then
                'Create a new Project
                Dim suffix As String = ""
                Dim instances As Integer = 0
                'we need to increment the filename if it already exists
                While System.IO.File.Exists(Strings.Replace(tsdPath, ".tsd", suffix & ".tpdx", 1, -1, CompareMethod.Text))
                    instances += 1
                    suffix = "(" & instances.ToString & ")"
                End While
                NewProject(Strings.Replace(tsdPath, ".tsd", suffix & ".tpdx", 1, -1, CompareMethod.Text))
            Else
                ' The duplicate check only applies once a project exists. The first file always
                ' creates it.
                If TheProject.TSDs.Contains(tsdPath) Then
                    MsgBox(rm.GetString("STR_ProjectAlreadyContainsThisFile"), MsgBoxStyle.OkOnly, rm.GetString("LBL_Error"))
                    Exit Sub
                End If
            End If

            'reset the progress display
            progImport.Maximum = 7
            progImport.Value = 0
            lblImport.Text = ""
            progImport.Visible = True
            lblImport.Visible = True

            ' A new worker is made per file. Assigning the WithEvents field attaches the Handles
            ' methods below.
            tsdImportThread = New System.ComponentModel.BackgroundWorker
            ' Without this, ReportProgress in DoWork throws.
            tsdImportThread.WorkerReportsProgress = True
            ' The wizard and the button stay locked until RunWorkerCompleted unlocks them.
            WizardForm1.LockControls()
            btnAddTSD.Enabled = False
            tsdImportThread.RunWorkerAsync(tsdPath)
        End If
    End Sub
    ''' <summary>
    ''' Sets the pointer to the currently open tpdx file.
    ''' </summary>
    ''' <param name="doc">The document</param>
    ''' <param name="path">The filepath</param>
    Public Sub SetPointer(doc As TPD.TPDDoc, path As String)
        activeDoc = Nothing
        activeDoc = doc
        activePath = path
    End Sub
    ''' <summary>
    ''' Converts data held in the TPD interface class into the data held by the TPDx model class
    ''' </summary>
    Private Sub DoTPDImport()
        ' cmbPlantroom must have been filled by page 1 initialisation. A Nothing plantroom means a
        ' new one.
        ExistingPlantroom = DirectCast(cmbPlantroom.SelectedItem, PlantComboItem).plantroom
        Dim Project As Model = New Model


        Dim ZParent As Dictionary(Of String, Zone) = New Dictionary(Of String, Zone)
        Dim systems As Collection(Of TPD.SystemZone)
        Dim Circs As Dictionary(Of TPD.System, HVACSystem)
        Dim dcs As Dictionary(Of TPD.DesignConditionLoad, DesignCondition)
        Dim nullDC As DesignCondition
        Dim HaveNull As Boolean

        'for each TSD read in the zones
        For i = 1 To activeDoc.EnergyCentre.GetTSDDataCount
            Dim tsdData As TPD.TSDData = activeDoc.EnergyCentre.GetTSDData(i)
            Dim tbdDoc As TBD.TBDDocument =
                New TBD.TBDDocument
            tbdDoc.openReadOnly(tsdData.TBDPath)
            Dim BDZs As New Dictionary(Of String, TBD.zone)
            Dim index As Integer = 0

            'populate every single TBD::zone
            While tbdDoc.Building.GetZone(index) IsNot Nothing
                Dim z As TBD.zone = tbdDoc.Building.GetZone(index)

                ' Add throws on a GUID that repeats within one tbd.
                BDZs.Add(z.GUID, z)
                index += 1
            End While

            'populate every TPDx zone with the corresponding TBD::zone 
            'and copy all the attributes needed
            Dim zl As Integer = tsdData.GetZoneLoadCount
            index = 1
            While index <= zl
                Dim zload As TPD.ZoneLoad = tsdData.GetZoneLoad(index)
                ' The indexer throws if the zone load's GUID is not in this tbd. Nothing here
                ' catches it, so the whole import stops.
                Dim BDZone As TBD.zone = BDZs(zload.GUID) 'must not be Nothing
                Dim z As Zone = New Zone(zload.Name, zload.Volume, zload.FloorArea)
                z.GUID = zload.GUID
                ' Without an IC at index 0 the zone gets fixed limits of 150 and -50 instead of
                ' the tbd values.
                If BDZone.GetIC(0) IsNot Nothing Then
                    z.UpperLimit = BDZone.GetUpperLimitForDeltaT
                    z.LowerLimit = BDZone.GetLowerLimitForDeltaT
                Else
                    z.UpperLimit = 150
                    z.LowerLimit = -50
                End If
                'add zone regardless of existing plantroom,
                'as surface input from tbd is needed later
                Project.Zones.Add(z)
                If Not ZParent.ContainsKey(z.GUID) Then
                    ZParent.Add(z.GUID, z)
                End If

                z.ZoneGroups.Clear()
                Dim ZG_TBD_Index As Integer = 0
                Dim ZG_TBD As TBD.ZoneGroup = BDZone.GetZoneGroup(ZG_TBD_Index)
                'add ZoneGroup if exists in TBD but doesn't exist in TPDx yet
                'then assign the ZoneGroup to this zone in TPDx
                While ZG_TBD_Index < BDZone.GetZoneGroupCount
                    If ZG_TBD IsNot Nothing Then
                        ' Groups are shared by name, so the same tbd group name across zones or
                        ' files maps to one TPDx ZoneGroup.
                        Dim ZG As ZoneGroup = Project.ZoneGroupByName(ZG_TBD.name)
                        If ZG Is Nothing Then
                            ZG = New ZoneGroup
                            ZG.Name = ZG_TBD.name
                            Project.ZoneGroups.Add(ZG)
                        End If
                        If Not z.ZoneGroups.Contains(ZG) Then
                            z.ZoneGroups.Add(ZG)
                        End If
                    End If
                    'increase iterating variables
                    ZG_TBD_Index += 1
                    ZG_TBD = BDZone.GetZoneGroup(ZG_TBD_Index)
                End While

                'read in all the surfaces from the tsd
                'skip surfaces which are already marked
                Dim litems As Integer = zload.GetSurfaceCount
                Dim surf_index As Integer = 1
                While surf_index <= litems
                    Dim litem As TPD.SurfaceLoad = zload.GetSurface(surf_index)
                    If (litem.OutputSpec And 1) <> 0 AndAlso litem.Marked = 0 Then
                        Dim sr As Surface = New Surface(z, True, True, True, litem.SurfaceNumber, litem.Area)
                        sr.BEName = litem.BEName
                        Project.Surfaces.Add(sr)
                    End If
                    surf_index += 1
                End While
                index += 1
            End While
            ClearCOMObject(tbdDoc)
            tbdDoc = Nothing
        Next

        'collect the zones of the selected plantroom's systems
        'zones served by other plantrooms are removed from the project
        systems = New Collection(Of TPD.SystemZone)
        For pr_index As Integer = 1 To activeDoc.EnergyCentre.GetPlantRoomCount

            Dim pr As TPD.PlantRoom = activeDoc.EnergyCentre.GetPlantRoom(pr_index)
            'go through every system
            For sys_index As Integer = 1 To pr.GetSystemCount
                Dim sys As TPD.System = pr.GetSystem(sys_index)
                'go through every component in system
                For components_index As Integer = 1 To sys.GetComponentCount
                    Dim component As TPD.SystemComponent = sys.GetComponent(components_index)
                    'if component is just a zone
                    Try
                        ' Each component is tried first as a SystemZone and then as a
                        ' ComponentGroup. The assignment that does not fit throws, and the empty
                        ' Catch swallows it, so only the matching block has any effect. A GUID
                        ' missing from ZParent is also swallowed here, for example when a zone
                        ' served by two other plantrooms is removed a second time.
                        Dim sysZone As TPD.SystemZone = component
                        If ExistingPlantroom Is pr Then
                            systems.Add(sysZone)
                        Else
                            Dim zl As TPD.ZoneLoad = sysZone.GetZoneLoad(1)
                            Dim z As Zone = ZParent(zl.GUID)
                            Project.Zones.Remove(z)
                            ZParent.Remove(zl.GUID)
                        End If
                    Catch ex As Exception
                    End Try
                    'if component is a group of zones
                    Try
                        Dim group As TPD.ComponentGroup = component
                        ' Nested groups are flattened into one list before being drained.
                        Dim components As Collection(Of TPD.SystemZone) = GetZoneComponents(group)

                        While components.Count > 0
                            'remove from temp list
                            Dim sysZone As TPD.SystemZone = components.First
                            components.Remove(sysZone)

                            If ExistingPlantroom Is pr Then
                                'otherwise add to permanent list
                                systems.Add(sysZone)
                            Else
                                Dim zl As TPD.ZoneLoad = sysZone.GetZoneLoad(1)
                                Dim z As Zone = ZParent(zl.GUID)
                                Project.Zones.Remove(z)
                                ZParent.Remove(zl.GUID)
                            End If
                        End While
                    Catch ex As Exception

                    End Try
                Next
            Next
        Next

        Circs = New Dictionary(Of TPD.System, HVACSystem)

        'does not only create but also populates the project
        For Each component As TPD.SystemZone In systems
            ' Only the first zone load of each SystemZone is used.
            Dim zl As TPD.ZoneLoad = component.GetZoneLoad(1)
            Dim z As Zone = ZParent(zl.GUID)
            Dim tpdSys As TPD.System = component.GetSystem

            'reset the zone's groups
            z.ZoneGroups.Clear()

            'create zone group for current system
            Dim ZG As ZoneGroup = Project.ZoneGroupByName(tpdSys.Name)
            Dim Sys As HVACSystem = Nothing

            If ZG Is Nothing Then
                ZG = New ZoneGroup(tpdSys.Name, True, tpdSys.GUID)
                Project.ZoneGroups.Add(ZG)

                'assign to the component current system
                Sys = New HVACSystem
                Sys.Name = tpdSys.Name
                ZG.System = Sys
                Project.Systems.Add(Sys)
                Circs.Add(tpdSys, Sys)
            Else
                Sys = ZG.System
            End If

            'assign the zone to the current system
            z.System = Sys
            Sys.AddZone(z)

            'assign to the current system's zone group
            z.ZoneGroups.Add(ZG)
            z.TPDObject = component
        Next

        'create TPDx designconditions
        dcs = New Dictionary(Of TPD.DesignConditionLoad, DesignCondition)
        nullDC = Nothing
        HaveNull = False
        ' nullDC exists only when the document has more than one design condition. Its start and
        ' end hours of -1 mark it as not tied to a period.
        If activeDoc.EnergyCentre.GetDesignConditionCount > 1 Then
            'IMPORTANT:
            'creates an extra designcondition which includes all components which already exist in other plantrooms
            nullDC = New DesignCondition(tpdxEnums.DesignConditionType.Imported, rm.GetString("LBL_ExistingItemsToBeIgnored"), -1, -1)
            nullDC.Description = rm.GetString("STR_ItemsAppliedToThisDesignConditionAfterExporting")
            nullDC.AlreadyExported = True
            nullDC.IsMulti = True
        End If
        For i = 1 To activeDoc.EnergyCentre.GetDesignConditionCount
            Dim dc As TPD.DesignConditionLoad = activeDoc.EnergyCentre.GetDesignCondition(i)
            Dim tdc As New DesignCondition(tpdxEnums.DesignConditionType.Imported, dc.Name, dc.StartHour, dc.EndHour)
            tdc.TPDObject = dc
            tdc.AlreadyExported = True
            Project.Plantroom.DesignConditions.Add(tdc)
            dcs.Add(dc, tdc)
        Next
        ' blankdc marks components with no design condition. It is never added to the project, and
        ' a group holding only blankdc gets Nothing.
        Dim blankdc As New DesignCondition(tpdxEnums.DesignConditionType.Imported, rm.GetString("LBL_Null"), -1, -1)

        'create TPDx Heat Groups
        If Not ExistingPlantroom Is Nothing Then
            For i = 1 To ExistingPlantroom.GetHeatingGroupCount
                Dim hg As TPD.HeatingGroup = ExistingPlantroom.GetHeatingGroup(i)
                Dim bc As New BaseCircuit
                bc.Name = String.Format(rm.GetString("FMT_ExistingCircuit"), hg.name)
                bc.AlreadyExported = True
                Dim grp As New HeatGroup(bc)
                grp.TPDObject = hg
                Project.Plantroom.Circuits.Add(bc)
                Project.Plantroom.HeatGroups.Add(grp)
                Dim dcc As New Collection(Of DesignCondition)

                Dim c_count As Integer = hg.GetComponentCount
                Dim c_index As Integer = 1
                While c_index <= c_count
                    ' Each heating group member is tried as a HeatingCoil and then as a Radiator.
                    ' Only the cast that fits adds a component.
                    Try
                        Dim hc As TPD.HeatingCoil = hg.GetComponent(c_index)
                        ' Circs only holds systems with zones in the selected plantroom. A coil of
                        ' any other system misses this lookup, throws, and is skipped by the
                        ' Catch. The same happens when its design condition is not found in dcs.
                        Dim tsystem As HVACSystem = Circs(hc.GetSystem)
                        Dim cp As New compHeatCoil(tsystem)
                        cp.TPDObject = hc
                        'mind the endless runtime error :)
                        cp.Name = hc.GetSystem.Name + ": " + hc.Name
                        cp.HeatingGroup = grp
                        Select Case hc.GetDesignConditionCount
                            Case 0
                                cp.DesignCondition = Nothing
                                If Not dcc.Contains(blankdc) Then dcc.Add(blankdc)
                            Case 1
                                cp.DesignCondition = dcs(hc.GetDesignCondition(1))
                                If Not dcc.Contains(dcs(hc.GetDesignCondition(1))) Then dcc.Add(dcs(hc.GetDesignCondition(1)))
                            Case Else
                                cp.DesignCondition = nullDC
                                If Not dcc.Contains(nullDC) Then dcc.Add(nullDC)
                                HaveNull = True
                        End Select
                        tsystem.Components.Add(cp)
                    Catch ex As Exception
                    End Try
                    Try
                        Dim rad As TPD.Radiator = hg.GetComponent(c_index)
                        Dim tsystem As HVACSystem = Circs(rad.GetSystem)
                        Dim cp As New compZoneHeating(tsystem)
                        cp.Type = rm.GetString("LBL_Radiator")
                        cp.TPDObject = rad
                        'mind the endless runtime error :)
                        cp.Name = rad.GetSystem.Name + ": " + rad.Name
                        cp.Group = grp
                        Select Case rad.GetDesignConditionCount
                            Case 0
                                cp.DesignCondition = Nothing
                                If Not dcc.Contains(blankdc) Then dcc.Add(blankdc)
                            Case 1
                                cp.DesignCondition = dcs(rad.GetDesignCondition(1))
                                If Not dcc.Contains(dcs(rad.GetDesignCondition(1))) Then dcc.Add(dcs(rad.GetDesignCondition(1)))
                            Case Else
                                cp.DesignCondition = nullDC
                                If Not dcc.Contains(nullDC) Then dcc.Add(nullDC)
                                HaveNull = True
                        End Select
                        tsystem.Components.Add(cp)
                    Catch ex As Exception

                    End Try
                    c_index += 1
                End While

                ' The order of these cases matters. Worked example: components with design
                ' conditions A and A give dcc={A}, so the group gets A. A and none give {A,
                ' blankdc}, so the group gets nullDC. A single component with several conditions
                ' gives {nullDC}, so the group gets nullDC. Components with none give {blankdc},
                ' so the group gets Nothing.
                Select Case True
                    Case dcc.Count > 1
                        'RESULT:
                        grp.DesignCondition = nullDC
                        If nullDC IsNot Nothing Then HaveNull = True
                        'RESULT EXPLANATION:
                        'Wir haben mehr als eine Designcondition in der Heatgroup -> NULL DC
                    Case dcc.Contains(nullDC)
                        'RESULT:
                        grp.DesignCondition = nullDC
                        'RESULT EXPLANATION:
                        'One of the Designcondition is already existing in any other Plantroom and the whole circuit is to be ignored
                    Case dcc.Count = 1
                        'RESULT:
                        If dcc.Contains(blankdc) Then
                            grp.DesignCondition = Nothing
                        Else
                            grp.DesignCondition = dcc.First
                        End If
                        'RESULT EXPLANATION:
                        'One or more components share the same DesignCondition
                    Case dcc.Count = 0
                        'RESULT:
                        grp.DesignCondition = Nothing
                        'RESULT EXPLANATION:
                        'No Components in Heatgroup
                End Select
            Next

            For i = 1 To ExistingPlantroom.GetCoolingGroupCount
                Dim hg As TPD.CoolingGroup = ExistingPlantroom.GetCoolingGroup(i)
                Dim bc As New BaseCircuit
                bc.Name = String.Format(rm.GetString("FMT_ExistingCircuit"), hg.name)
                bc.AlreadyExported = True
                Dim grp As New CoolGroup(bc)
                grp.TPDObject = hg
                Project.Plantroom.Circuits.Add(bc)
                Project.Plantroom.CoolGroups.Add(grp)
                Dim dcc As New Collection(Of DesignCondition)

                Dim c_count As Integer = hg.GetComponentCount
                Dim c_index As Integer = 1
                While c_index <= c_count
                    Try
                        Dim cc As TPD.CoolingCoil = hg.GetComponent(c_index)
                        Dim tsystem As HVACSystem = Circs(cc.GetSystem)
                        Dim cp As New compCoolCoil(tsystem)
                        cp.TPDObject = cc
                        'mind the endless runtime error :)
                        cp.Name = cc.GetSystem.Name + ": " + cc.Name
                        cp.CoolGroup = grp
                        Select Case cc.GetDesignConditionCount
                            Case 0
                                cp.DesignCondition = Nothing
                                If Not dcc.Contains(blankdc) Then dcc.Add(blankdc)
                            Case 1
                                cp.DesignCondition = dcs(cc.GetDesignCondition(1))
                                If Not dcc.Contains(dcs(cc.GetDesignCondition(1))) Then dcc.Add(dcs(cc.GetDesignCondition(1)))
                            Case Else
                                cp.DesignCondition = nullDC
                                If Not dcc.Contains(nullDC) Then dcc.Add(nullDC)
                                HaveNull = True
                        End Select
                        tsystem.Components.Add(cp)
                    Catch ex As Exception

                    End Try
                    c_index += 1
                End While

                Select Case True
                    Case dcc.Count > 1
                        'RESULT:
                        grp.DesignCondition = nullDC
                        If nullDC IsNot Nothing Then HaveNull = True
                        'RESULT EXPLANATION:
                        'Wir haben mehr als eine Designcondition in der Coolgroup -> NULL DC
                    Case dcc.Contains(nullDC)
                        'RESULT:
                        grp.DesignCondition = nullDC
                        'RESULT EXPLANATION:
                        'One of the Designcondition is already existing in any other Plantroom and the whole circuit is to be ignored
                    Case dcc.Count = 1
                        'RESULT:
                        If dcc.Contains(blankdc) Then
                            grp.DesignCondition = Nothing
                        Else
                            grp.DesignCondition = dcc.First
                        End If
                        'RESULT EXPLANATION:
                        'One or more components share the same DesignCondition
                    Case dcc.Count = 0
                        'RESULT:
                        grp.DesignCondition = Nothing
                        'RESULT EXPLANATION:
                        'No Components in Coolgroup
                End Select
            Next

            ' Refrigerant groups are taken over without their components or a design condition.
            For i = 1 To ExistingPlantroom.GetRefrigerantGroupCount
                Dim rg As TPD.RefrigerantGroup = ExistingPlantroom.GetRefrigerantGroup(i)
                Dim bc As New BaseCircuit
                bc.Name = String.Format(rm.GetString("FMT_ExistingCircuit"), rg.name)
                bc.AlreadyExported = True
                Dim grp As New RefGroup(bc)
                grp.TPDObject = rg
                Project.Plantroom.Circuits.Add(bc)
                Project.Plantroom.RefrigerantGroups.Add(grp)
                grp.DesignCondition = Nothing
            Next

            For i = 1 To ExistingPlantroom.GetDHWGroupCount
                Dim dhwg As TPD.DHWGroup = ExistingPlantroom.GetDHWGroup(i)
                Dim bc As New BaseCircuit
                bc.Name = String.Format(rm.GetString("FMT_ExistingCircuit"), dhwg.name)
                bc.AlreadyExported = True
                Dim grp As New DHWGroup(bc)
                grp.TPDObject = dhwg
                Project.Plantroom.Circuits.Add(bc)
                Project.Plantroom.DHWGroups.Add(grp)
                Dim c_count As Integer = dhwg.GetComponentCount
                Dim c_index As Integer = 1
                While c_index <= c_count
                    Try
                        ' A DHW zone's TPDObject is overwritten with the SystemZone from the DHW
                        ' group. Zones not in ZParent are skipped by the Catch.
                        Dim z As TPD.SystemZone = dhwg.GetComponent(c_index)
                        Dim tz As Zone = ZParent(z.GetZoneLoad(1).GUID)
                        tz.TPDObject = z
                        tz.DHWGroup = grp
                    Catch ex As Exception

                    End Try
                    c_index += 1
                End While
            Next

            'create TPDx Electric Groups
            For i = 1 To ExistingPlantroom.GetElectricalGroupCount
                Dim eg As TPD.ElectricalGroup = ExistingPlantroom.GetElectricalGroup(i)
                Dim grp As New ElecGroup
                grp.Name = eg.Name
                grp.TPDObject = eg
                grp.AlreadyExported = True
                Project.Plantroom.ElectricGroups.Add(grp)
            Next
        End If

        ' nullDC is listed in the project only when at least one component carried several design
        ' conditions.
        If HaveNull Then
            Project.Plantroom.DesignConditions.Add(nullDC)
        End If

        'create TPDx Fuelsources
        For i = 1 To activeDoc.EnergyCentre.GetFuelSourceCount()
            Dim src As TPD.FuelSource = activeDoc.EnergyCentre.GetFuelSource(i)
            Dim tsrc As New CustomFuelSource(src)
            tsrc.AlreadyExported = True
            Project.Plantroom.FuelSources.Add(tsrc)
        Next

        'Project wir auf das globale projekt übertragen
        TheProject = Project
        ' The plantroom references are dropped before the list is emptied. The combo is refilled
        ' only when page 1 is initialised again.
        For Each Item As PlantComboItem In cmbPlantroom.Items
            Item.plantroom = Nothing
        Next
        cmbPlantroom.Items.Clear()
    End Sub

    ''' <summary>
    ''' Recursively iterates through all <see cref="TPD.SystemZone"/> in <paramref name="group"/>
    ''' </summary>
    ''' <param name="group">The group to add all zones to</param>
    ''' <returns>Collection of Zones</returns>
    Private Function GetZoneComponents(group As TPD.ComponentGroup) As Collection(Of TPD.SystemZone)
        ' Order is depth-first. Group {Z1, G{Z2, Z3}, Z4} yields Z1, Z2, Z3, Z4.
        Dim list As Collection(Of TPD.SystemZone) = New Collection(Of TPD.SystemZone)
        Dim item_count As Integer = group.GetComponentCount
        Dim item_index As Integer = 1
        'get the zones of this group
        While item_index <= item_count
            Dim item As TPD.SystemComponent = group.GetComponent(item_index)

            'most of the time we just get components, so this may fail
            Try
                Dim sysZone As TPD.SystemZone = item
                list.Add(sysZone)
            Catch ex As Exception
            End Try

            'most of the time we don't have a group, so this may fail
            Try
                Dim cgroup As TPD.ComponentGroup = item
                Dim components As Collection(Of TPD.SystemZone) = GetZoneComponents(cgroup)

                While components.Count > 0
                    'remove from temp list
                    Dim sysZone As TPD.SystemZone = components.First
                    components.Remove(sysZone)
                    'otherwise add to permanent list
                    list.Add(sysZone)
                End While
            Catch ex As Exception

            End Try

            item_index += 1
        End While
        Return list
    End Function

    Private Sub btnImport_Click(sender As Object, e As EventArgs) Handles btnImport.Click
        If dlgTPDx.ShowDialog = Windows.Forms.DialogResult.OK Then
            txtImport.Text = ""
            'load the project file to get information from it (some files named here are named in the project file)
            OpenProject(dlgTPDx.FileName)

            Dim dlg As New OpenFileDialog
            'start in the project directory, in case we must be requesting file locations
            dlg.InitialDirectory = TheProjectPath.Substring(0, TheProjectPath.LastIndexOf(Path.DirectorySeparatorChar))
            dlg.CheckFileExists = True
            dlg.Multiselect = False

            'only check the .tpd if it is not the active document
            If Not activePath = TheProject.TPDFilePath Then
                If TryOpenFile(TheProject.TPDFilePath) Then GoTo CheckTSDVersions

                If MsgBox(String.Format(rm.GetString("FMT_TPDFilePathCannotBeAccessedLocateFile"), vbNewLine, TheProject.TPDFilePath), MsgBoxStyle.OkCancel) = MsgBoxResult.Ok Then
                    'try to use the name of the .tpd stored in the .tpdx file to find the file
                    dlg.Filter = String.Format(rm.GetString("FMT_TPDFilesFilterShort"), "|*.tpd")
                    dlg.FileName = dlg.InitialDirectory + TheProject.TPDFilePath.Substring(TheProject.TPDFilePath.LastIndexOf(Path.DirectorySeparatorChar))
                    'if new file location is required, make sure that filenames are consistent.
                    While dlg.ShowDialog = Windows.Forms.DialogResult.OK
                        ' Only file names are compared, ignoring case, so "D:\new\Model.TPD" is
                        ' accepted for "C:\old\model.tpd".
                        If TheProject.TPDFilePath.Substring(TheProject.TPDFilePath.LastIndexOf(Path.DirectorySeparatorChar) + 1).ToLower = dlg.FileName.Substring(dlg.FileName.LastIndexOf(Path.DirectorySeparatorChar) + 1).ToLower Then
                            TheProject.TPDFilePath = dlg.FileName
                            SaveProject()
                            GoTo CheckTSDVersions
                        End If
                        MsgBox(rm.GetString("LBL_FileNameDoesNotMatchPreviousFile"))
                    End While
                End If
                'the file was not located
                Exit Sub
            End If

            'file location of any altered TSD
CheckTSDVersions:
            ' Continue For inside the While loop moves on to the next tsd. Any Exit Sub ends the
            ' whole check.
            For i = 0 To TheProject.TSDs.Count - 1
                Dim filepath As String = TheProject.TSDs(i)
                If TryOpenFileReadOnly(filepath, False) Then Continue For
                'look for the original filename in the project directory
                If MsgBox(String.Format(rm.GetString("FMT_TSDFilePathCannotBeAccessedLocateFile"), vbNewLine, filepath), MsgBoxStyle.OkCancel) = MsgBoxResult.Ok Then
                    'try to use the name of the .tsd stored in the .tpdx file to find the file
                    dlg.Filter = String.Format(rm.GetString("FMT_TSDFilesFilterShort"), "|*.tsd")
                    dlg.FileName = dlg.InitialDirectory + filepath.Substring(filepath.LastIndexOf(Path.DirectorySeparatorChar))
                    'if new file location is required, make sure that filenames are consistent.
                    While (dlg.ShowDialog = Windows.Forms.DialogResult.OK)
                        If filepath.Substring(filepath.LastIndexOf(Path.DirectorySeparatorChar) + 1).ToLower = dlg.FileName.Substring(dlg.FileName.LastIndexOf(Path.DirectorySeparatorChar) + 1).ToLower Then
                            'save the new tsd filepath and update it in the tpd
                            TheProject.TSDs(i) = dlg.FileName
                            Dim tt As New TPD.TPDDoc
                            'tt acts as a pointer to a TPDdoc which can be altered and attached to the TPDx project
                            'if that TPDDoc is open in this application, use it
                            If activePath = TheProject.TPDFilePath Then
                                ' The active document is edited in place and is not saved or
                                ' closed here.
                                tt = activeDoc
                            Else
                                'otherwise open the .tpd attached to the project
                                If Not tt.Open(TheProject.TPDFilePath) Then
                                    MsgBox(rm.GetString("STR_TPDFileCouldNotBeOpenedTSD"), MsgBoxStyle.Critical)
                                    Exit Sub
                                End If
                            End If
                            'for every tsd in the .tpd, if the filepath matches the one already saved, save the new filepath
                            For j As Integer = 1 To tt.EnergyCentre.GetTSDDataCount
                                Dim tsdData As TPD.TSDData = tt.EnergyCentre.GetTSDData(j)
                                If tsdData.TSDPath = filepath Then tsdData.TSDPath = dlg.FileName
                            Next
                            'if tt doesn't point to the activedoc, it must be closed
                            If activePath <> TheProject.TPDFilePath Then
                                tt.Save()
                                tt.Close()
                                ClearCOMObject(tt)
                            End If
                            SaveProject()
                            'file found and updated, continue with the next one
                            Continue For
                        Else
                            MsgBox(rm.GetString("LBL_FileNameDoesNotMatchPreviousFile"))
                        End If
                    End While
                    'the file was not located
                    Exit Sub
                Else
                    Exit Sub
                End If
            Next

            For i = 0 To TheProject.TBDFilePaths.Count - 1
                Dim filepath As String = TheProject.TBDFilePaths(i)
                If TryOpenFile(filepath) Then Continue For
                'look for the original filename in the project directory
                If MsgBox(String.Format(rm.GetString("FMT_TBDFilePathCannotBeAccessedLocateFile"), vbNewLine, filepath), MsgBoxStyle.OkCancel) = MsgBoxResult.Ok Then
                    'try to use the name of the .tbd stored in the .tpdx file to find the file
                    dlg.Filter = String.Format(rm.GetString("FMT_TBDFileFilterShort"), "|*.tbd")
                    dlg.FileName = dlg.InitialDirectory + filepath.Substring(filepath.LastIndexOf(Path.DirectorySeparatorChar))
                    'if new file location is required, make sure that filenames are consistent.
                    While (dlg.ShowDialog = Windows.Forms.DialogResult.OK)
                        If filepath.Substring(filepath.LastIndexOf(Path.DirectorySeparatorChar) + 1).ToLower = dlg.FileName.Substring(dlg.FileName.LastIndexOf(Path.DirectorySeparatorChar) + 1).ToLower Then
                            TheProject.TBDFilePaths(i) = dlg.FileName

                            ' Every tsd that points at the old tbd path is rewritten. A tsd that
                            ' cannot be opened is reported and skipped.
                            For Each item In TheProject.TSDs
                                Dim tsdDoc As New TSD.TSDDocument
                                If tsdDoc.open(item) Then
                                    If tsdDoc.SimulationData.buildingPath = filepath Then
                                        tsdDoc.SimulationData.buildingPath = dlg.FileName
                                        tsdDoc.save()
                                    End If
                                    tsdDoc.close()
                                Else
                                    MsgBox(rm.GetString("STR_TSDFileCouldNotBeOpenedTBD"), MsgBoxStyle.Critical)
                                End If
                                ClearCOMObject(tsdDoc)
                            Next

                            Dim tt As New TPD.TPDDoc
                            If activePath = TheProject.TPDFilePath Then
                                tt = activeDoc
                            Else
                                If Not tt.Open(TheProject.TPDFilePath) Then
                                    MsgBox(rm.GetString("STR_TPDFileCouldNotBeOpenedTBD"), MsgBoxStyle.Critical)
                                    Exit Sub
                                End If
                            End If
                            For j As Integer = 1 To tt.EnergyCentre.GetTSDDataCount
                                Dim tsdData As TPD.TSDData = tt.EnergyCentre.GetTSDData(j)
                                If tsdData.TBDPath = filepath Then tsdData.TBDPath = dlg.FileName
                            Next
                            If activePath <> TheProject.TPDFilePath Then
                                tt.Save()
                                tt.Close()
                                ClearCOMObject(tt)
                            End If
                            SaveProject()
                            Continue For
                        Else
                            MsgBox(rm.GetString("LBL_FileNameDoesNotMatchPreviousFile"))
                        End If
                    End While
                    'the file was not located
                    Exit Sub
                Else
                    Exit Sub
                End If
            Next
            ' Next from page 3 checks only txtImport, which is set only after all of these checks pass.
            txtImport.Text = dlgTPDx.FileName
            lblImportDone.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Interface function. Clears the fuel source tree in the exporter pane to maintain dynamic data.
    ''' </summary>
    Public Sub ClearCustomSources()
        CustomFuelSources.Clear()
        CustomPopulated = False
    End Sub
    ''' <summary>
    ''' Interface function. Adds a fuel source to the exporter pane to maintain dynamic data.
    ''' </summary>
    Public Sub AddCustomSource(src As TPD.FuelSource)
        CustomFuelSources.Add(src)
    End Sub
#End Region
#Region "TSD Importing"
    ''' <summary>
    ''' On closing we discard all the stuff in the model so lets not risk leaving bad data behind...
    ''' </summary>
    Private Sub frmHost_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        CloseProject()
    End Sub

    ''' <summary>
    ''' Does the import of the TSD
    ''' </summary>
    Private Sub tsdImportThread_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles tsdImportThread.DoWork
        ' The worker thread is given the same UI culture so resource strings reported from it are
        ' in the chosen language.
        Threading.Thread.CurrentThread.CurrentUICulture = Globalization.CultureInfo.GetCultureInfo(OurLanguage)
        'get the path of TSD
        Dim tsdPath As String = e.Argument

        tsdImportThread.ReportProgress(1, String.Format(rm.GetString("FMT_TBDOpeningPathDotDotDot"), tsdPath))
        Dim NewtsdDocument As New TSD.TSDDocumentClass
        NewtsdDocument.openReadOnly(tsdPath)
        Dim tbdPath As String = NewtsdDocument.SimulationData.buildingPath
        tsdImportThread.ReportProgress(2, rm.GetString("LBL_StartingImport"))
        If ImportTSD(NewtsdDocument, tsdImportThread) Then
            Dim arr As New Collection(Of String)
            arr.Add(tsdPath)
            arr.Add(tbdPath)
            ' -1 carries the tsd and tbd paths. The project and list are updated in
            ' ProgressChanged, which runs on the thread that started the worker.
            tsdImportThread.ReportProgress(-1, arr)
            e.Result = True
        Else
            e.Result = False
            ' On success ImportTSD has released the document; here it is still open.
            NewtsdDocument.close()
            ClearCOMObject(NewtsdDocument)
        End If
    End Sub

    ''' <summary>
    ''' This thread gets the progress of the active thread encoded in e.ProgressPercentage
    ''' When e.ProgressPercentage = -1 any UI elements can be added inside this thread
    ''' </summary>
    Private Sub tsdImportThread_ProgressChanged(sender As Object, e As System.ComponentModel.ProgressChangedEventArgs) Handles tsdImportThread.ProgressChanged
        'show in UI
        If e.ProgressPercentage = -1 Then
            'add the files to the UI
            Dim TPDPath As Collection(Of String) = e.UserState
            TheProject.TSDs.Add(TPDPath(0))
            Dim tsdName As String = TPDPath(0)
            Dim tbdpath As String = TPDPath(1)


            ' Both separators are handled, so "C:\runs\a.tsd" shows as "a.tsd".
            tsdName = tsdName.Split("/").Last.Split("\").Last
            tbdpath = tbdpath.Split("/").Last.Split("\").Last
            Dim lvi As New ListViewItem(tsdName)
            lvi.SubItems.Add(tbdpath)
            lvwTSD.Items.Add(lvi)
        Else
            progImport.Value = e.ProgressPercentage
            lblImport.Text = e.UserState
        End If
    End Sub

    Private Sub tsdImportThread_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles tsdImportThread.RunWorkerCompleted
        WizardForm1.UnlockControls()
        btnAddTSD.Enabled = True

        ' If DoWork threw, the failure message is shown. The controls are already
        ' unlocked above.
        If e.Error Is Nothing AndAlso e.Result Then
            progImport.Visible = False
            lblImport.Visible = False
        Else
            MsgBox(rm.GetString("STR_ImportFailed") + vbNewLine + rm.GetString("STR_FixIssuesTSDAndRestart"))
        End If
    End Sub

#End Region

    Private Sub radCurrent_CheckedChanged(sender As Object, e As EventArgs) Handles radCurrent.CheckedChanged
        ' The plantroom choice applies only to modifying the active project.
        If radCurrent.Checked Then
            lblPlantroom.Enabled = True
            cmbPlantroom.Enabled = True
        Else
            lblPlantroom.Enabled = False
            cmbPlantroom.Enabled = False
        End If
    End Sub

    Private Class PlantComboItem
        Public text As String
        Public plantroom As TPD.PlantRoom

        Public Sub New(_text As String, _plantroom As TPD.PlantRoom)
            text = _text
            plantroom = _plantroom
        End Sub
        ''' <summary>
        ''' ToString supplies the text the combo box displays.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return text
        End Function
    End Class

    Public Sub Export(filepath As String)
        ' The project is copied to a suffixed path first, so the source file is never written.
        Dim studio_filepath As String = filepath & "2013"
        'copy file and open copy of file
        System.IO.File.Copy(filepath, studio_filepath, True)
        OpenProject(studio_filepath)
        Try
            'Write to studio file
            Dim Document As XmlDocument = New XmlDocument
            Document.AppendChild(Document.CreateXmlDeclaration("1.0", "UTF-8", ""))

            Dim root As XmlElement = Document.CreateElement("TPDx")
            Dim versionNode As XmlElement = Document.CreateElement("Version")
            versionNode.AppendChild(Document.CreateTextNode(CStr(1)))
            root.AppendChild(versionNode)
            Document.AppendChild(root)

            Dim node As XmlWrapperWriter = New XmlWrapperWriter(Document, Document.CreateElement("Project"))
            root.AppendChild(node._node)
            TheProject.Serialise(node)
            ' The project is closed before the zip is written over the copy's path.
            CloseProject()

            Using zip As Ionic.Zip.ZipFile = New Ionic.Zip.ZipFile
                Using m As MemoryStream = New MemoryStream
                    ' The stream is rewound so the entry holds the whole document. DotNetZip reads
                    ' it during Save, so Save must stay inside this Using.
                    Document.Save(m)
                    m.Seek(0, SeekOrigin.Begin)
                    zip.AddEntry("database", m)
                    zip.Save(studio_filepath)
                End Using
            End Using
        Catch ex As Exception
            ' Errors are shown, not rethrown, and the copied file may remain.
            MsgBox(String.Format("Error saving file: {0}", ex.Message))
        End Try
    End Sub
End Class

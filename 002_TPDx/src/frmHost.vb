' Runs a wizard form that builds or loads a systems project model (TheProject) and walks the user
' through configuring it page by page. The model comes from one of three paths chosen on page 1:
' TSD results files imported on a background worker, an existing project file (converted first if
' it has the older extension), or a plantroom of the TPD document handed in through SetPointer.
' The Next and Back handlers first decide how many pages to move, which lets pages that don't
' apply be skipped. They then initialise the pnlBase panel on the destination page from
' TheProject. Launch resets shared state and shows the form modally, and SetPointer must run
' before the wizard reaches page 1, because that page and DoTPDImport read the active document.
' The project is saved after each forward move and closed when the form closes.
#Region "Imports"

Imports System.IO
Imports System.Reflection
Imports System.Globalization
Imports System.ComponentModel
Imports System.Threading
Imports System.Collections.ObjectModel
Imports System.Runtime.InteropServices

Imports TPDx.tpdxEnums


#End Region

''' <summary>
''' Exposes the form to COM with fixed identifiers; the Guid attribute repeats the ClassId constant,
''' and ComClass takes the three constants declared below.
''' </summary>
<ClassInterface(ClassInterfaceType.None)> _
    <Guid("74D4F409-A5A7-4784-A4F2-31BC00C88C50")> _
    <ComClass(frmHost.ClassId, frmHost.InterfaceId, frmHost.EventsId)> _
Public Class frmHost
    ''' <summary>
    ''' Pairs the text shown in cmbPlantroom with the plantroom it stands for; ToString makes the
    ''' combo display the text, and a Nothing plantroom marks the create-new entry.
    ''' </summary>
    Private Class PlantComboItem
        Public text As String, plantroom As TPD.PlantRoom
        Public Sub New(ByVal _text As String, ByVal _plantroom As TPD.PlantRoom)
            text = _text
            plantroom = _plantroom
        End Sub
        Public Overrides Function ToString() As String
            Return text
        End Function
    End Class

#Region "Component Form Stuff"
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' A new worker is assigned for each TSD import; because the field is WithEvents, the Handles
    ''' clauses below attach to whichever instance is current.
    ''' </summary>
    Private WithEvents tsdImportThread As BackgroundWorker


#End Region
    ' The following GUIDS must be UNIQUE for each 
    ' component and must match what is in the IDL!
    Public Const ClassId As String = "74D4F409-A5A7-4784-A4F2-31BC00C88C50"
    Public Const InterfaceId As String = "ACA3D073-4BAE-4339-B23C-7C3ADBA033BF"
    Public Const EventsId As String = "B3B939BA-95F2-4e5a-A413-94B8B30D521F"

    ''' <summary>
    ''' e.Step is how many pages to move forward, and 0 keeps the wizard on the current page; the
    ''' first Select picks the step from the current page, the second prepares the destination page.
    ''' For example, on page 1 with radCurrent checked the step is 3, so the wizard goes straight to
    ''' page 4 and skips the TSD and import pages.
    ''' </summary>
    Private Sub WizardForm1_Next(ByVal sender As Object, ByVal e As EDSL.Controls.Wizard.WizardForm.EventNextArgs) Handles WizardForm1.Next
        ' Default step before the page-specific rules override it.
        If e.CurrentPage.GetType() Is GetType(pnlStageExport) Then
            e.Step = 0
        Else
            e.Step = 1
        End If

        Select Case WizardForm1.PageIndex

            ' Page 1 picks the route: new project goes to page 2 (TSD list), import goes to page 3
            ' (file picker), current document goes to page 4 after the model is built.
            Case 1
                ' Select Case True runs only the first case whose radio button is checked.
                Select Case True
                    Case radNew.Checked
                        tpdxGlobals.ExistingFile = False
                        e.Step = 1
                    Case radOld.Checked
                        tpdxGlobals.ExistingFile = False
                        e.Step = 2
                    Case radCurrent.Checked
                        e.Step = 3
                        tpdxGlobals.ExistingFile = True

                        ' Replaces TheProject with a model built from the active document before
                        ' any later page is initialised from it.
                        DoTPDImport()
                End Select

            Case 2
                ' The TSD page can't be left until at least one file has been imported into the
                ' list.
                If lvwTSD.Items.Count = 0 Then
                    e.Step = 0
                Else
                    e.Step = 2
                End If

            Case 3
                ' txtImport is emptied when a conversion fails, so a failed import also keeps the
                ' wizard here.
                If txtImport.Text = "" Then
                    e.Step = 0
                Else
                    e.Step = 1
                End If

            ' If every system is a base group, page 5 is skipped (step 2, landing on page 6); one
            ' system of another type gives a normal step of 1.
            Case 4
                Dim OnlyBaseGroups As Boolean = True
                For Each aSys As HVACSystem In TheProject.Systems
                    If aSys.Type <> SystemType.BaseGroup Then
                        OnlyBaseGroups = False
                        Exit For
                    End If
                Next
                If OnlyBaseGroups Then e.Step = 2 Else e.Step = 1

            ' Pages 0 and 13 keep the step set at the top, with no panel validation.
            Case 0, 13

            Case Else

                ' Every other page hosts a pnlBase as its first control; a failed ValidatePage
                ' keeps the wizard in place and returns before the project is saved.
                If Not CType(CType(e.CurrentPage, Control).Controls(0), pnlBase).ValidatePage Then
                    e.Step = 0
                    Return
                End If
        End Select

        ' Dispatches on the destination page index, the current index plus the chosen step.
        Select Case WizardForm1.PageIndex + e.Step
            ' Arriving on page 1 rebuilds the plantroom list: a create-new entry with no
            ' plantroom, then one entry per plantroom, read through the 1-based indexes of the
            ' document's collection.
            Case 1
                cmbPlantroom.Items.Clear()
                cmbPlantroom.Items.Add(New PlantComboItem("<Create New Plantroom>", Nothing))
                For i As Integer = 1 To CType(activeDoc, TPD.ITPD).EnergyCentre.GetPlantRoomCount()
                    Dim newPlant As TPD.PlantRoom = CType(activeDoc, TPD.ITPD).EnergyCentre.GetPlantRoom(i)
                    cmbPlantroom.Items.Add(New PlantComboItem(newPlant.Name, newPlant))
                Next
                cmbPlantroom.SelectedIndex = 0

                ' The modify-existing route is offered only when the active document already holds
                ' TSD data.
                If CType(activeDoc, TPD.ITPD).EnergyCentre.GetTSDDataCount() > 0 Then
                    radCurrent.Enabled = True
                Else
                    radCurrent.Enabled = False
                End If


            Case 2
                lblImport.Visible = False
                progImport.Visible = False

                ' Arriving on the TSD page opens the file picker at once, as if the add button had
                ' been pressed.
                btnAddTSD_Click(Nothing, Nothing)

            Case 3
                ' The success label stays visible only if a file was already imported on an
                ' earlier visit.
                If txtImport.Text = "" Then
                    lblImportDone.Visible = False
                End If
                ' Arriving on the import page opens the project file picker at once.
                btnImport_Click(Nothing, Nothing)
            Case 0
            Case 13
            Case Else
                ' Every other destination page is a pnlBase panel that loads its state from the
                ' current model.
                Dim basePanel As pnlBase = CType(WizardForm1.Pages(WizardForm1.PageIndex + e.Step).Controls(0), pnlBase)
                basePanel.Initialise(TheProject)
                TasAssert(Not TheProject Is Nothing)
        End Select


        ' Runs after every Next that passes validation, including steps of 0, once a project
        ' exists.
        If Not TheProject Is Nothing Then
            SaveProject(TheProject, TheProject.Path)
        End If
    End Sub

    ''' <summary>
    ''' Resets shared state, localises every caption from resources and then shows the wizard
    ''' modally; ShowDialog blocks until the form closes.
    ''' </summary>
    Public Sub Launch()

        ' Set before any resource lookup so that RM returns strings in the configured language.
        Thread.CurrentThread.CurrentUICulture = CultureInfo.GetCultureInfo(OurLanguage)
        ' Releases any COM object held in Converter before the reference is dropped.
        EDSL.Controls.FileAccess.ClearCOMObject(Converter)
        Converter = Nothing

        TheProject = Nothing
        ExistingPlantroom = Nothing

        ' Selects the Systems client before the pages are shown; GetWizardPages makes the same
        ' call with a caller-chosen type.
        SetLaunchClient(LaunchClientType.Systems)

        ' FmtStr builds the dialog filter from a resource format and the extension pattern.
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

        ' Both extensions are offered; btnImport_Click converts the older .tpdx files before
        ' opening them.
        dlgTPDx.Filter = FmtStr("FMT_TPDXFilter", "(*.tpdx2013)|*.tpdx2013", "(*.tpdx)|*.tpdx")
        dlgTplp.Filter = FmtStr("FMT_TPLPFilter", "(*.tplp2013)|*.tplp2013")

        Me.Text = RM.GetString("LBL_TasSystemsProjectWizard")
        radCurrent.Text = RM.GetString("LBL_AddNewPlantRoomToExisting")

        ' The plantroom picker starts hidden; radCurrent_CheckedChanged changes only whether it is
        ' enabled.
        lblPlantroom.Visible = False
        cmbPlantroom.Visible = False
        Me.ShowDialog()
    End Sub
    ''' <summary>
    ''' The model the wizard edits; it is Nothing until InitModel, a TSD import, a project import or
    ''' DoTPDImport supplies one.
    ''' </summary>
    Private TheProject As Model
    Public Sub InitModel(ByVal myModel As Model)
        TheProject = myModel
    End Sub

    ''' <summary>
    ''' Raises a NullReferenceException if no project has been set yet.
    ''' </summary>
    Public Function GetTPDPath() As String
        Return TheProject.TPDFilePath
    End Function

    ''' <summary>
    ''' Sets the launch client before returning the live page collection, so the caller sees pages
    ''' for that client type.
    ''' </summary>
    Public Function GetWizardPages(ByVal type As tpdxEnums.LaunchClientType) As EDSL.Controls.Wizard.WizardForm.WizardPagesCollection
        SetLaunchClient(type)
        Return WizardForm1.Pages
    End Function

    ''' <summary>
    ''' Back mirrors the skips made by Next: e.Step is how many pages to go back. The button set
    ''' depends on whether the first page is showing.
    ''' </summary>
    Private Sub WizardForm1_Back(ByVal sender As Object, ByVal e As EDSL.Controls.Wizard.WizardForm.EventNextArgs) Handles WizardForm1.Back
        If WizardForm1.PageIndex = 0 Then
            WizardForm1.WizardButtons = CType(2, EDSL.Controls.Wizard.WizardForm.TWizardsButtons)
        Else
            WizardForm1.WizardButtons = CType(51, EDSL.Controls.Wizard.WizardForm.TWizardsButtons)
        End If

        Select Case WizardForm1.PageIndex
            ' From page 2 one step returns to page 1, and from page 3 two steps also return to
            ' page 1, past the TSD page that the import route skipped.
            Case 2
                e.Step = 1
            Case 3
                e.Step = 2
            ' Once the model has been built on page 4, going back is refused with a message.
            Case 4
                e.Step = 0
                MsgBox(RM.GetString("STR_ModelAlreadyInitialised"))
            ' The same base-group test as in Next: if page 5 was skipped on the way forward, two
            ' steps return to page 4.
            Case 6
                Dim OnlyBaseGroups As Boolean = True
                For Each aSys As HVACSystem In TheProject.Systems
                    If aSys.Type <> SystemType.BaseGroup Then
                        OnlyBaseGroups = False
                        Exit For
                    End If
                Next
                If OnlyBaseGroups Then e.Step = 2 Else e.Step = 1

        End Select
        Dim basePanel As pnlBase
        ' Pages 0 to 3 and 13 have no pnlBase panel to initialise.
        Select Case WizardForm1.PageIndex - e.Step

            Case 0, 1, 2, 3, 13
            Case Else
                basePanel = CType(WizardForm1.Pages(WizardForm1.PageIndex - e.Step).Controls(0), pnlBase)
                basePanel.Initialise(TheProject)
        End Select
    End Sub

    ''' <summary>
    ''' Order matters here: references are released and the project saved before it is closed and
    ''' the form shut.
    ''' </summary>
    Public Sub SetLastPage()
        TheProject.ReleaseAll()
        SaveProject(TheProject, TheProject.Path)
        CloseProject(TheProject)
        GC.Collect()
        Me.Close()
    End Sub

#Region "Helper Functions"
    ''' <summary>
    ''' Adds one TSD results file: the first file creates the project beside it, and a repeat path
    ''' is rejected. The import then runs on a background worker while the wizard is locked.
    ''' </summary>
    Private Sub btnAddTSD_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddTSD.Click
        If dlgOpen.ShowDialog() = System.Windows.Forms.DialogResult.OK Then

            Dim opath As String = dlgOpen.FileName
            ' ProjectDirectory is set on the Model type itself, not on TheProject, and follows the
            ' folder of the last picked TSD.
            Model.ProjectDirectory = Path.GetDirectoryName(opath)

            If TheProject Is Nothing Then
                'not yet have a project. call the template setup...
                Dim BaseFileName As String = ""
                Dim Suffix As Integer = 0
                ' Finds a free project name next to the TSD. For C:\a\res.tsd it tries
                ' C:\a\res.tpdx2013, then C:\a\res(1).tpdx2013, then C:\a\res(2).tpdx2013, until
                ' no file exists.
                While File.Exists(Path.ChangeExtension(opath, Nothing) & BaseFileName & ".tpdx2013")
                    Suffix += 1
                    BaseFileName = "(" & (Suffix).ToString & ")"
                End While
                Dim Filename As String = Path.ChangeExtension(opath, Nothing) & BaseFileName & ".tpdx2013"
                NewProject(TheProject, Filename)
            Else
                ' Duplicates are found by exact path string in the project's TSD list.
                If TheProject.TSDs.Contains(opath) Then
                    MsgBox(RM.GetString("STR_ProjectAlreadyContainsThisFile"), , RM.GetString("LBL_Error"))
                    Return
                End If
            End If
            ' The bar runs from 0 to 7; DoWork reports steps 1 and 2 itself, and -1 is a
            ' completion signal that is never shown on the bar.
            progImport.Maximum = 7
            progImport.Value = 0
            lblImport.Text = ""

            progImport.Visible = True
            lblImport.Visible = True
            ' A fresh worker per import; assigning it to the WithEvents field connects DoWork,
            ' ProgressChanged and RunWorkerCompleted.
            tsdImportThread = New BackgroundWorker()
            tsdImportThread.WorkerReportsProgress = True

            ' Navigation and the add button stay locked until RunWorkerCompleted unlocks them, so
            ' no second import or page change can start mid-import.
            WizardForm1.LockControls()
            btnAddTSD.Enabled = False

            ' The TSD path reaches DoWork as e.Argument.
            tsdImportThread.RunWorkerAsync(opath)

        End If

    End Sub
#End Region
    ''' <summary>
    ''' Stores the TPD document and its path used by the page 1 plantroom list, DoTPDImport and the
    ''' path fix-ups in btnImport_Click.
    ''' </summary>
    Public Sub SetPointer(ByVal doc As TPD.TPDDoc, ByVal path As String)
        activeDoc = Nothing
        activeDoc = doc
        activePath = path
    End Sub

    ''' <summary>
    ''' Builds a new Model from the active TPD document. It reads zones, zone groups and surfaces
    ''' from each TSD data entry and its TBD file, then keeps only the zones served by the selected
    ''' plantroom. It then creates one system per serving TPD system and mirrors that plantroom's
    ''' circuits, design conditions and the fuel sources. The result replaces TheProject.
    ''' </summary>
    Private Sub DoTPDImport()
        ' The create-new entry gives Nothing here; no plantroom then matches it below, so every
        ' zone attached to a system in any plantroom is removed, and the group import block is
        ' skipped.
        ExistingPlantroom = CType(cmbPlantroom.SelectedItem, PlantComboItem).plantroom
        Dim NewModel As New Model
        Dim ZoneDict As New Dictionary(Of String, Zone)


        'Add the zones, and their Zone Groups
        Dim TSDCount As Integer = CType(activeDoc, TPD.ITPD).EnergyCentre.GetTSDDataCount()
        ' TPD collections are 1-based, so loops run from 1 to the count.
        For i As Integer = 1 To TSDCount
            Dim TSDData As TPD.TSDData = CType(activeDoc, TPD.ITPD).EnergyCentre.GetTSDData(i)

            ' Each TSD entry's building file is opened read-only to supply zone group membership
            ' and temperature limits.
            Dim TBDdoc As TBD.TBDDocument = New TBD.TBDDocument
            TBDdoc.openReadOnly((TSDData.TBDPath))

            Dim TBD_Zones As New Dictionary(Of String, TBD.zone)

            Dim j As Integer = 0
            ' TBD zones are 0-based and are read until GetZone returns Nothing; they are keyed by
            ' GUID, so a repeated GUID makes Add throw.
            While Not TBDdoc.Building.GetZone(j) Is Nothing
                Dim TBDZone As TBD.zone = TBDdoc.Building.GetZone(j)
                TBD_Zones.Add(TBDZone.GUID, TBDZone)
                j += 1
            End While

            'Add the zones, and their Zone Groups

            Dim ZoneCount As Integer = TSDData.GetZoneLoadCount()
            For k As Integer = 1 To ZoneCount
                Dim TPDZone As TPD.ZoneLoad = TSDData.GetZoneLoad(k)

                ' Item throws KeyNotFoundException when a TSD zone GUID has no match in the TBD
                ' file.
                Dim TBDZone As TBD.zone = TBD_Zones.Item(TPDZone.GUID)
                Dim newZone As New Zone(NewModel, TPDZone.Name, TPDZone.Volume, TPDZone.FloorArea)
                newZone.GUID = TPDZone.GUID
                ' Limits come from the TBD zone only when it has an IC at index 0; otherwise the
                ' defaults 150 and -50 apply.
                If Not TBDZone.GetIC(0) Is Nothing Then
                    newZone.UpperLimit = TBDZone.GetUpperLimitForDeltaT()
                    newZone.LowerLimit = TBDZone.GetLowerLimitForDeltaT
                Else
                    newZone.UpperLimit = 150
                    newZone.LowerLimit = -50
                End If
                NewModel.Zones.Add(newZone)
                ' The dictionary keeps the first zone seen for each GUID; a later zone with the
                ' same GUID is still added to the model but can't be found through ZoneDict.
                If Not ZoneDict.ContainsKey(newZone.GUID) Then
                    ZoneDict.Add(newZone.GUID, newZone)
                End If

                newZone.ZoneGroups.Clear()

                Dim z As Integer = 0
                ' Zone groups are 0-based up to GetZoneGroupCount. Groups are shared by name, so
                ' two zones in TBD group "North" end up referencing one ZoneGroup; Nothing entries
                ' are skipped.
                Dim TBDZoneGroup As TBD.ZoneGroup = TBDZone.GetZoneGroup(z)
                While z < TBDZone.GetZoneGroupCount()
                    If TBDZoneGroup IsNot Nothing Then
                        Dim ZoneGroup As ZoneGroup = NewModel.ZoneGroupByName(TBDZoneGroup.name)
                        If ZoneGroup Is Nothing Then
                            ZoneGroup = New ZoneGroup(NewModel)
                            ZoneGroup.Name = TBDZoneGroup.name
                            NewModel.ZoneGroups.Add(ZoneGroup)
                        End If
                        If Not newZone.ZoneGroups.Contains(ZoneGroup) Then
                            newZone.ZoneGroups.Add(ZoneGroup)
                        End If
                    End If
                    z += 1
                    TBDZoneGroup = TBDZone.GetZoneGroup(z)
                End While
                Dim SurfaceCount As Integer = TPDZone.GetSurfaceCount()
                z = 1
                While z <= SurfaceCount
                    Dim TPDSurface As TPD.SurfaceLoad = TPDZone.GetSurface(z)
                    ' A surface is kept only when OutputSpec is odd and Marked is 0; for example,
                    ' OutputSpec 3 with Marked 0 is kept, while OutputSpec 2 is skipped.
                    If TPDSurface.OutputSpec Mod 2 = 1 AndAlso TPDSurface.Marked = 0 Then
                        Dim newSurface As New Surface(NewModel, newZone, True, True, True, TPDSurface.SurfaceNumber, TPDSurface.Area)
                        newSurface.BEName = TPDSurface.BEName
                        NewModel.Surfaces.Add(newSurface)
                    End If
                    z += 1
                End While

            Next
            ' Releases the TBD COM document once its zones have been read, before the next TSD
            ' entry opens another.
            EDSL.Controls.FileAccess.ClearCOMObject(TBDdoc)
            TBDdoc = Nothing
        Next


        ' Collects the zone components served by systems in the selected plantroom; zones served
        ' from other plantrooms are removed from the model instead.
        Dim ExpZones As New Collection(Of TPD.SystemZone)
        'Find out which zones exist in the tpd file, which exist in this project, and are in the selected plantroom?

        For i As Integer = 1 To CType(activeDoc, TPD.ITPD).EnergyCentre.GetPlantRoomCount()
            Dim Plantroom As TPD.PlantRoom = CType(activeDoc, TPD.ITPD).EnergyCentre.GetPlantRoom(i)

            '1. Loop through systems. If in the selected plantroom, add all zones. else remove all zones from new project
            For j As Integer = 1 To Plantroom.GetSystemCount
                Dim tpdSystem As TPD.System = Plantroom.GetSystem(j)

                For k As Integer = 1 To tpdSystem.GetComponentCount
                    Dim tpdComponent As TPD.SystemComponent = tpdSystem.GetComponent(k)

                    'Zone Load is what we need here...
                    Try
                        Dim tpdZone As TPD.SystemZone = CType(tpdComponent, TPD.SystemZone)
                        If ExistingPlantroom Is Plantroom Then
                            ExpZones.Add(tpdZone)
                        Else
                            ' Once a zone is removed its GUID leaves ZoneDict, so a second
                            ' encounter makes Item throw, and the Catch ignores it.
                            Dim zoneload As TPD.ZoneLoad = CType(tpdZone, TPD.SystemZone).GetZoneLoad(1)
                            Dim ProjectZone As Zone = ZoneDict.Item(zoneload.GUID)
                            NewModel.Zones.Remove(ProjectZone)
                            ZoneDict.Remove(zoneload.GUID)

                        End If
                    Catch ex As Exception

                    End Try
                    Try
                        Dim tpdSysGroup As TPD.ComponentGroup = tpdComponent
                        ' Nested groups are flattened by GetZoneComponents and each zone inside is
                        ' handled like a direct zone component.
                        Dim zoneComponents As Collection(Of TPD.SystemZone) = GetZoneComponents(tpdSysGroup)
                        While zoneComponents.Count > 0
                            Dim tpdZone As TPD.SystemZone = zoneComponents.First
                            zoneComponents.Remove(tpdZone)

                            If ExistingPlantroom Is Plantroom Then
                                ExpZones.Add(tpdZone)

                            Else
                                Dim zoneload As TPD.ZoneLoad = tpdZone.GetZoneLoad(1)

                                Dim ProjectZone As Zone = ZoneDict.Item(zoneload.GUID)
                                NewModel.Zones.Remove(ProjectZone)
                                ZoneDict.Remove(zoneload.GUID)
                            End If
                        End While
                    Catch ex As Exception

                    End Try
                Next
            Next


        Next
        'add the systems, and add the zones with their system
        Dim systemDict As New Dictionary(Of TPD.System, HVACSystem)
        ' Gives each kept zone a zone group and system named after its TPD system. For two zones
        ' in system "AHU1", the first creates the group and its HVACSystem, and the second finds
        ' the group by name and reuses zGrp.System.
        For Each tpdZone As TPD.SystemZone In ExpZones
            ' A system zone's first zone load gives the GUID that links it to the project zone.
            Dim zoneload As TPD.ZoneLoad = tpdZone.GetZoneLoad(1)
            'add the zone
            Dim ProjectZone As Zone = ZoneDict.Item(zoneload.GUID)

            Dim tpdSystem As TPD.System = tpdZone.GetSystem
            ' Drops the TBD-derived groups so the zone belongs only to its system's group.
            ProjectZone.ZoneGroups.Clear()

            Dim zGrp As ZoneGroup = NewModel.ZoneGroupByName(tpdSystem.Name)
            Dim newSystem As HVACSystem = Nothing
            If zGrp Is Nothing Then
                'add the zone group, the system and the zone!
                zGrp = New ZoneGroup(NewModel, tpdSystem.Name, True, tpdSystem.GUID)
                NewModel.ZoneGroups.Add(zGrp)
            End If
            If zGrp.System Is Nothing Then
                newSystem = New HVACSystem(NewModel)
                newSystem.Name = tpdSystem.Name
                zGrp.System = newSystem
                NewModel.Systems.Add(newSystem)
                ' systemDict is filled only when a system is created here; components whose TPD
                ' system is not a key make the later lookups throw, and those components are
                ' skipped.
                systemDict.Add(tpdSystem, newSystem)
            Else
                newSystem = zGrp.System

            End If

            ProjectZone.System = newSystem
            newSystem.AddZone(ProjectZone)

            ProjectZone.ZoneGroups.Add(zGrp)
            ' TPDObject keeps the link from the project zone back to its TPD component.
            ProjectZone.TPDObject = tpdZone
        Next

        'Add in plantroom data
        Dim CircDict As New Dictionary(Of TPD.DesignConditionLoad, DesignCondition)

        Dim NullMultiDC As DesignCondition = Nothing
        Dim UsedNullMultiDC As Boolean = False
        If CType(activeDoc, TPD.ITPD).EnergyCentre.GetDesignConditionCount > 1 Then
            NullMultiDC = New DesignCondition(DesignConditionType.Imported, RM.GetString("LBL_ExistingItemsToBeIgnored"))
            NullMultiDC.Description = RM.GetString("STR_ItemsAppliedToThisDesignConditionAfterExporting")
            NullMultiDC.AlreadyExported = True
            NullMultiDC.IsMulti = True
        End If
        ' Each document design condition is mirrored into the model, and CircDict maps the TPD
        ' object to its copy for the component lookups below.
        For n As Integer = 1 To CType(activeDoc, TPD.ITPD).EnergyCentre.GetDesignConditionCount
            Dim DC As TPD.DesignConditionLoad = CType(activeDoc, TPD.ITPD).EnergyCentre.GetDesignCondition(n)
            Dim newDC As New DesignCondition(DesignConditionType.Imported, DC.Name, DC.StartHour, DC.EndHour)
            newDC.TPDObject = DC
            newDC.AlreadyExported = True
            NewModel.Plantroom.DesignConditions.Add(newDC)

            CircDict.Add(DC, newDC)
        Next
        ' Marks "no design condition" inside DCCollection so it can be counted; it is never added
        ' to the model.
        Dim NullDC As DesignCondition = New DesignCondition(DesignConditionType.Imported, RM.GetString("LBL_Null"))

        ' Circuits and groups are imported only from the chosen plantroom.
        If Not ExistingPlantroom Is Nothing Then
            For n As Integer = 1 To ExistingPlantroom.GetHeatingGroupCount
                Dim tpdHGroup As TPD.HeatingGroup = ExistingPlantroom.GetHeatingGroup(n)
                ' Each heating group becomes a BaseCircuit, named through the FMT_ExistingCircuit
                ' format, plus a HeatGroup bound to the TPD group.
                Dim newBaseCirc As New BaseCircuit(NewModel.Plantroom)
                newBaseCirc.Name = FmtStr("FMT_ExistingCircuit", tpdHGroup.name)

                newBaseCirc.AlreadyExported = True

                Dim newHeatGroup As New HeatGroup(newBaseCirc)
                newHeatGroup.TPDObject = tpdHGroup
                NewModel.Plantroom.Circuits.Add(newBaseCirc)
                NewModel.Plantroom.HeatGroups.Add(newHeatGroup)

                Dim DCCollection As New Collection(Of DesignCondition)
                'find all the components, and their systems.
                For CmpI As Integer = 1 To tpdHGroup.GetComponentCount()
                    'IDispatch, not yet convertible to specific Coil type
                    Try
                        ' The assignment throws unless the component is a heating coil, in which
                        ' case the radiator block below gets its turn.
                        Dim tpdHGroupCoil As TPD.HeatingCoil = tpdHGroup.GetComponent(CmpI)
                        Dim projSys As HVACSystem = systemDict(tpdHGroupCoil.GetSystem)
                        Dim newHeatCoil As New compHeatCoil(projSys)

                        newHeatCoil.TPDObject = tpdHGroupCoil

                        newHeatCoil.Name = tpdHGroupCoil.GetSystem.Name + ": " + tpdHGroupCoil.Name
                        newHeatCoil.HeatingGroup = newHeatGroup
                        ' Picks the component's condition by count: 0 gives Nothing (tallied as
                        ' NullDC), 1 gives the mapped copy, and more than 1 gives NullMultiDC.
                        ' Each distinct result is tallied once in DCCollection.
                        Select Case tpdHGroupCoil.GetDesignConditionCount
                            Case 0
                                newHeatCoil.DesignCondition = Nothing
                                If Not DCCollection.Contains(NullDC) Then
                                    DCCollection.Add(NullDC)
                                End If
                            Case 1
                                newHeatCoil.DesignCondition = CircDict(tpdHGroupCoil.GetDesignCondition(1))
                                If Not DCCollection.Contains(CircDict(tpdHGroupCoil.GetDesignCondition(1))) Then
                                    DCCollection.Add(CircDict(tpdHGroupCoil.GetDesignCondition(1)))
                                End If
                            Case Else
                                newHeatCoil.DesignCondition = NullMultiDC
                                If Not DCCollection.Contains(NullMultiDC) Then
                                    DCCollection.Add(NullMultiDC)
                                End If
                                UsedNullMultiDC = True
                        End Select
                        projSys.Components.Add(newHeatCoil)
                    Catch ex As Exception

                    End Try

                    Try
                        ' The same pattern for radiators, which become zone heating components
                        ' tied to the group.
                        Dim tpdHGroupRad As TPD.Radiator = tpdHGroup.GetComponent(CmpI)
                        Dim projSys As HVACSystem = systemDict(tpdHGroupRad.GetSystem)
                        Dim newZoneHeating As compZoneHeating = New compZoneHeating(projSys)
                        newZoneHeating.Type = RM.GetString("LBL_Radiator")
                        newZoneHeating.TPDObject = tpdHGroupRad

                        newZoneHeating.Name = tpdHGroupRad.GetSystem.Name + ": " + tpdHGroupRad.Name
                        newZoneHeating.Group = newHeatGroup
                        Select Case tpdHGroupRad.GetDesignConditionCount
                            Case 0
                                newZoneHeating.DesignCondition = Nothing
                                If Not DCCollection.Contains(NullDC) Then
                                    DCCollection.Add(NullDC)
                                End If
                            Case 1
                                newZoneHeating.DesignCondition = CircDict(tpdHGroupRad.GetDesignCondition(1))
                                If Not DCCollection.Contains(CircDict(tpdHGroupRad.GetDesignCondition(1))) Then
                                    DCCollection.Add(CircDict(tpdHGroupRad.GetDesignCondition(1)))
                                End If
                            Case Else
                                newZoneHeating.DesignCondition = NullMultiDC
                                If Not DCCollection.Contains(NullMultiDC) Then
                                    DCCollection.Add(NullMultiDC)
                                End If
                                UsedNullMultiDC = True
                        End Select
                        projSys.Components.Add(newZoneHeating)
                    Catch ex As Exception

                    End Try
                Next
                ' Select Case on True runs the first true case. For a coil on "Summer" and a
                ' radiator with none, DCCollection is {Summer, NullDC}; the count 2 sets the group
                ' to NullMultiDC. A lone NullDC gives Nothing.
                Dim Mult As Boolean = True
                Select Case Mult
                    Case DCCollection.Count > 1
                        newHeatGroup.DesignCondition = NullMultiDC
                    Case DCCollection.Contains(NullMultiDC)
                        newHeatGroup.DesignCondition = NullMultiDC
                    Case DCCollection.Count = 1
                        If DCCollection.Contains(NullDC) Then
                            newHeatGroup.DesignCondition = Nothing
                        Else
                            newHeatGroup.DesignCondition = DCCollection.First()
                        End If
                    Case DCCollection.Count = 0
                        newHeatGroup.DesignCondition = Nothing
                End Select
            Next

            ' Cooling groups follow the heating pattern, with cooling coils only.
            For n As Integer = 1 To ExistingPlantroom.GetCoolingGroupCount
                Dim tpdCGroup As TPD.CoolingGroup = ExistingPlantroom.GetCoolingGroup(n)
                Dim newBaseCirc As New BaseCircuit(NewModel.Plantroom)
                newBaseCirc.Name = FmtStr("FMT_ExistingCircuit", tpdCGroup.name)

                newBaseCirc.AlreadyExported = True

                Dim newCoolGroup As New CoolGroup(newBaseCirc)
                newCoolGroup.TPDObject = tpdCGroup
                NewModel.Plantroom.Circuits.Add(newBaseCirc)
                NewModel.Plantroom.CoolGroups.Add(newCoolGroup)

                Dim DCCollection As New Collection(Of DesignCondition)
                'find all the components, and their systems.
                For CmpI As Integer = 1 To tpdCGroup.GetComponentCount()
                    'IDispatch, not yet convertible to specific Coil type
                    Try
                        Dim tpdCGroupCoil As TPD.CoolingCoil = tpdCGroup.GetComponent(CmpI)
                        Dim projSys As HVACSystem = systemDict(tpdCGroupCoil.GetSystem)
                        Dim newCoolCoil As New compCoolCoil(projSys)

                        newCoolCoil.TPDObject = tpdCGroupCoil

                        newCoolCoil.Name = tpdCGroupCoil.GetSystem.Name + ": " + tpdCGroupCoil.Name
                        newCoolCoil.CoolGroup = newCoolGroup
                        Select Case tpdCGroupCoil.GetDesignConditionCount
                            Case 0
                                newCoolCoil.DesignCondition = Nothing
                                If Not DCCollection.Contains(NullDC) Then
                                    DCCollection.Add(NullDC)
                                End If
                            Case 1
                                newCoolCoil.DesignCondition = CircDict(tpdCGroupCoil.GetDesignCondition(1))
                                If Not DCCollection.Contains(CircDict(tpdCGroupCoil.GetDesignCondition(1))) Then
                                    DCCollection.Add(CircDict(tpdCGroupCoil.GetDesignCondition(1)))
                                End If
                            Case Else
                                newCoolCoil.DesignCondition = NullMultiDC
                                If Not DCCollection.Contains(NullMultiDC) Then
                                    DCCollection.Add(NullMultiDC)
                                End If
                                UsedNullMultiDC = True
                        End Select
                        projSys.Components.Add(newCoolCoil)
                    Catch ex As Exception

                    End Try
                Next
                Dim Mult As Boolean = True
                Select Case Mult
                    Case DCCollection.Count > 1
                        newCoolGroup.DesignCondition = NullMultiDC
                    Case DCCollection.Contains(NullMultiDC)
                        newCoolGroup.DesignCondition = NullMultiDC
                    Case DCCollection.Count = 1
                        If DCCollection.Contains(NullDC) Then
                            newCoolGroup.DesignCondition = Nothing
                        Else
                            newCoolGroup.DesignCondition = DCCollection.First()
                        End If
                    Case DCCollection.Count = 0
                        newCoolGroup.DesignCondition = Nothing
                End Select
            Next

            ' Refrigerant groups are copied without components and with no design condition.
            For n As Integer = 1 To ExistingPlantroom.GetRefrigerantGroupCount
                Dim tpdRGroup As TPD.RefrigerantGroup = ExistingPlantroom.GetRefrigerantGroup(n)

                Dim newBaseCirc As New BaseCircuit(NewModel.Plantroom)
                newBaseCirc.Name = FmtStr("FMT_ExistingCircuit", tpdRGroup.name)

                newBaseCirc.AlreadyExported = True

                Dim newRefGroup As New RefGroup(newBaseCirc)
                newRefGroup.TPDObject = tpdRGroup
                NewModel.Plantroom.Circuits.Add(newBaseCirc)
                NewModel.Plantroom.RefrigerantGroups.Add(newRefGroup)

                newRefGroup.DesignCondition = Nothing
            Next

            ' DHW groups: each zone component is linked to its project zone; zones outside
            ' ZoneDict throw and are skipped.
            For n As Integer = 1 To ExistingPlantroom.GetDHWGroupCount
                Dim tpdDHWGroup As TPD.DHWGroup = ExistingPlantroom.GetDHWGroup(n)

                Dim newBaseCirc As New BaseCircuit(NewModel.Plantroom)
                newBaseCirc.Name = FmtStr("FMT_ExistingCircuit", tpdDHWGroup.name)

                newBaseCirc.AlreadyExported = True

                Dim newDHWGroup As New DHWGroup(newBaseCirc)
                newDHWGroup.TPDObject = tpdDHWGroup
                NewModel.Plantroom.Circuits.Add(newBaseCirc)
                NewModel.Plantroom.DHWGroups.Add(newDHWGroup)
                For CmpI As Integer = 1 To tpdDHWGroup.GetComponentCount()
                    Try
                        Dim tpdDHWGroupZone As TPD.SystemZone = tpdDHWGroup.GetComponent(CmpI)
                        Dim projZone As Zone = ZoneDict(tpdDHWGroupZone.GetZoneLoad(1).GUID)
                        ' This overwrites the zone's TPDObject with its DHW component.
                        projZone.TPDObject = tpdDHWGroupZone
                        projZone.DHWGroup = newDHWGroup
                    Catch ex As Exception

                    End Try
                Next



            Next

            ' Electrical groups copy only name and type and carry no components.
            For n As Integer = 1 To ExistingPlantroom.GetElectricalGroupCount
                Dim tpdEGroup As TPD.ElectricalGroup = ExistingPlantroom.GetElectricalGroup(n)
                Dim newElecGroup As New ElecGroup(NewModel.Plantroom)
                newElecGroup.Name = tpdEGroup.Name
                newElecGroup.ElectricalGroupType = tpdEGroup.ElectricalGroupType
                newElecGroup.TPDObject = tpdEGroup
                newElecGroup.AlreadyExported = True
                NewModel.Plantroom.ElectricGroups.Add(newElecGroup)

            Next

        End If

        If UsedNullMultiDC Then
            NewModel.Plantroom.DesignConditions.Add(NullMultiDC)
        End If
        ' All fuel sources of the energy centre are copied, not only those of the chosen
        ' plantroom.
        For n As Integer = 1 To CType(activeDoc, TPD.ITPD).EnergyCentre.GetFuelSourceCount
            Dim Srce As TPD.FuelSource = CType(activeDoc, TPD.ITPD).EnergyCentre.GetFuelSource(n)
            Dim newSrce As New FuelSource(Srce, True)
            newSrce.AlreadyExported = True
            NewModel.Plantroom.FuelSources.Add(newSrce)

        Next

        ' The new model replaces TheProject; the combo entries then drop their plantroom
        ' references before the list is emptied.
        TheProject = NewModel
        For Each item As PlantComboItem In cmbPlantroom.Items
            item.plantroom = Nothing
        Next

        cmbPlantroom.Items.Clear()
    End Sub

    ''' <summary>
    ''' Returns every zone component inside a group, depth-first in component order, recursing into
    ''' nested groups. Failed casts are swallowed, so a component that is neither a zone nor a group
    ''' adds nothing.
    ''' </summary>
    Private Function GetZoneComponents(ByVal group As TPD.ComponentGroup) As Collection(Of TPD.SystemZone)
        Dim ZoneList As New Collection(Of TPD.SystemZone)
        For l As Integer = 1 To group.GetComponentCount
            Dim tpdComponent As TPD.SystemComponent = group.GetComponent(l)
            'IDispatch, not yet convertible to specific Coil type
            Try
                Dim tpdZone As TPD.SystemZone = CType(tpdComponent, TPD.SystemZone)
                ZoneList.Add(tpdZone)
            Catch ex As Exception

            End Try
            Try
                Dim tpdSysGroup As TPD.ComponentGroup = tpdComponent
                Dim zoneComponents As Collection(Of TPD.SystemZone) = GetZoneComponents(tpdSysGroup)
                While zoneComponents.Count > 0
                    Dim tpdZone As TPD.SystemZone = zoneComponents.First
                    zoneComponents.Remove(tpdZone)
                    ZoneList.Add(tpdZone)
                End While
            Catch ex As Exception

            End Try
        Next

        Return ZoneList
    End Function

    ''' <summary>
    ''' Imports an existing project. An older .tpdx file is first converted in a separate AppDomain;
    ''' the project is then opened and bound to the active TPD path. Each TSD or TBD path that can't
    ''' be opened is relinked to a same-named file the user locates. Cancelling any prompt leaves
    ''' the method before the success label is shown.
    ''' </summary>
    Private Sub btnImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImport.Click
        If dlgTPDx.ShowDialog = Windows.Forms.DialogResult.OK Then
            txtImport.Text = dlgTPDx.FileName

            Try
                ' Compares the last five characters: "a.tpdx" matches, while "a.tpdx2013" ends in
                ' "x2013" and skips conversion.
                If dlgTPDx.FileName.Substring(dlgTPDx.FileName.Length - 5).ToLower = ".tpdx" Then
                    Dim ks As New MP.Karvonite.ObjectSpace("TPDx4.kvtmodel", "TPDx2013")
                    ' The library is looked for first relative to the working directory, then in
                    ' the folder of the running assembly.
                    Dim LibFilePath As String = IO.Path.GetFullPath("TPDx.dll")
                    If Not File.Exists(LibFilePath) Then
                        Dim strLocalNamespace As String = Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.CodeBase)
                        ' GetDirectoryName on the file: CodeBase URI leaves a "file:\" prefix, and
                        ' its six characters are removed to get a plain folder path.
                        If strLocalNamespace.StartsWith("file:\") Then
                            strLocalNamespace = strLocalNamespace.Substring(6, strLocalNamespace.Length - 6)
                        End If
                        LibFilePath = strLocalNamespace + "\TPDx.dll"
                        If Not File.Exists(LibFilePath) Then
                            Throw New System.IO.FileNotFoundException("TPDx.dll file not found: " + LibFilePath)
                        End If
                    End If

                    ' execute the component in a separate AppDomain
                    Dim ad As AppDomain = AppDomain.CreateDomain("TPDx2010")
                    Try
                        ' create assembly name and initialize codebase
                        Dim ayn As AssemblyName = New AssemblyName
                        ayn.CodeBase = LibFilePath

                        ' load the comp lib assembly into the domain
                        Dim tpdXObject As Object = ad.Load(ayn).CreateInstance("TPDx.frmHost")
                        tpdXObject.Export(dlgTPDx.FileName)


                        ' The converted project is opened from the picked name with "2013"
                        ' appended, such as a.tpdx becoming a.tpdx2013.
                        dlgTPDx.FileName += "2013"
                    Finally
                        ' Unloading the domain releases the loaded library once the conversion is
                        ' done or has failed.
                        AppDomain.Unload(ad)
                    End Try

                End If
            Catch ex As Exception
                ' A failed conversion is reported and the project is not opened.
                MsgBox(String.Format("Error Evolving TPDx file: {0}", ex.Message))
                txtImport.Text = ""
                Return
            End Try

            OpenProject(TheProject, dlgTPDx.FileName)
            txtImport.Text = dlgTPDx.FileName
            Dim dlg As New OpenFileDialog
            ' The relink dialog starts in the folder of the opened project, cut at its last
            ' backslash.
            dlg.InitialDirectory = TheProject.Path.Substring(0, TheProject.Path.LastIndexOf("\"))
            dlg.CheckFileExists = True
            dlg.Multiselect = False

            ' The imported project is always bound to the document given to SetPointer.
            TheProject.TPDFilePath = activePath


            ' For each TSD path that can't be opened the user must locate a file with the same
            ' name, compared without case. C:\a\r.tsd accepts D:\b\R.TSD, but D:\b\s.tsd shows a
            ' message and the dialog reopens.
            For i As Integer = 0 To TheProject.TSDs.Count - 1
                Dim OldPath As String = TheProject.TSDs(i)
                If Not EDSL.Controls.FileAccess.TryOpenFile(OldPath) Then
                    If MsgBox(FmtStr("FMT_TSDFilePathCannotBeAccessedLocateFile", vbCrLf, OldPath), MsgBoxStyle.OkCancel) <> MsgBoxResult.Ok Then
                        Exit Sub
                    Else
                        dlg.Filter = FmtStr("FMT_TSDFilesFilterShort", "|*.tsd")
                        ' The substring keeps the leading backslash, so the suggestion is the
                        ' start folder followed by \r.tsd.
                        dlg.FileName = dlg.InitialDirectory & OldPath.Substring(OldPath.LastIndexOf("\"))
                        While True
                            If dlg.ShowDialog <> Windows.Forms.DialogResult.OK Then
                                Exit Sub
                            ElseIf OldPath.Substring(OldPath.LastIndexOf("\") + 1).ToLower <> dlg.FileName.Substring(dlg.FileName.LastIndexOf("\") + 1).ToLower Then
                                MsgBox(RM.GetString("LBL_FileNameDoesNotMatchPreviousFile"))
                            Else
                                TheProject.TSDs(i) = dlg.FileName

                                Dim document As TPD.TPDDoc
                                ' The active document is edited in place and left unsaved; any
                                ' other TPD file is opened, updated, saved, closed and released.
                                If activePath = TheProject.TPDFilePath Then
                                    document = activeDoc
                                Else
                                    document = New TPD.TPDDocClass()
                                    If Not document.Open(TheProject.TPDFilePath) Then
                                        MsgBox(RM.GetString("STR_TPDFileCouldNotBeOpenedTSD"), MsgBoxStyle.Critical)
                                        Return
                                    End If
                                End If

                                For l As Integer = 1 To document.EnergyCentre.GetTSDDataCount
                                    Dim TSDData As TPD.TSDData = document.EnergyCentre.GetTSDData(l)

                                    If TSDData.TSDPath = OldPath Then
                                        TSDData.TSDPath = dlg.FileName
                                    End If
                                Next

                                If activePath <> TheProject.TPDFilePath Then
                                    document.Save()
                                    document.Close()
                                    EDSL.Controls.FileAccess.ClearCOMObject(document)
                                End If

                                ' The project is saved after each file relinked, so earlier fixes
                                ' survive a later cancel.
                                SaveProject(TheProject, TheProject.Path)
                                Exit While
                            End If
                        End While
                    End If
                End If
            Next

            ' TBD paths are relinked the same way. The new path is also written into the
            ' buildingPath of every project TSD that pointed at the old one, and into the matching
            ' TSD data of the TPD document.
            For i As Integer = 0 To TheProject.TBDFilePaths.Count - 1

                Dim OldPath As String = TheProject.TBDFilePaths(i)
                If Not EDSL.Controls.FileAccess.TryOpenFile(OldPath) Then
                    If MsgBox(FmtStr("FMT_TBDFilePathCannotBeAccessedLocateFile", vbCrLf, OldPath), MsgBoxStyle.OkCancel) <> MsgBoxResult.Ok Then
                        Exit Sub
                    Else
                        dlg.Filter = FmtStr("FMT_TBDFileFilterShort", "|*.tbd")
                        dlg.FileName = dlg.InitialDirectory & OldPath.Substring(OldPath.LastIndexOf("\"))
                        While True
                            If dlg.ShowDialog <> Windows.Forms.DialogResult.OK Then
                                Exit Sub
                            ElseIf OldPath.Substring(OldPath.LastIndexOf("\") + 1).ToLower <> dlg.FileName.Substring(dlg.FileName.LastIndexOf("\") + 1).ToLower Then
                                MsgBox(RM.GetString("LBL_FileNameDoesNotMatchPreviousFile"))
                            Else
                                TheProject.TBDFilePaths(i) = dlg.FileName

                                For Each filepath As String In TheProject.TSDs
                                    Dim tsd As New TSD.TSDDocument
                                    ' A TSD that can't be opened is reported and skipped while the
                                    ' rest are updated.
                                    If tsd.open(filepath) = True Then
                                        If tsd.SimulationData.buildingPath = OldPath Then
                                            tsd.SimulationData.buildingPath = dlg.FileName
                                            tsd.save()
                                        End If

                                        tsd.close()
                                    Else
                                        MsgBox(RM.GetString("STR_TSDFileCouldNotBeOpenedTBD"), MsgBoxStyle.Critical)
                                    End If
                                    EDSL.Controls.FileAccess.ClearCOMObject(tsd)
                                Next

                                Dim doc As TPD.TPDDoc
                                If activePath = TheProject.TPDFilePath Then
                                    doc = activeDoc
                                Else
                                    doc = New TPD.TPDDoc
                                    If Not doc.Open(TheProject.TPDFilePath) Then
                                        MsgBox(RM.GetString("STR_TPDFileCouldNotBeOpenedTBD"), MsgBoxStyle.Critical)
                                        Return
                                    End If
                                End If

                                For l As Integer = 1 To doc.EnergyCentre.GetTSDDataCount
                                    Dim TSDData As TPD.TSDData = doc.EnergyCentre.GetTSDData(l)
                                    If TSDData.TBDPath = OldPath Then
                                        TSDData.TBDPath = dlg.FileName
                                    End If
                                Next

                                If activePath <> TheProject.TPDFilePath Then
                                    doc.Save()
                                    doc.Close()
                                    EDSL.Controls.FileAccess.ClearCOMObject(doc)
                                End If

                                SaveProject(TheProject, TheProject.Path)
                                Exit While
                            End If
                        End While
                    End If
                End If
            Next
            ' Reached only when every relink prompt was answered, or none was needed.
            lblImportDone.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Empties the shared custom fuel source list and clears CustomPopulated, the flag tied to it.
    ''' </summary>
    Public Sub ClearCustomSources()
        tpdxGlobals.CustomFuelSources.Clear()
        CustomPopulated = False
    End Sub

    Public Sub AddCustomSource(ByVal src As TPD.FuelSource)
        tpdxGlobals.CustomFuelSources.Add(src)
    End Sub

    ''' <summary>
    ''' Closes the project however the form closes, including through SetLastPage.
    ''' </summary>
    Private Sub frmHost_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        CloseProject(TheProject)
    End Sub

    Private Sub tsdImportThread_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles tsdImportThread.DoWork

        'If we are multithreading then we need to set the current UI culture here:

        Thread.CurrentThread.CurrentUICulture = CultureInfo.GetCultureInfo(OurLanguage)


        ' Runs on the worker thread: opens the TSD read-only, reads its building path and hands
        ' the import to ImportTSD with this worker for progress.
        Dim tsdPath As String = e.Argument
        tsdImportThread.ReportProgress(1, FmtStr("FMT_TBDOpeningPathDotDotDot", tsdPath))

        Dim tbdLink As New TSD.TSDDocument

        ' If the TSD can't be opened, e.Result stays Nothing, CType gives False in
        ' RunWorkerCompleted, and the failure message appears.
        If tbdLink.openReadOnly(tsdPath) Then
            Dim tbdPath As String = tbdLink.SimulationData.buildingPath

            tsdImportThread.ReportProgress(2, RM.GetString("LBL_StartingImport"))
            If ImportTSD(TheProject, tbdLink, tsdImportThread) Then
                Dim userState As New Collection(Of String)
                userState.Add(tsdPath)
                userState.Add(tbdPath)
                ' -1 is a signal, not a percentage: it carries the TSD and TBD paths to
                ' ProgressChanged, which runs on the UI thread and so may touch the list view.
                tsdImportThread.ReportProgress(-1, userState)
                e.Result = True
            Else
                e.Result = False
            End If
        End If

    End Sub

    Private Sub tsdImportThread_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles tsdImportThread.ProgressChanged

        ' The completion signal records the TSD in the project and lists it; every other report
        ' updates the bar and its label.
        If e.ProgressPercentage = -1 Then
            Dim paths As Collection(Of String) = e.UserState
            TheProject.TSDs.Add(paths(0))
            Dim tsd As String = paths(0)
            Dim tbd As String = paths(1)
            ' Keeps only the file name, splitting on both separators, so "C:\a/b\r.tsd" becomes
            ' "r.tsd".
            tsd = tsd.Split("/"c).Last.Split("\"c).Last
            tbd = tbd.Split("/"c).Last.Split("\"c).Last
            Dim newlvi As New ListViewItem(tsd)
            newlvi.SubItems.Add(tbd)
            lvwTSD.Items.Add(newlvi)

        Else
            ' A value outside the 0 to 7 range set in btnAddTSD_Click makes the ProgressBar throw
            ' ArgumentOutOfRangeException.
            progImport.Value = e.ProgressPercentage
            lblImport.Text = e.UserState
        End If

    End Sub

    Private Sub tsdImportThread_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles tsdImportThread.RunWorkerCompleted

        ' Controls are unlocked whatever the outcome; on failure the progress bar and label stay
        ' visible beside the error message.
        WizardForm1.UnlockControls()
        btnAddTSD.Enabled = True
        If e.Error Is Nothing AndAlso CType(e.Result, Boolean) Then
            progImport.Visible = False
            lblImport.Visible = False
        Else
            MsgBox(RM.GetString("STR_ImportFailed") & vbCrLf & RM.GetString("STR_FixIssuesTSDAndRestart"))
        End If

    End Sub

    ''' <summary>
    ''' The plantroom picker is usable only while the existing-plantroom route is checked.
    ''' </summary>
    Private Sub radCurrent_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radCurrent.CheckedChanged
        If radCurrent.Checked Then
            lblPlantroom.Enabled = True
            cmbPlantroom.Enabled = True
        Else
            lblPlantroom.Enabled = False
            cmbPlantroom.Enabled = False
        End If

    End Sub
End Class

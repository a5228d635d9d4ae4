' Backs the steps of a building-regulations wizard form. One part reconciles HVAC monitoring flags
' between the systems of the active TPDx model and the plantroom circuits those systems feed.
' Another part prepares each wizard page's controls as the page is shown and then sets the wizard
' buttons. A further part manages the list of HVAC setups (TPDx models): exactly one setup is the
' building's TPDxSource, and switching it always goes through frmMain.SetTPDxModel, with lblName
' and the starred node kept in step. The Back handler settles unapplied lighting or infiltration
' edits. The menu handlers forward one building element type each to UpdateBEType.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports EDSL.Controls
Imports EDSL.Controls.Tree
Imports UKBRData

Partial Public Class frmTBDWizard
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reconciles the monitoring flag for one service, chosen by page: 1 walks heat coils and zone
    ''' heating, 2 walks cool coils, and 3 or above walks each member zone's DHW group. It works in
    ''' three stages. First it sorts circuits by whether their feeding systems are monitored. Then
    ''' it lets the user resolve circuits claimed both ways. Finally it re-collects and writes
    ''' BRUKL_HVACMonitoring onto the circuits. It returns False only when the user cancels. A page
    ''' below 1 walks the components, but no Case matches, so nothing is collected or changed.
    ''' </summary>
    Public Function HVACMonitoringCheck(page As Integer) As Boolean
        ' Only the active setup is examined; other entries in TPDxSetups are left untouched.
        Dim TPDxModel As TPDx.Model = frmMain.myProject.Building.TPDxSource

        'Build list of circuits containing systems with and without HVAC monitoring enabled
        Dim AllHMc As New Collection(Of TPDx.BaseCircuit)
        ' A circuit found in both AllHMc and AllnoHMc is fed by monitored and unmonitored systems
        ' at once, which is the conflict this method resolves. Contains checks before each Add
        ' keep every circuit at most once per collection.
        Dim AllnoHMc As New Collection(Of TPDx.BaseCircuit)

        For Each hv As TPDx.HVACSystem In TPDxModel.Systems
            ' The monitoring flag belongs to the whole system. Every qualifying component under
            ' every member of this system is filed under the same value.
            Dim hm = CType(hv.RegsObject, TPDx.BRUKL_System).HVACMonitoring
            For Each subsys As TPDx.HVACSystemMember In hv.Members

                ' Pages 1 and 2 look inside each member's components. The DHW branch instead looks
                ' at the member's zone, so it adds at most one circuit per member.
                If page < 3 Then
                    For Each bc As TPDx.compBase In subsys.Components

                        Select Case page
                            Case 1
                                If bc.ComponentType = TPDx.tpdxEnums.ComponentType.HeatCoil Then
                                    ' The ComponentType test selects heat coils, and the object is
                                    ' then treated as compHeatCoil so its HeatingGroup can be
                                    ' read.
                                    Dim hc As TPDx.compHeatCoil = bc
                                    'If HVAC monitoring is enabled for the current system and the heatCoilGroup for this HVAC object hasn't already been added to the allHeatingHMCircuits collection, then add it
                                    If Not hc.HeatingGroup Is Nothing Then
                                        If Not hc.HeatingGroup.Circuit Is Nothing Then
                                            Dim c As TPDx.BaseCircuit = hc.HeatingGroup.Circuit
                                            ' Sub-circuits are counted under their parent. Only
                                            ' one level is climbed, so a sub-circuit of main
                                            ' circuit A is recorded as A. If A itself had a
                                            ' parent, that parent would not be used.
                                            If Not c.Parent Is Nothing Then c = c.Parent
                                            If hm Then
                                                If Not AllHMc.Contains(c) Then AllHMc.Add(c)

                                                'If HVAC monitoring is disabled for the current system and the heatCoilGroup for this HVAC object hasn't already been added to the allHeatingNoHMCircuits collection, then add it
                                            Else
                                                If Not AllnoHMc.Contains(c) Then AllnoHMc.Add(c)
                                            End If
                                        End If
                                    End If
                                ElseIf TypeOf bc Is TPDx.compZoneHeating Then
                                    Dim zh As TPDx.compZoneHeating = bc
                                    'Can assume heating so don't check
                                    If Not zh.Group Is Nothing AndAlso Not zh.Group.Circuit Is Nothing Then
                                        Dim c As TPDx.BaseCircuit = zh.Group.Circuit
                                        If Not c.Parent Is Nothing Then c = c.Parent
                                        If hm Then
                                            If Not AllHMc.Contains(c) Then AllHMc.Add(c)

                                            'If HVAC monitoring is disabled for the current system and the heatCoilGroup for this HVAC object hasn't already been added to the allHeatingNoHMCircuits collection, then add it
                                        Else
                                            If Not AllnoHMc.Contains(c) Then AllnoHMc.Add(c)
                                        End If
                                    End If
                                End If

                            ' Only cooling coils count on page 2. The cool group's circuit is
                            ' collapsed to its parent in the same way as for heating.
                            Case 2
                                If bc.ComponentType = TPDx.tpdxEnums.ComponentType.CoolCoil Then
                                    Dim cc As TPDx.compCoolCoil = bc
                                    'If HVAC monitoring is enabled for the current system and the coolCoilGroup for this HVAC object hasn't already been added to the allCoolingHMCircuits collection, then add it
                                    If Not cc.CoolGroup Is Nothing Then
                                        If Not cc.CoolGroup.Circuit Is Nothing Then
                                            Dim c As TPDx.BaseCircuit = cc.CoolGroup.Circuit
                                            If Not c.Parent Is Nothing Then c = c.Parent
                                            If hm Then
                                                'NB secondary cooling should not be added regardless
                                                If Not AllHMc.Contains(c) Then AllHMc.Add(c)

                                                'If HVAC monitoring is disabled for the current system and the coolCoilGroup for this HVAC object hasn't already been added to the allCoolingNoHMCircuits collection, then add it
                                            Else
                                                If Not AllnoHMc.Contains(c) Then AllnoHMc.Add(c)
                                            End If
                                        End If
                                    End If
                                End If

                        End Select

                    Next

                Else
                    ' The DHW group belongs to the zone, not to a component, so a member counts
                    ' whenever its zone has a DHW circuit, whatever components it holds.
                    If Not subsys.Zone.DHWGroup Is Nothing AndAlso Not subsys.Zone.DHWGroup.Circuit Is Nothing Then
                        Dim c As TPDx.BaseCircuit = subsys.Zone.DHWGroup.Circuit
                        If Not c.Parent Is Nothing Then c = c.Parent
                        If hm Then
                            If Not AllHMc.Contains(c) Then AllHMc.Add(c)

                            'If HVAC monitoring is disabled for the current system and the DHW group circuit hasn't already been added to the no-monitoring collection, then add it
                        Else
                            If Not AllnoHMc.Contains(c) Then AllnoHMc.Add(c)
                        End If
                    End If

                End If
            Next
        Next

        'Build a collection of circuits containing circuits from systems with and without heating monitoring enabled
        Dim overlapCircuits As New Collection(Of TPDx.BaseCircuit)
        ' Conflicts are reported only for circuits listed in Plantroom.Circuits. For example, if
        ' system S1 (monitored) and system S2 (not monitored) both feed main circuit C, then C is
        ' in both collections and is added here.
        For Each c As TPDx.BaseCircuit In TPDxModel.Plantroom.Circuits
            If AllHMc.Contains(c) And AllnoHMc.Contains(c) Then overlapCircuits.Add(c)
        Next

        'If there are conflicting circuits present then display warning message as prompt
        Dim newHM As Boolean = False
        Dim compType As String = ""
        ' compType only labels the message. A page outside 1 to 3 leaves it empty.
        Select Case page
            Case 1
                compType = "Heating"
            Case 2
                compType = "Cooling"
            Case 3
                compType = "DHW"
        End Select
        ' With no overlap the prompt and the second pass are skipped, and the method goes straight
        ' to writing circuit flags from the current system values.
        If overlapCircuits.Count > 0 Then
            Dim msg As String = "The following " & compType & " circuits contain components from systems with conflicting HVAC Monitoring values:" & vbCrLf & vbCrLf
            'List issues in warning message
            For Each c As TPDx.BaseCircuit In overlapCircuits
                msg &= c.Name & vbCrLf
            Next

            msg &= vbCrLf & "Would you prefer to:" & vbCrLf &
                "Continue and set all systems to yes: Yes" & vbCrLf &
                "Continue and set all systems to no: No" & vbCrLf &
                "Not proceed and leave systems as they are: Cancel"

            ' Yes applies True and No applies False to every system feeding a conflicted circuit.
            ' Cancel returns at once, so neither system nor circuit flags are changed. Yes is the
            ' default button.
            Dim dr As DialogResult = MessageBox.Show(msg, "HVAC Monitoring conflict", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
            Select Case dr
                Case DialogResult.Yes
                    newHM = True
                Case DialogResult.No
                    newHM = False
                Case DialogResult.Cancel
                    Return False
            End Select

            'Set the hvacMonitoring of every system feeding a conflicted circuit to the chosen value
            For Each hv As TPDx.HVACSystem In TPDxModel.Systems
                ' The second pass must walk components exactly as the first pass does, or a system
                ' feeding a reported circuit could be missed. Setting sys.HVACMonitoring changes
                ' the system as a whole, so every other circuit that system feeds also sees the
                ' new value in the final pass.
                Dim sys As TPDx.BRUKL_System = hv.RegsObject
                For Each subsys As TPDx.HVACSystemMember In hv.Members

                    ' Same page split as the collection pass. Any matching component is enough to
                    ' overwrite the system flag, and repeating the write for further components is
                    ' harmless.
                    If page < 3 Then
                        For Each bc As TPDx.compBase In subsys.Components

                            Select Case page
                                Case 1
                                    If bc.ComponentType = TPDx.tpdxEnums.ComponentType.HeatCoil Then
                                        Dim hc As TPDx.compHeatCoil = bc
                                        If Not hc.HeatingGroup Is Nothing Then
                                            If Not hc.HeatingGroup.Circuit Is Nothing Then
                                                Dim c As TPDx.BaseCircuit = hc.HeatingGroup.Circuit
                                                If Not c.Parent Is Nothing Then c = c.Parent
                                                If overlapCircuits.Contains(c) Then
                                                    sys.HVACMonitoring = newHM
                                                End If
                                            End If
                                        End If
                                    ElseIf TypeOf bc Is TPDx.compZoneHeating Then
                                        Dim zh As TPDx.compZoneHeating = bc
                                        'Can assume heating so don't check
                                        If Not zh.Group Is Nothing AndAlso Not zh.Group.Circuit Is Nothing Then
                                            Dim c As TPDx.BaseCircuit = zh.Group.Circuit
                                            If Not c.Parent Is Nothing Then c = c.Parent
                                            If overlapCircuits.Contains(c) Then
                                                sys.HVACMonitoring = newHM
                                            End If
                                        End If
                                    End If

                                Case 2
                                    If bc.ComponentType = TPDx.tpdxEnums.ComponentType.CoolCoil Then
                                        Dim cc As TPDx.compCoolCoil = bc
                                        If Not cc.CoolGroup Is Nothing Then
                                            If Not cc.CoolGroup.Circuit Is Nothing Then
                                                Dim c As TPDx.BaseCircuit = cc.CoolGroup.Circuit
                                                If Not c.Parent Is Nothing Then c = c.Parent
                                                If overlapCircuits.Contains(c) Then
                                                    sys.HVACMonitoring = newHM
                                                End If
                                            End If
                                        End If
                                    End If

                            End Select

                        Next

                    Else
                        If Not subsys.Zone.DHWGroup Is Nothing AndAlso Not subsys.Zone.DHWGroup.Circuit Is Nothing Then
                            Dim c As TPDx.BaseCircuit = subsys.Zone.DHWGroup.Circuit
                            If Not c.Parent Is Nothing Then c = c.Parent
                            ' DHW counterpart: a member whose zone's DHW circuit (after collapsing
                            ' to its parent) is in conflict sets its system's flag.
                            If overlapCircuits.Contains(c) Then
                                sys.HVACMonitoring = newHM
                            End If
                        End If

                    End If
                Next
            Next
        End If

        'Set actual main circuit hvacMonitoring value depending on contributing systems
        AllHMc.Clear()
        ' Both collections are rebuilt from scratch because the user's choice may have changed
        ' system flags since the first pass.
        AllnoHMc.Clear()

        ' Third pass, identical to the first, now reading the possibly updated system flags.
        For Each hv As TPDx.HVACSystem In TPDxModel.Systems
            Dim hm = CType(hv.RegsObject, TPDx.BRUKL_System).HVACMonitoring
            For Each subsys As TPDx.HVACSystemMember In hv.Members

                If page < 3 Then
                    For Each bc As TPDx.compBase In subsys.Components
                        Select Case page
                            Case 1
                                If bc.ComponentType = TPDx.tpdxEnums.ComponentType.HeatCoil Then
                                    Dim hc As TPDx.compHeatCoil = bc
                                    'If HVAC monitoring is enabled for the current system and the heatCoilGroup for this HVAC object hasn't already been added to the allHeatingHMCircuits collection, then add it
                                    If Not hc.HeatingGroup Is Nothing Then
                                        If Not hc.HeatingGroup.Circuit Is Nothing Then
                                            Dim c As TPDx.BaseCircuit = hc.HeatingGroup.Circuit
                                            If Not c.Parent Is Nothing Then c = c.Parent
                                            If hm Then
                                                If Not AllHMc.Contains(c) Then AllHMc.Add(c)

                                                'If HVAC monitoring is disabled for the current system and the heatCoilGroup for this HVAC object hasn't already been added to the allHeatingNoHMCircuits collection, then add it
                                            Else
                                                If Not AllnoHMc.Contains(c) Then AllnoHMc.Add(c)
                                            End If
                                        End If
                                    End If
                                ElseIf TypeOf bc Is TPDx.compZoneHeating Then
                                    Dim zh As TPDx.compZoneHeating = bc
                                    'Can assume heating so don't check
                                    If Not zh.Group Is Nothing AndAlso Not zh.Group.Circuit Is Nothing Then
                                        Dim c As TPDx.BaseCircuit = zh.Group.Circuit
                                        If Not c.Parent Is Nothing Then c = c.Parent
                                        If hm Then
                                            If Not AllHMc.Contains(c) Then AllHMc.Add(c)

                                            'If HVAC monitoring is disabled for the current system and the heatCoilGroup for this HVAC object hasn't already been added to the allHeatingNoHMCircuits collection, then add it
                                        Else
                                            If Not AllnoHMc.Contains(c) Then AllnoHMc.Add(c)
                                        End If
                                    End If
                                End If

                            Case 2
                                If bc.ComponentType = TPDx.tpdxEnums.ComponentType.CoolCoil Then
                                    Dim cc As TPDx.compCoolCoil = bc
                                    'If HVAC monitoring is enabled for the current system and the coolCoilGroup for this HVAC object hasn't already been added to the allCoolingHMCircuits collection, then add it
                                    If Not cc.CoolGroup Is Nothing Then
                                        If Not cc.CoolGroup.Circuit Is Nothing Then
                                            Dim c As TPDx.BaseCircuit = cc.CoolGroup.Circuit
                                            If Not c.Parent Is Nothing Then c = c.Parent
                                            If hm Then
                                                'NB secondary cooling should not be added regardless
                                                If Not AllHMc.Contains(c) Then AllHMc.Add(c)

                                                'If HVAC monitoring is disabled for the current system and the coolCoilGroup for this HVAC object hasn't already been added to the allCoolingNoHMCircuits collection, then add it
                                            Else
                                                If Not AllnoHMc.Contains(c) Then AllnoHMc.Add(c)
                                            End If
                                        End If
                                    End If
                                End If

                        End Select
                    Next

                Else
                    ' DHW circuits are collected as in the first pass, using the updated system
                    ' flags.
                    If Not subsys.Zone.DHWGroup Is Nothing AndAlso Not subsys.Zone.DHWGroup.Circuit Is Nothing Then
                        Dim c As TPDx.BaseCircuit = subsys.Zone.DHWGroup.Circuit
                        If Not c.Parent Is Nothing Then c = c.Parent
                        If hm Then
                            If Not AllHMc.Contains(c) Then AllHMc.Add(c)

                            'If HVAC monitoring is disabled for the current system and the DHW group circuit hasn't already been added to the no-monitoring collection, then add it
                        Else
                            If Not AllnoHMc.Contains(c) Then AllnoHMc.Add(c)
                        End If
                    End If

                End If
            Next
        Next

        'Set hvac monitoring value for relevant circuits
        For Each bc As TPDx.BaseCircuit In AllHMc
            bc.BRUKL_HVACMonitoring = True
        Next
        ' This loop runs after the True loop, so a circuit still in both collections ends up
        ' False.
        For Each bc As TPDx.BaseCircuit In AllnoHMc
            bc.BRUKL_HVACMonitoring = False
        Next

        ' True means the caller may proceed, whether there was no conflict or the user chose Yes
        ' or No.
        Return True
    End Function

    ''' <summary>
    ''' Prepares the controls of the page being shown. A pending re-import overrides everything
    ''' else. Otherwise a Select Case True picks the page by reference, and the case that matches
    ''' first does the setup. After that, the wizard buttons are set: Back and Finish only on the
    ''' generation page, and Next as well on every other page.
    ''' </summary>
    Public Sub InitialisePage(page As EDSL.Controls.Wizard.WizardPageBase)
        Dim doViewBack As Boolean = False
        Dim proj As UKBRData.Building = frmMain.myProject.Building
        ' With DoReImport set, no page setup runs. OK sends the wizard back to page 0 with the
        ' report tree hidden. Cancel clears the flag and closes the main form. Either way the sub
        ' exits before the buttons are set.
        If proj.Project.DoReImport Then
            InitSourceTBDTree()
            If MsgBox("The project file has been evolved to the latest version. The source tbd must be reimported before proceeding.", MsgBoxStyle.OkCancel) = MsgBoxResult.Ok Then
                Me.WizardForm1.PageIndex = 0
                tvwRpt.Visible = False
                lblRpt.Visible = False
            Else
                proj.Project.DoReImport = False
                frmMain.Close()
            End If
            Exit Sub
        End If
        Select Case True
            Case page Is WizardPageBase1
                tvwRpt.Visible = False
                lblRpt.Visible = False
                InitSourceTBDTree()

            Case page Is WizardPageBase2
                ' The NCM version text is fixed to ncm70 here and is not read from the project.
                txtNCMVersion.Text = Functions.NCMVersionToString(NCMVersionNo.ncm70)

                cmbCountry.Items.Clear()
                ' Only England and Wales are offered. If proj.Country is neither, the selection
                ' loop matches nothing and the combo stays without a selection after Clear.
                cmbCountry.Items.Add(New ComboItem(CType(CountryType.England, Integer), Functions.CountryToString(CountryType.England)))
                cmbCountry.Items.Add(New ComboItem(CType(CountryType.Wales, Integer), Functions.CountryToString(CountryType.Wales)))
                For i As Integer = 0 To cmbCountry.Items.Count - 1
                    If CType(cmbCountry.Items(i), ComboItem).EnumValue = CType(proj.Country, Integer) Then
                        cmbCountry.SelectedIndex = i
                    End If
                Next
                chkDoPartL.Checked = proj.DoBuildingRegsCalcs

                chkDoEPC.Checked = proj.DoEPCCalcs

                chkAccreditedConstructions.Checked = proj.Project.BRUKLData.Check2.ACCRED_CONST
                chkLightMetering.Checked = proj.Project.BRUKLData.Check2.LIGHT_METERING


                cmbElecPowerFactor.Items.Clear()
                ' Items 0 to 2 carry the enumElecPowerFraction values as their EnumValue. The loop
                ' below then selects the item equal to the stored ELEC_POWER_FACTOR.
                For i As Integer = 0 To 2
                    Dim ci As ComboItem = New ComboItem(i, proj.Project.BRUKLData.Check2.ELEC_POWER_FACTORToString(CType(i, enumElecPowerFraction)))
                    Me.cmbElecPowerFactor.Items.Add(ci)
                Next

                For i As Integer = 0 To Me.cmbElecPowerFactor.Items.Count - 1
                    If CType(Me.cmbElecPowerFactor.Items(i), ComboItem).EnumValue = CType(proj.Project.BRUKLData.Check2.ELEC_POWER_FACTOR, Integer) Then
                        Me.cmbElecPowerFactor.SelectedIndex = i
                    End If
                Next

                chkModular.Checked = proj.Project.BRUKLData.Compliance.MODULAR_PORTABLE

                InitRefBuildTree()

                ' The reference-building tree and its label are shown only when EPC calculations
                ' are enabled.
                Me.tvaRefBuild.Visible = proj.DoEPCCalcs
                Me.lblRefBuild.Visible = proj.DoEPCCalcs

            Case page Is WizardPageBase3
                chkAirPermCheck.Checked = proj.Project.BRUKLData.Check2.Q50_INF_CHECK
                InitInfTree()

                ' pnlInfiltration is hosted only once. Re-entering the page finds Panel2 already
                ' populated, so the panel is not added twice.
                If SplitContainer2.Panel2.Controls.Count = 0 Then
                    SplitContainer2.Panel2.Controls.Add(pnlInfiltration)
                    pnlInfiltration.Dock = DockStyle.Fill
                End If

            Case page Is WizardPageBase4
                InitBETree()
                Me.tvaBE.ExpandAll()

            Case page Is WizardPageBase5
                ProgressBar2.Visible = True
                ' The U-value calculation runs on the background worker with the building as its
                ' argument, and the progress bar is shown while it runs. RunWorkerAsync throws if
                ' the worker is still busy from an earlier call.
                UValueThread.RunWorkerAsync(proj)

            Case page Is WizardPageBase6
                txtConDatabasePath.Text = proj.TCDPath

            Case page Is WizardPageBase7

                cmbZGTFilter.Items.Clear()
                ' The filter list starts with a No Filter entry valued -1, followed by the four
                ' zone group types valued 0 to 3. The loop below preselects the entry whose value
                ' equals the Tower type's integer value.
                Dim ciNo As ComboItem = New ComboItem(-1, "No Filter")
                Dim ciLT As ComboItem = New ComboItem(0, Functions.TBDZoneGroupTypeToString(TBD.ZoneGroupType.LivingType))
                Dim [ciNT] As ComboItem = New ComboItem(1, Functions.TBDZoneGroupTypeToString(TBD.ZoneGroupType.NonLivingType))
                Dim ciSZ As ComboItem = New ComboItem(2, Functions.TBDZoneGroupTypeToString(TBD.ZoneGroupType.SmallZone))
                Dim ciT As ComboItem = New ComboItem(3, Functions.TBDZoneGroupTypeToString(TBD.ZoneGroupType.Tower))
                cmbZGTFilter.Items.Add(ciNo)
                cmbZGTFilter.Items.Add(ciLT)
                cmbZGTFilter.Items.Add([ciNT])
                cmbZGTFilter.Items.Add(ciSZ)
                cmbZGTFilter.Items.Add(ciT)

                For i As Integer = 0 To cmbZGTFilter.Items.Count - 1
                    If CType(cmbZGTFilter.Items(i), ComboItem).EnumValue = CType(TBD.ZoneGroupType.Tower, Integer) Then
                        cmbZGTFilter.SelectedIndex = i
                    End If
                Next

                InitLightingTree()
                ' Same single-hosting guard as for the infiltration panel, here for pnlLighting in
                ' SplitContainer1.
                If SplitContainer1.Panel2.Controls.Count = 0 Then
                    SplitContainer1.Panel2.Controls.Add(pnlLighting)
                    pnlLighting.Dock = DockStyle.Fill
                End If

            Case page Is WizardPageBase8
                ' The page's first control is taken to be a pnlGeneration. Setting doViewBack
                ' removes Next, which leaves Back and Finish.
                CType(page.Controls(0), pnlGeneration).Init()
                doViewBack = True

            ' Wizard pages 4 to 10 from frmMain each host a TPDx.pnlBase as their first control,
            ' which is initialised on entry.
            Case page Is frmMain.TPDXWizard(4), page Is frmMain.TPDXWizard(5),
                page Is frmMain.TPDXWizard(6), page Is frmMain.TPDXWizard(7), page Is frmMain.TPDXWizard(8),
                page Is frmMain.TPDXWizard(9), page Is frmMain.TPDXWizard(10)
                CType(page.Controls(0), TPDx.pnlBase).Initialise()

            Case page Is WizardPageBase10
                ' EPCData and its GENERAL and EPC sections are created only when missing, so
                ' existing data survives. Both form initialisers below run after these objects
                ' exist.
                If frmMain.myProject.EPCData Is Nothing Then
                    frmMain.myProject.EPCData = New EPC()
                End If
                If frmMain.myProject.EPCData.GENERAL Is Nothing Then
                    frmMain.myProject.EPCData.GENERAL = New EPC_GENERAL()
                End If
                If frmMain.myProject.EPCData.EPC Is Nothing Then
                    frmMain.myProject.EPCData.EPC = New EPC_EPC()
                End If

                InitializeBRUKLForm()
                InitializeEPCForm()

            Case page Is WizardPageBase9
                PopulateHVACSetups()
        End Select
        If doViewBack Then
            Me.TheWizard.WizardButtons = EDSL.Controls.Wizard.WizardForm.TWizardsButtons.doFinish Or EDSL.Controls.Wizard.WizardForm.TWizardsButtons.doBack
        Else
            Me.TheWizard.WizardButtons = EDSL.Controls.Wizard.WizardForm.TWizardsButtons.doFinish Or EDSL.Controls.Wizard.WizardForm.TWizardsButtons.doNext Or EDSL.Controls.Wizard.WizardForm.TWizardsButtons.doBack
        End If
        ' A full garbage collection is forced on every page change, and the page title is written
        ' to the console.
        GC.Collect()
        Console.WriteLine(page.Title)
    End Sub

    ''' <summary>
    ''' Rebuilds the setup list from scratch, one node per model in TPDxSetups. The node whose model
    ''' is the current TPDxSource (compared by reference) is marked Active and starred. The model is
    ''' assigned to the tree after it is filled.
    ''' </summary>
    Private Sub PopulateHVACSetups()
        Me.lblName.Text = frmMain.myProject.Building.TPDxSource.Name
        hvacModelField.Nodes.Clear()
        For Each m As TPDx.Model In frmMain.myProject.Building.TPDxSetups
            Dim n As New HVACSetupNode(m, Me.lblName)
            If m Is frmMain.myProject.Building.TPDxSource Then
                n.Active = True
                n.Image = imgList.Images("star")
            End If
            hvacModelField.Nodes.Add(n)
        Next
        tvwHVACSetups.Model = hvacModelField
    End Sub

    ''' <summary>
    ''' Makes the selected setup the active source rather than adding a new one. It does nothing
    ''' when no node is selected or the selection is already active.
    ''' </summary>
    Private Sub btnHVACAdd_Click(sender As Object, e As EventArgs) Handles btnHVACAdd.Click
        If tvwHVACSetups.SelectedNode Is Nothing Then
            Exit Sub
        End If
        ' Each tree node's Tag holds the HVACSetupNode built in PopulateHVACSetups, which carries
        ' the model.
        Dim m As TPDx.Model = CType(tvwHVACSetups.SelectedNode.Tag, HVACSetupNode).Model

        If frmMain.myProject.Building.TPDxSource Is m Then
            Exit Sub
        End If

        Me.lblName.Text = m.Name
        ' SetTPDxModel performs the switch. lblName is set alongside it so the label shows the new
        ' source's name.
        frmMain.SetTPDxModel(m)

        ' Nodes are updated in place rather than rebuilt: only the new source is Active and
        ' starred, and every other node loses both. Refresh redraws the tree.
        For Each n As HVACSetupNode In hvacModelField.Nodes
            If n.Model Is m Then
                n.Active = True
                n.Image = imgList.Images("star")
            Else
                n.Active = False
                n.Image = Nothing
            End If
        Next
        tvwHVACSetups.Refresh()
    End Sub

    ''' <summary>
    ''' Clones the selected setup into a new entry. The previously active setup is found from the
    ''' node marked Active before anything changes.
    ''' </summary>
    Private Sub btnHVACCopy_Click(sender As Object, e As EventArgs) Handles btnHVACCopy.Click
        If tvwHVACSetups.SelectedNode Is Nothing Then
            Exit Sub
        End If
        Dim m As TPDx.Model = CType(tvwHVACSetups.SelectedNode.Tag, HVACSetupNode).Model
        Dim mOrig As TPDx.Model = Nothing
        For Each n As HVACSetupNode In hvacModelField.Nodes
            If n.Active Then
                mOrig = n.Model
                Exit For
            End If
        Next

        ' The selected model is made the source before Clone is called. If it was not already
        ' active, the original source is restored after the clone is added.
        If frmMain.myProject.Building.TPDxSource IsNot m Then
            Me.lblName.Text = m.Name
            frmMain.SetTPDxModel(m)
        End If

        Dim mNew As TPDx.Model = m.Clone
        frmMain.myProject.Building.TPDxSetups.Add(mNew)
        ' If no node was marked Active, mOrig stays Nothing and the selected model remains the
        ' source.
        If Not mOrig Is Nothing Then
            If frmMain.myProject.Building.TPDxSource IsNot mOrig Then
                Me.lblName.Text = mOrig.Name
                frmMain.SetTPDxModel(mOrig)
            End If
        End If
        ' The list is rebuilt so the clone appears. The clone is never the active one.
        PopulateHVACSetups()
    End Sub

    ''' <summary>
    ''' Deleting is refused while only one setup exists, so TPDxSetups never becomes empty.
    ''' </summary>
    Private Sub btnHVACDel_Click(sender As Object, e As EventArgs) Handles btnHVACDel.Click
        If frmMain.myProject.Building.TPDxSetups.Count = 1 Then
            Exit Sub
        End If
        If tvwHVACSetups.SelectedNode Is Nothing Then
            Exit Sub
        End If

        Dim m As TPDx.Model = CType(tvwHVACSetups.SelectedNode.Tag, HVACSetupNode).Model

        ' The user is asked once, at the first run built from this setup. No cancels the delete,
        ' and Yes stops scanning so the question is not repeated.
        For Each r As UKBRData.Run In frmMain.myProject.Runs
            If r.TPDxSource Is m Then
                If MsgBox("One or more runs were created using this setup." & vbCrLf & "Delete anyway?", MsgBoxStyle.YesNo, "Setup in use") = MsgBoxResult.No Then
                    Exit Sub
                Else
                    Exit For
                End If
            End If
        Next

        ' wasActive must be read before Remove, because afterwards the setup is no longer in the
        ' list.
        Dim wasActive As Boolean = frmMain.myProject.Building.TPDxSource Is m
        frmMain.myProject.Building.TPDxSetups.Remove(m)
        m = Nothing
        ' When the deleted setup was the active one, the first remaining setup becomes the source
        ' through SetTPDxModel. The count check above guarantees that at least one setup remains.
        If wasActive Then
            frmMain.SetTPDxModel(frmMain.myProject.Building.TPDxSetups.First)
        End If
        PopulateHVACSetups()
    End Sub

    ''' <summary>
    ''' When the user goes back from the lighting or infiltration page with unapplied edits, the
    ''' user chooses between applying them and discarding them. Discarding only clears Changed, so
    ''' the edits are not applied. Navigation other than Back is not handled here.
    ''' </summary>
    Private Sub WizardForm1_Back(sender As Object, e As EDSL.Controls.Wizard.WizardForm.EventNextArgs) Handles WizardForm1.Back
        If e.CurrentPage Is WizardPageBase7 Then
            If pnlLighting.Changed Then
                If MsgBox("Unapplied changes have been made on the lighting editor." & vbCrLf & "Apply changes?", MsgBoxStyle.YesNo, "Warning") = MsgBoxResult.Yes Then
                    pnlLighting.ApplyChanges()
                Else
                    pnlLighting.Changed = False
                End If
            End If
        ElseIf e.CurrentPage Is WizardPageBase3 Then
            If pnlInfiltration.Changed Then
                If MsgBox("Unapplied changes have been made on the infiltration editor." & vbCrLf & "Apply changes?", MsgBoxStyle.YesNo, "Warning") = MsgBoxResult.Yes Then
                    pnlInfiltration.ApplyChanges()
                Else
                    pnlInfiltration.Changed = False
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' Each building-element menu item forwards one BuildingElementType to UpdateBEType. The items
    ''' differ only in the type passed.
    ''' </summary>
    Private Sub mnuBEWalls_Click(sender As Object, e As EventArgs) Handles mnuBEWalls.Click
        UpdateBEType(BuildingElementType.ExternalWalls)
    End Sub
    Private Sub mnuBECurtainWall_Click(sender As Object, e As EventArgs) Handles mnuBECurtainWall.Click
        UpdateBEType(BuildingElementType.CurtainWalling)
    End Sub
    Private Sub mnuBEWin_Click(sender As Object, e As EventArgs) Handles mnuBEWin.Click
        UpdateBEType(BuildingElementType.Windows)
    End Sub
    Private Sub mnuBEFloors_Click(sender As Object, e As EventArgs) Handles mnuBEFloors.Click
        UpdateBEType(BuildingElementType.ExposedAndGroundFloors)
    End Sub
    Private Sub mnuBERoof_Click(sender As Object, e As EventArgs) Handles mnuBERoof.Click
        UpdateBEType(BuildingElementType.Roof)
    End Sub
    Private Sub mnuBERooflights_Click(sender As Object, e As EventArgs) Handles mnuBERooflights.Click
        UpdateBEType(BuildingElementType.Rooflights)
    End Sub
    Private Sub mnuBERoofWin_Click(sender As Object, e As EventArgs) Handles mnuBERoofWin.Click
        UpdateBEType(BuildingElementType.RoofWindows)
    End Sub
    Private Sub mnuBEIntWalls_Click(sender As Object, e As EventArgs) Handles mnuBEIntWalls.Click
        UpdateBEType(BuildingElementType.InternalWalls)
    End Sub
    Private Sub mnuBEIntWin_Click(sender As Object, e As EventArgs) Handles mnuBEIntWin.Click
        UpdateBEType(BuildingElementType.InternalWindows)
    End Sub
    Private Sub mnuBEIntFloors_Click(sender As Object, e As EventArgs) Handles mnuBEIntFloors.Click
        UpdateBEType(BuildingElementType.InternalFloors)
    End Sub
    Private Sub mnuBEPedDoors_Click(sender As Object, e As EventArgs) Handles mnuBEPedDoors.Click
        UpdateBEType(BuildingElementType.PedestrianDoors)
    End Sub
    Private Sub mnuBEDisplayWin_Click(sender As Object, e As EventArgs) Handles mnuBEDisplayWin.Click
        UpdateBEType(BuildingElementType.DisplayWindows)
    End Sub
    Private Sub mnuBEVehAccDoors_Click(sender As Object, e As EventArgs) Handles mnuBEVehAccDoors.Click
        UpdateBEType(BuildingElementType.VehicleAccessDoors)
    End Sub
    Private Sub mnuBEHUEDoors_Click(sender As Object, e As EventArgs) Handles mnuBEHUEDoors.Click
        UpdateBEType(BuildingElementType.HighUsageEntranceDoors)
    End Sub
    Private Sub mnuBEUnassigned_Click(sender As Object, e As EventArgs) Handles mnuBEUnassigned.Click
        ' Unassigned is passed like any other type.
        UpdateBEType(BuildingElementType.Unassigned)
    End Sub
End Class

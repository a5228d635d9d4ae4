' Covers three jobs for the wizard form: setting up controls each time a wizard page is shown,
' reconciling HVAC monitoring flags between HVAC systems and plant circuits, and managing the list
' of alternative TPDx HVAC setups. HVACMonitoringCheck walks every system member's heating,
' cooling or DHW connections up to top-level circuits. It settles conflicts by asking the user,
' then writes a single flag onto each circuit. InitialisePage reads and writes frmMain.myProject
' and its Building for whichever page is shown. The setup buttons change the active model through
' frmMain.SetTPDxModel and rebuild the tree with PopulateHVACSetups.
#Region " Imports "

Imports System
Imports System.ComponentModel
Imports System.IO
Imports System.Collections
Imports System.Collections.ObjectModel
Imports EDSL.Controls.Tree
Imports EDSL.Controls
Imports EDSL.Controls.Wizard
Imports EDSL
Imports EDSL.Graphics
Imports EDSL.Graphics.Imaging

Imports UKBRData2021
Imports TBD
Imports TIC
Imports TCD
Imports TSD
Imports TPD
Imports TPDx2021

#End Region ' Imports

Partial Public Class frmTBDWizard
  Inherits System.Windows.Forms.Form

  ''' <summary>
  ''' Runs in three passes over the active model's systems. The first pass collects circuits reached
  ''' from monitored and unmonitored systems, and any circuit found in both is a conflict. The
  ''' second pass writes the user's choice onto every system that touches a conflicting circuit. The
  ''' third pass recollects the circuits and stamps BRUKL_HVACMonitoring onto them. Example: on page
  ''' 1, system A (monitoring True) and system B (False) both have heat coils on circuit C, so C is
  ''' listed and the user chooses Yes; A and B become True, and C gets True. Returns False only when
  ''' the user cancels.
  ''' </summary>
  Function HVACMonitoringCheck(ByVal page As Integer) As Boolean

    ' Everything here works on the currently active setup, not on the other entries in TPDxSetups.
    Dim tpdModel As TPDx2021.Model = frmMain.myProject.Building.TPDxSource

    ' onList gathers circuits used by systems whose monitoring is on, and offList gathers those
    ' used by systems whose monitoring is off; the Contains checks keep each circuit at most once
    ' per list.
    Dim onList As New Collections.ObjectModel.Collection(Of TPDx2021.BaseCircuit)
    Dim offList As New Collections.ObjectModel.Collection(Of TPDx2021.BaseCircuit)

    'find all the circuits which belong to zones assigned to systems
    'with conflicting havcmonitoring parameters
    Dim bcct As TPDx2021.BaseCircuit = Nothing
    For Each sys As HVACSystem In tpdModel.Systems
      ' The cast expects every system's RegsObject to be a BRUKL_System; any other object throws
      ' InvalidCastException here.
      Dim mon As Boolean = DirectCast(sys.RegsObject, BRUKL_System).HVACMonitoring
      For Each mem As HVACSystemMember In sys.Members
        ' Pages 1 and 2 inspect each member's components, while any page of 3 or more uses the
        ' member zone's DHW group instead; a page below 1 enters the component loop but matches no
        ' case, so nothing is collected.
        If page < 3 Then
          For Each cpt As compBase In mem.Components
            Select Case page
              Case 1
                If cpt.ComponentType = tpdxEnums.ComponentType.HeatCoil Then
                  ' Heat coil components are compHeatCoil; wet zone heating (compZoneHeating) reports
                  ' Radiator.
                  Dim h As compHeatCoil = CType(cpt, compHeatCoil)
                  If Not h.HeatingGroup Is Nothing Then
                    If Not h.HeatingGroup.Circuit Is Nothing Then
                      bcct = h.HeatingGroup.Circuit
                      ' A sub-circuit is replaced by its parent, so conflicts are judged per
                      ' top-level circuit; only one level is climbed.
                      If Not bcct.Parent Is Nothing Then
                        bcct = bcct.Parent
                      End If
                      If mon Then
                        If Not onList.Contains(bcct) Then
                          onList.Add(bcct)
                        End If
                      Else
                        If Not offList.Contains(bcct) Then
                          offList.Add(bcct)
                        End If
                      End If
                    End If
                  End If
                ElseIf cpt.ComponentType = tpdxEnums.ComponentType.Radiator Then
                  ' Radiator components are handled as compZoneHeating and reach their circuit
                  ' through Group rather than HeatingGroup.
                  Dim c As compZoneHeating = CType(cpt, compZoneHeating)
                  If Not c.Group Is Nothing Then
                    If Not c.Group.Circuit Is Nothing Then
                      bcct = c.Group.Circuit
                      If Not bcct.Parent Is Nothing Then
                        bcct = bcct.Parent
                      End If
                      If mon Then
                        If Not onList.Contains(bcct) Then
                          onList.Add(bcct)
                        End If
                      Else
                        If Not offList.Contains(bcct) Then
                          offList.Add(bcct)
                        End If
                      End If
                    End If
                  End If
                End If
              Case 2
                ' Only cooling coils count on the cooling page; other component types on page 2
                ' are ignored.
                If cpt.ComponentType = tpdxEnums.ComponentType.CoolCoil Then
                  Dim h As compCoolCoil = CType(cpt, compCoolCoil)
                  If Not h.CoolGroup Is Nothing Then
                    If Not h.CoolGroup.Circuit Is Nothing Then
                      bcct = h.CoolGroup.Circuit
                      If Not bcct.Parent Is Nothing Then
                        bcct = bcct.Parent
                      End If
                      If mon Then
                        If Not onList.Contains(bcct) Then
                          onList.Add(bcct)
                        End If
                      Else
                        If Not offList.Contains(bcct) Then
                          offList.Add(bcct)
                        End If
                      End If
                    End If
                  End If
                End If
            End Select
          Next
        Else
          'DHW page
          If Not mem.Zone.DHWGroup Is Nothing Then
            ' For DHW the circuit comes from the member's zone, not from its components, so one
            ' zone in several systems contributes once per system membership.
            If Not mem.Zone.DHWGroup.Circuit Is Nothing Then
              bcct = mem.Zone.DHWGroup.Circuit
              If Not bcct.Parent Is Nothing Then
                bcct = bcct.Parent
              End If
              If mon Then
                If Not onList.Contains(bcct) Then
                  onList.Add(bcct)
                End If
              Else
                If Not offList.Contains(bcct) Then
                  offList.Add(bcct)
                End If
              End If
            End If
          End If
        End If
      Next
    Next

    'create intersection collection of circuits formed by both onList
    'and offList
    Dim conlst As New Collections.ObjectModel.Collection(Of TPDx2021.BaseCircuit)
    ' The intersection is taken by walking Plantroom.Circuits, so a circuit in both lists appears
    ' in conlst only if it is in that collection, and conlst follows plantroom order.
    For Each circ As TPDx2021.BaseCircuit In tpdModel.Plantroom.Circuits
      If onList.Contains(circ) And offList.Contains(circ) Then
        conlst.Add(circ)
      End If
    Next

    'if theres a circuit conflict
    If conlst.Count > 0 Then

      Dim s As String = ""
      ' s stays empty for a page above 3, even though the DHW branch above still runs for it.
      Select Case page
        Case 1
          s = "Heating"
        Case 2
          s = "Cooling"
        Case 3
          s = "DHW"
      End Select

      ' The message lists each conflicting circuit's name on its own line before the three
      ' choices.
      Dim mstr As String = "The following " & s & " circuits contain components from systems with conflicting HVAC Monitoring values:" & vbCrLf & vbCrLf
      For Each circ As TPDx2021.BaseCircuit In conlst
        mstr += circ.Name & vbCrLf
      Next

      mstr += vbCrLf & "Would you prefer to:" & vbCrLf & _
                        "Continue and set all systems to yes: Yes" & vbCrLf & _
                        "Continue and set all systems to no: No" & vbCrLf & _
                        "Not proceed and leave systems as they are: Cancel"


      Dim res As Boolean = False
      ' Button1 (Yes) is the default, so pressing Enter sets every affected system to monitored.
      Dim dr As DialogResult = MessageBox.Show(mstr, "HVAC Monitoring conflict", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
      ' Yes maps to True and No to False; Cancel returns False before any system or circuit has
      ' been changed.
      Select Case dr
        Case Windows.Forms.DialogResult.Yes
          res = True
        Case Windows.Forms.DialogResult.No
          res = False
        Case Windows.Forms.DialogResult.Cancel
          Return False
      End Select

      'set every system with components on a conflicting circuit to the
      'chosen value so there is a consistent picture after moving past this page
      For Each sys As HVACSystem In tpdModel.Systems
        ' ss is the system's own regulations object, so assigning HVACMonitoring on it changes the
        ' system directly.
        Dim ss As BRUKL_System = DirectCast(sys.RegsObject, BRUKL_System)
        For Each mem As HVACSystemMember In sys.Members
          If page < 3 Then
            For Each cpt As compBase In mem.Components
              Select Case page
                Case 1
                  If cpt.ComponentType = tpdxEnums.ComponentType.HeatCoil Then
                    Dim h As compHeatCoil = CType(cpt, compHeatCoil)
                    If Not h.HeatingGroup Is Nothing Then
                      If Not h.HeatingGroup.Circuit Is Nothing Then
                        bcct = h.HeatingGroup.Circuit
                        If Not bcct.Parent Is Nothing Then
                          bcct = bcct.Parent
                        End If
                        ' A system receives res if any one of its components sits on a conflicting
                        ' circuit, even if its other circuits had no conflict.
                        If conlst.Contains(bcct) Then
                          ss.HVACMonitoring = res
                        End If
                      End If
                    End If
                  ElseIf cpt.ComponentType = tpdxEnums.ComponentType.Radiator Then
                    Dim c As compZoneHeating = CType(cpt, compZoneHeating)
                    If Not c.Group Is Nothing Then
                      If Not c.Group.Circuit Is Nothing Then
                        bcct = c.Group.Circuit
                        If Not bcct.Parent Is Nothing Then
                          bcct = bcct.Parent
                        End If
                        If conlst.Contains(bcct) Then
                          ss.HVACMonitoring = res
                        End If
                      End If
                    End If
                  End If
                Case 2
                  If cpt.ComponentType = tpdxEnums.ComponentType.CoolCoil Then
                    Dim h As compCoolCoil = CType(cpt, compCoolCoil)
                    If Not h.CoolGroup Is Nothing Then
                      If Not h.CoolGroup.Circuit Is Nothing Then
                        bcct = h.CoolGroup.Circuit
                        If Not bcct.Parent Is Nothing Then
                          bcct = bcct.Parent
                        End If
                        If conlst.Contains(bcct) Then
                          ss.HVACMonitoring = res
                        End If
                      End If
                    End If
                  End If
              End Select
            Next
          Else
            'DHW page
            If Not mem.Zone.DHWGroup Is Nothing Then
              If Not mem.Zone.DHWGroup.Circuit Is Nothing Then
                bcct = mem.Zone.DHWGroup.Circuit
                If Not bcct.Parent Is Nothing Then
                  bcct = bcct.Parent
                End If
                If conlst.Contains(bcct) Then
                  ' For DHW, a system is updated when any member zone's DHW circuit is in
                  ' conflict.
                  ss.HVACMonitoring = res
                End If
              End If
            End If
          End If
        Next
      Next
    End If


    'onList and offList contain all circuits which have the hvac monitoring
    'value at the onList circuits = y, offList circuits = n, the
    'rest = undefined, so just set these circuits for the rest of the systems
    'with components on them
    onList.Clear()
    ' Both lists are rebuilt from the updated system flags. A system switched above can create a
    ' new overlap on one of its other circuits, so a circuit may still appear in both lists.
    offList.Clear()
    ' This pass repeats the first collection step for step, but now reads the flags as updated by
    ' the user's choice.
    For Each sys As HVACSystem In tpdModel.Systems
      Dim mon As Boolean = DirectCast(sys.RegsObject, BRUKL_System).HVACMonitoring
      For Each mem As HVACSystemMember In sys.Members
        If page < 3 Then
          For Each cpt As compBase In mem.Components
            Select Case page
              Case 1
                If cpt.ComponentType = tpdxEnums.ComponentType.HeatCoil Then
                  Dim h As compHeatCoil = CType(cpt, compHeatCoil)
                  If Not h.HeatingGroup Is Nothing Then
                    If Not h.HeatingGroup.Circuit Is Nothing Then
                      bcct = h.HeatingGroup.Circuit
                      If Not bcct.Parent Is Nothing Then
                        bcct = bcct.Parent
                      End If
                      If mon Then
                        If Not onList.Contains(bcct) Then
                          onList.Add(bcct)
                        End If
                      Else
                        If Not offList.Contains(bcct) Then
                          offList.Add(bcct)
                        End If
                      End If
                    End If
                  End If
                ElseIf cpt.ComponentType = tpdxEnums.ComponentType.Radiator Then
                  Dim c As compZoneHeating = CType(cpt, compZoneHeating)
                  If Not c.Group Is Nothing Then
                    If Not c.Group.Circuit Is Nothing Then
                      bcct = c.Group.Circuit
                      If Not bcct.Parent Is Nothing Then
                        bcct = bcct.Parent
                      End If
                      If mon Then
                        If Not onList.Contains(bcct) Then
                          onList.Add(bcct)
                        End If
                      Else
                        If Not offList.Contains(bcct) Then
                          offList.Add(bcct)
                        End If
                      End If
                    End If
                  End If
                End If
              Case 2
                If cpt.ComponentType = tpdxEnums.ComponentType.CoolCoil Then
                  Dim h As compCoolCoil = CType(cpt, compCoolCoil)
                  If Not h.CoolGroup Is Nothing Then
                    If Not h.CoolGroup.Circuit Is Nothing Then
                      bcct = h.CoolGroup.Circuit
                      If Not bcct.Parent Is Nothing Then
                        bcct = bcct.Parent
                      End If
                      If mon Then
                        If Not onList.Contains(bcct) Then
                          onList.Add(bcct)
                        End If
                      Else
                        If Not offList.Contains(bcct) Then
                          offList.Add(bcct)
                        End If
                      End If
                    End If
                  End If
                End If
            End Select
          Next
        Else
          'DHW page
          If Not mem.Zone.DHWGroup Is Nothing Then
            If Not mem.Zone.DHWGroup.Circuit Is Nothing Then
              bcct = mem.Zone.DHWGroup.Circuit
              If Not bcct.Parent Is Nothing Then
                bcct = bcct.Parent
              End If
              If mon Then
                If Not onList.Contains(bcct) Then
                  onList.Add(bcct)
                End If
              Else
                If Not offList.Contains(bcct) Then
                  offList.Add(bcct)
                End If
              End If
            End If
          End If
        End If
      Next
    Next

    ' Circuits used only by monitored systems become True.
    For Each circ As TPDx2021.BaseCircuit In onList
      circ.BRUKL_HVACMonitoring = True
    Next

    ' This loop runs last, so a circuit still found in both lists ends up False. Circuits in
    ' neither list keep whatever value they already had.
    For Each circ As TPDx2021.BaseCircuit In offList
      circ.BRUKL_HVACMonitoring = False
    Next

    ' True is returned both when no conflict was found and after a Yes or No choice.
    Return True
  End Function

  ''' <summary>
  ''' Called as each wizard page is shown, to fill that page's controls from the project. Inside the
  ''' inner With, a leading dot refers to Building, so .Project here is Building.Project. Pages are
  ''' matched by object reference, and the first matching Case wins. Apart from the reimport exit,
  ''' every page ends with its wizard buttons set and a forced garbage collection.
  ''' </summary>
  Public Sub InitialisePage(ByVal page As EDSL.Controls.Wizard.WizardPageBase)

    Dim changeForm As Boolean = False

    With frmMain.myProject

      With .Building

        ' When the project needs reimporting, OK sends the wizard back to the first page with the
        ' report tree hidden. Cancel clears the flag and closes the main form. Either way Exit Sub
        ' skips the button setup and GC below.
        If .Project.DoReImport Then
          InitSourceTBDTree()
          If MsgBox("The project file has been evolved to the latest version. The source tbd must be reimported before proceeding.", MsgBoxStyle.OkCancel) = MsgBoxResult.Ok Then
            WizardForm1.PageIndex = 0
            tvwRpt.Visible = False
            lblRpt.Visible = False
          Else
            .Project.DoReImport = False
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
            ' compliance page

            txtNCMVersion.Text = UKBRData2021.Functions.NCMVersionToString(UKBRData2021.NCMVersionNo.ncm16)

            ' The country list is rebuilt on every visit, so items never pile up when the page is
            ' revisited.
            cmbCountry.Items.Clear()
            cmbCountry.Items.Add(New ComboItem(CountryType.England, UKBRData2021.Functions.CountryToString(CountryType.England)))
            cmbCountry.Items.Add(New ComboItem(CountryType.Scotland, UKBRData2021.Functions.CountryToString(CountryType.Scotland)))
            cmbCountry.Items.Add(New ComboItem(CountryType.Wales, UKBRData2021.Functions.CountryToString(CountryType.Wales)))

            Dim found As Boolean = False
            ' The loop does not stop at a match; if the stored Country matches no item, the first
            ' item (England) is selected.
            For i As Integer = 0 To cmbCountry.Items.Count - 1
              If CType(cmbCountry.Items(i), ComboItem).EnumValue = .Country Then
                cmbCountry.SelectedIndex = i
                found = True
              End If
            Next
            If Not found Then cmbCountry.SelectedIndex = 0

            chkDoPartL.Checked = .DoBuildingRegsCalcs
            chkDoEPC.Checked = .DoEPCCalcs

            chkNatVentNoAperture.Checked = .ModelNatVentVia5ACH

            chkAccreditedConstructions.Checked = .Project.BRUKLData.Check2.ACCRED_CONST

            chkLightMetering.Checked = .Project.BRUKLData.Check2.LIGHT_METERING

            cmbElecPowerFactor.Items.Clear()
            ' Items 0 to 2 are cast to ElecPowerFraction to get their text. If the stored factor
            ' matches none of them, SelectedIndex keeps its previous value, because the selection
            ' loop has no fallback.
            For i As Integer = 0 To 2
              Dim ci As ComboItem = New ComboItem(i, .Project.BRUKLData.Check2.ELEC_POWER_FACTORToString(CType(i, ElecPowerFraction)))
              cmbElecPowerFactor.Items.Add(ci)
            Next
            For i As Integer = 0 To cmbElecPowerFactor.Items.Count - 1
              If CType(cmbElecPowerFactor.Items(i), ComboItem).EnumValue = .Project.BRUKLData.Check2.ELEC_POWER_FACTOR Then cmbElecPowerFactor.SelectedIndex = i
            Next

            chkModular.Checked = .Project.BRUKLData.Compliance.MODULAR_PORTABLE

            txtFoundationArea.Text = .FoundationArea
            txtNumStoreys.Text = .NumberOfStoreys
            ' Only the Calculate method selects the calculate option; any other value selects the
            ' specify option.
            If .FoundationAreaMethod = FoundationAreaMethod.Calculate Then
              rbFoundationCalculate.Checked = True
            Else
              rbFoundationSpecify.Checked = True
            End If
          Case page Is WizardPageBase3
            chkAirPermCheck.Checked = .Project.BRUKLData.Check2.Q50_INF_CHECK
            InitInfTree()
            ' The shared infiltration panel is moved into the split container only the first time;
            ' later visits find it there and skip the add.
            If SplitContainer2.Panel2.Controls.Count = 0 Then
              SplitContainer2.Panel2.Controls.Add(pnlInfiltration)
              pnlInfiltration.Dock = DockStyle.Fill
            End If
          Case page Is WizardPageBase4
            InitBETree()
            ' The building element tree is rebuilt and fully expanded on page 4; page 5 rebuilds
            ' the same tree without expanding it.
            tvaBE.ExpandAll()
          Case page Is WizardPageBase5
            InitBETree()
            ProgressBar2.Visible = True
            ' U-values are worked out on the UValueThread background worker, which is given the
            ' Building, and the progress bar is shown while it runs.
            UValueThread.RunWorkerAsync(frmMain.myProject.Building)
          Case page Is WizardPageBase6
            txtConDatabasePath.Text = .TCDPath

          Case page Is WizardPageBase7

            cmbZGTFilter.Items.Clear()
            ' The "No Filter" item carries -1 so that it cannot clash with a real zone group type
            ' value.
            Dim ci1 As New ComboItem(-1, "No Filter")
            Dim ci0 As New ComboItem(CInt(TBD.ZoneGroupType.HeatingNatural), UKBRData2021.Functions.TBDZoneGroupTypeToString(TBD.ZoneGroupType.HeatingNatural))
            Dim ci2 As New ComboItem(CInt(TBD.ZoneGroupType.HeatingMechanical), UKBRData2021.Functions.TBDZoneGroupTypeToString(TBD.ZoneGroupType.HeatingMechanical))
            Dim ci3 As New ComboItem(CInt(TBD.ZoneGroupType.CoolingMechanical), UKBRData2021.Functions.TBDZoneGroupTypeToString(TBD.ZoneGroupType.CoolingMechanical))
            Dim ci4 As New ComboItem(CInt(TBD.ZoneGroupType.HeatGain), UKBRData2021.Functions.TBDZoneGroupTypeToString(TBD.ZoneGroupType.HeatGain))
            cmbZGTFilter.Items.Add(ci1)
            cmbZGTFilter.Items.Add(ci0)
            cmbZGTFilter.Items.Add(ci2)
            cmbZGTFilter.Items.Add(ci3)
            cmbZGTFilter.Items.Add(ci4)
            For i As Integer = 0 To cmbZGTFilter.Items.Count - 1
              ' The item whose EnumValue is 3 is selected as the starting filter; if none matches,
              ' the selection stays as it was.
              If CType(cmbZGTFilter.Items(i), ComboItem).EnumValue = 3 Then cmbZGTFilter.SelectedIndex = i
            Next
            InitLightingTree()
            ' As on the infiltration page, the lighting panel is attached and docked only once.
            If SplitContainer1.Panel2.Controls.Count = 0 Then
              SplitContainer1.Panel2.Controls.Add(pnlLighting)
              pnlLighting.Dock = DockStyle.Fill
            End If

          ' generation
          Case page Is WizardPageBase8
            ' The generation page holds a pnlGeneration as its first control. changeForm leaves
            ' only the Cancel button on the wizard while that page is shown.
            DirectCast(page.Controls(0), pnlGeneration).Init()
            changeForm = True

          ' Pages 4 to 10 of frmMain's TPDx wizard each hold a pnlBase as their first control, and
          ' each is initialised with the active HVAC setup.
          Case page Is frmMain.TPDXWizard(4), _
               page Is frmMain.TPDXWizard(5), _
               page Is frmMain.TPDXWizard(6), _
               page Is frmMain.TPDXWizard(7), _
               page Is frmMain.TPDXWizard(8), _
               page Is frmMain.TPDXWizard(9), _
               page Is frmMain.TPDXWizard(10)
            DirectCast(page.Controls(0), TPDx2021.pnlBase).Initialise(.TPDxSource)

          Case page Is WizardPageBase10
            'SectAp page
            'Setup EPC and S63AP data
            If frmMain.myProject.EPCData Is Nothing Then
              frmMain.myProject.EPCData = New UKBRData2021.EPC
            End If
            If frmMain.myProject.EPCData.GENERAL Is Nothing Then
              frmMain.myProject.EPCData.GENERAL = New UKBRData2021.EPC_GENERAL()
            End If
            If frmMain.myProject.EPCData.bw Is Nothing Then
              frmMain.myProject.EPCData.bw = New UKBRData2021.EPC_EPC()
            End If

            If frmMain.myProject.S63APData Is Nothing Then
              frmMain.myProject.S63APData = New UKBRData2021.S63APData
            End If

            InitializeBRUKLForm()

            InitializeEPCForm()
          Case page Is WizardPageBase9
            PopulateHVACSetups()
          Case page Is WizardPageBase11
            PopulateLightSetups()
        End Select

      End With

      ' Only the generation page sets changeForm; every other page restores the default buttons.
      If changeForm Then
        TheWizard.WizardButtons = WizardForm.TWizardsButtons.wzbCancel
      Else
        TheWizard.WizardButtons = WizardForm.TWizardsButtons.wzbDefault
      End If

      ' A full collection is forced after each page is set up.
      System.GC.Collect()
    End With
  End Sub

  ''' <summary>
  ''' Rebuilds the setup tree from scratch on every call. Each model in TPDxSetups gets one node,
  ''' and the node whose model is the active TPDxSource is flagged Active and given the star image.
  ''' </summary>
  Private Sub PopulateHVACSetups()
    ' hvac setups page

    With frmMain.myProject

      ' The label shows the active model's name; HVACSetupNode is also handed this label.
      lblName.Text = .Building.TPDxSource.Name

      ' populate model tree

      hvacModelField.Nodes.Clear()

      For Each mdl As TPDx2021.Model In .Building.TPDxSetups
        Dim mn As New HVACSetupNode(mdl, lblName)
        If mdl Is .Building.TPDxSource Then
          mn.Active = True
          mn.Image = imgList.Images("star")
        End If
        hvacModelField.Nodes.Add(mn)
      Next
    End With
    ' The rebuilt node collection is reassigned to the tree view so that it shows the new nodes.
    tvwHVACSetups.Model = hvacModelField

  End Sub

  ''' <summary>
  ''' Makes the selected setup the active model. The selected node's Tag holds its HVACSetupNode,
  ''' and clicking with nothing selected, or on the setup that is already active, does nothing.
  ''' </summary>
  Private Sub btnHVACAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHVACAdd.Click

    If Not tvwHVACSetups.SelectedNode Is Nothing Then
      Dim mdl As TPDx2021.Model = CType(tvwHVACSetups.SelectedNode.Tag, HVACSetupNode).Model
      If frmMain.myProject.Building.TPDxSource IsNot mdl Then
        lblName.Text = mdl.Name               ' required for hvac geometry assignment
        ' The label name is set first, then the main form switches the project's active model.
        frmMain.SetTPDxModel(mdl)
        ' Every node is revisited, so exactly one node carries Active and the star after the
        ' switch.
        For Each mn As HVACSetupNode In hvacModelField.Nodes
          If mn.Model Is mdl Then
            mn.Active = True
            mn.Image = imgList.Images("star")
          Else
            mn.Active = False
            mn.Image = Nothing
          End If
        Next
        tvwHVACSetups.Refresh()
      End If
    End If
  End Sub

  ''' <summary>
  ''' Clones the selected setup and adds the copy to TPDxSetups. The source is made active during
  ''' the clone, and the previously active setup is restored afterwards. Nothing happens with no
  ''' selection.
  ''' </summary>
  Private Sub btnHVACCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHVACCopy.Click
    ' copy selected model
    If Not tvwHVACSetups.SelectedNode Is Nothing Then
      Dim srcmdl As TPDx2021.Model = CType(tvwHVACSetups.SelectedNode.Tag, HVACSetupNode).Model
      ' 1) find current active model
      Dim activeModel As TPDx2021.Model = Nothing
      Dim sn As HVACSetupNode
      ' The previously active setup is taken from the tree's Active flag rather than from
      ' TPDxSource; if no node is flagged, activeModel stays Nothing and no switch back happens.
      For Each sn In hvacModelField.Nodes
        If sn.Active Then
          activeModel = sn.Model
          Exit For
        End If
      Next
      ' if required, make the src model the active one so that everthyng copies in nicely
      If Not frmMain.myProject.Building.TPDxSource Is srcmdl Then
        lblName.Text = srcmdl.Name               ' required for hvac geometry assignment
        frmMain.SetTPDxModel(srcmdl)
      End If
      ' 2) create the new model
      Dim mdl As TPDx2021.Model = srcmdl.Clone(Nothing)
      ' 3) add it to the setups
      frmMain.myProject.Building.TPDxSetups.Add(mdl)
      ' 4) Switch back
      If Not activeModel Is Nothing AndAlso (Not frmMain.myProject.Building.TPDxSource Is activeModel) Then
        lblName.Text = activeModel.Name               ' required for hvac geometry assignment
        frmMain.SetTPDxModel(activeModel)
      End If
      ' 5) update the tree
      PopulateHVACSetups()
    End If
  End Sub

  ''' <summary>
  ''' Removes the selected setup, but never the last one left: with a single setup the click is
  ''' ignored.
  ''' </summary>
  Private Sub btnHVACDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHVACDel.Click

    If frmMain.myProject.Building.TPDxSetups.Count = 1 Then Exit Sub
    If Not tvwHVACSetups.SelectedNode Is Nothing Then
      Dim mdl As TPDx2021.Model = CType(tvwHVACSetups.SelectedNode.Tag, HVACSetupNode).Model

      ' The first run found using this setup triggers one prompt. No cancels the delete, and any
      ' other answer proceeds without checking further runs.
      For Each rn As UKBRData2021.Run In frmMain.myProject.Runs
        If rn.TPDxSource Is mdl Then
          If MsgBox("One or more runs were created using this setup." & vbCrLf & "Delete anyway?", MsgBoxStyle.YesNo, "Setup in use") <> MsgBoxResult.No Then
            Exit For
          Else
            Exit Sub
          End If
        End If
      Next

      ' After removal the first remaining setup is made active, even if the deleted one was not
      ' active, and the tree is rebuilt.
      frmMain.myProject.Building.TPDxSetups.Remove(mdl)
      mdl = Nothing
      frmMain.myProject.Building.TPDxSource = frmMain.myProject.Building.TPDxSetups.First
      PopulateHVACSetups()
    End If
  End Sub

  ''' <summary>
  ''' When moving back from the lighting or infiltration page with unapplied edits, the user is
  ''' asked whether to apply them. Yes applies them through the panel. Any other answer, or no edits
  ''' at all, just clears the panel's Changed flag without applying anything.
  ''' </summary>
  Private Sub WizardForm1_Back(ByVal sender As Object, ByVal e As EDSL.Controls.Wizard.WizardForm.EventNextArgs) Handles WizardForm1.Back
    If e.CurrentPage Is WizardPageBase7 Then
      If pnlLighting.Changed AndAlso MsgBox("Unapplied changes have been made on the lighting editor." & vbCrLf & "Apply changes?", MsgBoxStyle.YesNo, "Warning") = MsgBoxResult.Yes Then
        pnlLighting.ApplyChanges()
      Else
        pnlLighting.Changed = False
      End If
    ElseIf e.CurrentPage Is WizardPageBase3 Then
      If pnlInfiltration.Changed AndAlso MsgBox("Unapplied changes have been made on the infiltration editor." & vbCrLf & "Apply changes?", MsgBoxStyle.YesNo, "Warning") = MsgBoxResult.Yes Then
        pnlInfiltration.ApplyChanges()
      Else
        pnlInfiltration.Changed = False
      End If
    End If
  End Sub

End Class

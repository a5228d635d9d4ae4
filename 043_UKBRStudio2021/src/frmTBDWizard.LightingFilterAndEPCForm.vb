' Drives the lighting tab and the EPC data tabs of the wizard form. On the lighting side,
' selecting zone nodes in tvaLighting loads them into pnlLighting, and typing in txtLightingFilter
' swaps the tree between the full lightingModelField and a flat lightingModelFilteredField of
' matching zones. The Excel export and import buttons collect every zone from the full model and
' hand them to ExportLightingToExcel or ImportLightingFromExcel. The zone-collecting code reads
' the model as flat or as group/sub-group/zone depending on whether cmbZGTFilter's EnumValue is
' -1. InitializeEPCForm copies frmMain.myProject.EPCData into the EPC controls, moves optional tab
' pages between tcBRUCKL and tcHidden according to DoEPCCalcs, and finally rebuilds the
' recommendations list.
Imports System.ComponentModel
Imports EDSL.Controls
Imports UKBRData2021
Imports System.IO
Imports System.Text.RegularExpressions
Imports EDSL.Controls.Grid
Imports EDSL.Controls.Tree

Partial Public Class frmTBDWizard
    Inherits Form

    Private Sub tvaLighting_SelectionChanged(sender As Object, e As EventArgs) Handles tvaLighting.SelectionChanged

        ' Pending edits belong to the zones selected before this event, so they are applied before
        ' SetSelection swaps the panel to the new zones. Answering No, or having no pending edits,
        ' clears the flag so the old edits are dropped rather than carried over to the new
        ' selection.
        If pnlLighting.Changed AndAlso MsgBox("Unapplied changes have been made on the lighting editor." & vbCrLf & "Apply changes?", MsgBoxStyle.YesNo, "Warning") = MsgBoxResult.Yes Then
            pnlLighting.ApplyChanges()
        Else
            pnlLighting.Changed = False
        End If

        Dim selectedZones As New System.Collections.ObjectModel.Collection(Of Zone)
        For Each selectedNode As TreeNodeAdv In tvaLighting.SelectedNodes
            ' The exact type test skips group and sub-group nodes, so only zone nodes feed the
            ' editor. The node's Tag is the model node, and that node's tag holds the Zone.
            If selectedNode.Tag.GetType() Is GetType(LightingZoneNode) Then
                selectedZones.Add(CType(selectedNode.Tag.tag, Zone))
            End If
        Next

        ' When nothing but group nodes (or nothing at all) is selected, the editor half of the
        ' splitter is hidden instead of showing an empty panel.
        If selectedZones.Count = 0 Then
            SplitContainer1.Panel2Collapsed = True
            Exit Sub
        End If

        SplitContainer1.Panel2Collapsed = False
        pnlLighting.SetSelection(selectedZones)

    End Sub

    Private Sub txtLightingFilter_TextChanged(sender As Object, e As EventArgs) Handles txtLightingFilter.TextChanged
        CheckLightingTextFilter()
    End Sub

    ''' <summary>
    ''' Returns the original zone nodes of the full model whose name contains the given text
    ''' anywhere, ignoring case. Regex.Escape makes the text match literally, so "Rm.1" does not
    ''' also match "Rm21". For example, "off" matches both "Office 1" and "Back Office".
    ''' </summary>
    Private Function FilterUsingString(str As String) As Collection

        Dim filterText As String = str
        Dim filterItem As ComboItem = CType(cmbZGTFilter.SelectedItem, ComboItem)
        Dim foundNodes As New Collection

        ' EnumValue -1 means the model holds zone nodes directly at the top level. Any other value
        ' means each top node is a group containing sub-groups that contain the zones. The typed
        ' For Each loops cast every node, so a model whose shape does not match the combo throws
        ' InvalidCastException.
        If filterItem.EnumValue = -1 Then
            For Each zoneNode As LightingZoneNode In lightingModelField.Nodes
                Dim zoneNameMatcher As New Regex(Regex.Escape(filterText), RegexOptions.IgnoreCase)
                If zoneNameMatcher.IsMatch(zoneNode.Zone.Name) Then
                    foundNodes.Add(zoneNode)
                End If
            Next
        Else
            For Each groupNode As Node In lightingModelField.Nodes
                For Each subGroupNode As Node In groupNode.Nodes
                    For Each zoneNode As LightingZoneNode In subGroupNode.Nodes
                        Dim zoneNameMatcher As New Regex(Regex.Escape(filterText), RegexOptions.IgnoreCase)
                        If zoneNameMatcher.IsMatch(zoneNode.Zone.Name) Then
                            foundNodes.Add(zoneNode)
                        End If
                    Next
                Next
            Next
        End If

        Return foundNodes

    End Function

    ''' <summary>
    ''' Builds a flat list in lightingModelFilteredField with a new LightingZoneNode for each match,
    ''' wrapping the same Zone, so the full model's nodes and grouping are left untouched. The model
    ''' is only reassigned when at least one zone matched. With no matches, a tree already showing
    ''' the full model keeps it, but a tree showing the filtered model is now empty because that
    ''' model was just cleared.
    ''' </summary>
    Private Sub FilterTreeView(foundZoneNodes As Collection)

        lightingModelFilteredField.Nodes.Clear()

        Dim newNode As LightingZoneNode
        For Each foundNode As LightingZoneNode In foundZoneNodes
            newNode = New LightingZoneNode(foundNode.Zone)
            newNode.Image = imgList.Images("zone")
            lightingModelFilteredField.Nodes.Add(newNode)
        Next

        If lightingModelFilteredField.Nodes.Count > 0 Then
            tvaLighting.Model = lightingModelFilteredField
        End If

        tvaLighting.ExpandAll()

    End Sub

    ''' <summary>
    ''' Called on every keystroke in txtLightingFilter. Clearing the text restores the full,
    ''' possibly grouped, model. Any other text rebuilds the filtered list from scratch.
    ''' </summary>
    Private Sub CheckLightingTextFilter()

        If txtLightingFilter.Text = "" Then
            tvaLighting.Model = lightingModelField
            tvaLighting.ExpandAll()
            Exit Sub
        End If

        FilterTreeView(FilterUsingString(txtLightingFilter.Text))

    End Sub

    ''' <summary>
    ''' Exports every zone in the full model, whatever the filter text shows.
    ''' ExportLightingDataToExcel returns the path of the written workbook, which is first opened
    ''' with the shell's associated program.
    ''' </summary>
    Private Sub tsButtonLightingExcelOutput_Click(sender As Object, e As EventArgs) Handles tsButtonLightingExcelOutput.Click

        Try
            Dim filterItem As ComboItem = CType(cmbZGTFilter.SelectedItem, ComboItem)
            Dim zones As New List(Of Zone)
            Dim exportFileName As String

            ' Same flat-versus-grouped walk as FilterUsingString, keyed on the same combo value.
            If filterItem.EnumValue = -1 Then
                For Each zoneNode As LightingZoneNode In lightingModelField.Nodes
                    zones.Add(zoneNode.Zone)
                Next
            Else
                For Each groupNode As Node In lightingModelField.Nodes
                    For Each subGroupNode As Node In groupNode.Nodes
                        For Each zoneNode As LightingZoneNode In subGroupNode.Nodes
                            zones.Add(zoneNode.Zone)
                        Next
                    Next
                Next
            End If

            exportFileName = New ExportLightingToExcel().ExportLightingDataToExcel(zones)

            ' If the shell cannot open the workbook, the user is offered a location instead, and
            ' the generated file is copied there, overwriting any existing file. Cancelling the
            ' dialog ends silently.
            Try
                Process.Start(exportFileName)
            Catch startEx As Exception
                Dim saveDialog As New SaveFileDialog
                saveDialog.Filter = "Excel Files | *.xlsx"
                saveDialog.DefaultExt = ".xlsx"
                If saveDialog.ShowDialog() = DialogResult.OK Then
                    Dim savedFileName As String = saveDialog.FileName
                    File.Copy(exportFileName, saveDialog.FileName, True)
                    MessageBox.Show(String.Format("Lighting data saved to {0}", savedFileName))
                End If
            End Try

        Catch ex As Exception
            ' The outer handler catches failures from collecting zones, from the export itself,
            ' and from the fallback copy.
            MessageBox.Show(String.Format("Lighting data could not be exported to Excel. If this issue persists and Excel is installed on this machine please contact support. [{0}]", ex.Message), "Error", MessageBoxButtons.OK, MessageBoxIcon.Hand)
        End Try

    End Sub

    ''' <summary>
    ''' Reads an .xlsx chosen by the user and applies it to the zones of the full model. Any rows
    ''' the importer reports back are shown in a feedback window; otherwise a success message
    ''' appears.
    ''' </summary>
    Private Sub tsButtonLightingExcelInput_Click(sender As Object, e As EventArgs) Handles tsButtonLightingExcelInput.Click

        Try
            Dim filterItem As ComboItem = CType(cmbZGTFilter.SelectedItem, ComboItem)
            Dim zones As New List(Of Zone)
            Dim openDialog As OpenFileDialog
            Dim importFileName As String
            Dim feedback As IEnumerable(Of ImportLightingFromExcelFeedback)

            ' Zones are gathered before the dialog opens, using the same walk as the export, so
            ' both buttons work on the same zone set.
            If filterItem.EnumValue = -1 Then
                For Each zoneNode As LightingZoneNode In lightingModelField.Nodes
                    zones.Add(zoneNode.Zone)
                Next
            Else
                For Each groupNode As Node In lightingModelField.Nodes
                    For Each subGroupNode As Node In groupNode.Nodes
                        For Each zoneNode As LightingZoneNode In subGroupNode.Nodes
                            zones.Add(zoneNode.Zone)
                        Next
                    Next
                Next
            End If

            openDialog = New OpenFileDialog
            openDialog.Filter = "Excel Files (*.xlsx)|*.xlsx"
            If openDialog.ShowDialog() <> DialogResult.OK Then
                Exit Sub
            End If

            importFileName = openDialog.FileName
            ' The dialog can return a path that no longer exists by the time it is read, so this
            ' is checked before handing it to the importer.
            If Not File.Exists(importFileName) Then
                MessageBox.Show("Could not find file " & importFileName)
                Exit Sub
            End If

            feedback = New ImportLightingFromExcel().ImportLightingDataFromExcel(importFileName, zones)

            If feedback.Count() > 0 Then
                ' The cast only succeeds when the importer's result is actually a List; any other
                ' enumerable throws here, and the outer handler reports it as an import failure.
                ' The feedback form is shown modeless, so the wizard stays usable while it is
                ' open.
                Dim feedbackForm As New frmLightingImportFeedback(CType(feedback, List(Of ImportLightingFromExcelFeedback)))
                feedbackForm.Show()
            Else
                MessageBox.Show("Lighting data successfully imported.")
            End If

        Catch ex As Exception
            ' Any exception from the walk, the importer or the feedback form ends here with its
            ' message shown.
            MessageBox.Show(String.Format("Lighting data could not be imported; {0}", ex.Message), "Error", MessageBoxButtons.OK, MessageBoxIcon.Hand)
        End Try

    End Sub

#Region "Construction Tab"

    ''' <summary>
    ''' Loads the saved EPC data into every control on the EPC tabs. It can be called more than
    ''' once: each combo is cleared and refilled, and tab pages are only moved when their current
    ''' parent differs. Text boxes fed from optional strings are only written when the stored value
    ''' is non-empty, so otherwise they keep whatever text they held before.
    ''' </summary>
    Public Sub InitializeEPCForm()

        Dim myEPC As EPC = frmMain.myProject.EPCData

        Dim dummy = tcBRUCKL.Handle ' need to call handle so TabPages is populated

        ' A TabPage has a single parent, so adding it to tcHidden's collection takes it off
        ' tcBRUCKL, and inserting it back moves it again. Index 0 keeps the general tab first. The
        ' Parent checks stop a repeated call from inserting a page twice.
        If frmMain.myProject.Building.DoEPCCalcs() Then
            'remove it from hidden tab control if required
            If TabGeneral.Parent IsNot tcBRUCKL Then
                tcBRUCKL.TabPages.Insert(0, TabGeneral)
            End If
        Else
            'add it to hidden tab control if not required
            If TabGeneral.Parent IsNot tcHidden Then tcHidden.TabPages.Add(TabGeneral)
        End If

        'set current values for EPC data (s63)
        If myEPC.GENERAL.B_INSP_DATE <> #12:00:00 AM# Then
            ' A time-only date literal is midnight on 1 January of year 1, the default Date value,
            ' so it marks a date that was never set. The picker's previous value is kept in that
            ' case, since the picker cannot hold a value that early.
            dtpInspectionDate.Value = myEPC.GENERAL.B_INSP_DATE
        End If

        'language combobox
        cmbLanguage.Items.Clear()
        Dim iel As Integer
        Dim cif As ComboItem
        ' Each combo below follows one pattern: add a ComboItem for each enum value in a fixed
        ' integer range, labelled by the matching ToString helper, then select the item whose
        ' EnumValue equals the stored value. Clearing the items resets the selection, so a stored
        ' value outside the range leaves the combo with no selection.
        For iel = 0 To 1
            cif = New ComboItem(iel, EPC_LANGUAGEToString(CType(iel, epcLanguage)))
            cmbLanguage.Items.Add(cif)
        Next
        For iel = 0 To cmbLanguage.Items.Count - 1
            If CType(cmbLanguage.Items(iel), ComboItem).EnumValue = myEPC.bw.EPC_LANGUAGE Then
                cmbLanguage.SelectedIndex = iel
            End If
        Next

        'transaction type combobox
        cmbTransactionType.Items.Clear()
        Dim i As Integer
        Dim ci As ComboItem
        For i = 0 To 5
            ci = New ComboItem(i, TRANSACTION_TYPEToString(CType(i, epcTransactionType)))
            cmbTransactionType.Items.Add(ci)
        Next
        ' Value 6 is only offered for Scotland. A stored 6 on any other building matches none of
        ' items 0 to 5, so the combo stays unselected.
        If frmMain.myProject.Building.Country = CountryType.Scotland Then
            'S63 includes EPC with acc
            Dim ciTT As New ComboItem(6, TRANSACTION_TYPEToString(CType(6, epcTransactionType)))
            cmbTransactionType.Items.Add(ciTT)
        End If
        For i = 0 To cmbTransactionType.Items.Count - 1
            If CType(cmbTransactionType.Items(i), ComboItem).EnumValue = myEPC.bw.TRANSACTION_TYPE Then
                cmbTransactionType.SelectedIndex = i
            End If
        Next

        'main heating fuel
        cmbMainHeatingFuel.Items.Clear()
        Dim imhf As Integer
        Dim cimhf As ComboItem
        For imhf = 0 To 13
            cimhf = New ComboItem(imhf, MAIN_FUEL_TYPEToString(CType(imhf, epcFuelType)))
            cmbMainHeatingFuel.Items.Add(cimhf)
        Next
        For imhf = 0 To cmbMainHeatingFuel.Items.Count - 1
            If CType(cmbMainHeatingFuel.Items(imhf), ComboItem).EnumValue = myEPC.bw.MAIN_FUEL_TYPE Then
                cmbMainHeatingFuel.SelectedIndex = imhf
            End If
        Next

        'building environment
        cmbBuildingEnvironment.Items.Clear()
        Dim ibe As Integer
        Dim cibe As ComboItem
        For ibe = 0 To 5
            cibe = New ComboItem(ibe, BUILDING_ENVIRONMENTToString(CType(ibe, epcBuildingEnvironment)))
            cmbBuildingEnvironment.Items.Add(cibe)
        Next
        For ibe = 0 To cmbBuildingEnvironment.Items.Count - 1
            If CType(cmbBuildingEnvironment.Items(ibe), ComboItem).EnumValue = myEPC.bw.BUILDING_ENVIRONMENT Then
                cmbBuildingEnvironment.SelectedIndex = ibe
            End If
        Next

        'index type combobox
        cmbIndexType.Items.Clear()
        Dim iit As Integer
        Dim ciit As ComboItem
        For iit = 0 To 1
            ciit = New ComboItem(iit, INDEX_TYPEToString(CType(iit, epcIndexType)))
            cmbIndexType.Items.Add(ciit)
        Next
        For iit = 0 To cmbIndexType.Items.Count - 1
            If CType(cmbIndexType.Items(iit), ComboItem).EnumValue = myEPC.bw.INDEX_TYPE Then
                cmbIndexType.SelectedIndex = iit
            End If
        Next

        'Dwelling Type combo
        cmbContextType.Items.Clear()
        Dim ict As Integer
        Dim cict As ComboItem
        For ict = 0 To 1
            cict = New ComboItem(ict, CONTEXT_TYPEToString(CType(ict, epcContextType)))
            cmbContextType.Items.Add(cict)
        Next
        For ict = 0 To cmbContextType.Items.Count - 1
            If CType(cmbContextType.Items(ict), ComboItem).EnumValue = myEPC.bw.CONTEXT_TYPE Then
                cmbContextType.SelectedIndex = ict
            End If
        Next

        'NOS level combobox
        cmbNOSLevel.Items.Clear()
        Dim inos As Integer
        Dim cinos As ComboItem
        ' This range starts at 1, so item positions and values differ by one. Matching compares
        ' EnumValue, not the index: a stored 2 selects index 1.
        For inos = 1 To 3
            cinos = New ComboItem(inos, NOS_LEVELToString(CType(inos, epcNOSLevel)))
            cmbNOSLevel.Items.Add(cinos)
        Next
        For inos = 0 To cmbNOSLevel.Items.Count - 1
            If CType(cmbNOSLevel.Items(inos), ComboItem).EnumValue = myEPC.bw.NOS_LEVEL Then
                cmbNOSLevel.SelectedIndex = inos
            End If
        Next

        'S63 Action Plan
        If frmMain.myProject.Building.Country = CountryType.Scotland Then
            GroupBoxS63ActionPlan.Visible = True
            CBS63APheatingcontrols.Checked = frmMain.myProject.S63APData.TickedHeatingControls
            CBS63APtankinsulation.Checked = frmMain.myProject.S63APData.TickedUninsulatedWaterTank
            CBS63APloftaccess.Checked = frmMain.myProject.S63APData.TickedRoofSpaceAccess
            CBS63APoldboiler.Checked = frmMain.myProject.S63APData.TickedOldBoiler
            TBS63carbon.Text = frmMain.myProject.S63APData.PrescriptiveCarbon
            TBS63energy.Text = frmMain.myProject.S63APData.PrescriptiveEnergy
            lblSTER2002.Visible = True
            txtSTER2002.Visible = True
            txtSTER2002.Text = myEPC.bw.S_TER_2002
            txtSTER2002.Text = myEPC.bw.S_TER_2002
            lblPotentialCO2.Visible = True
            txtPotentialCO2.Visible = True
            txtPotentialCO2.Text = myEPC.bw.PER
            lblEnglandEPCRating.Visible = True
            cbEnglandEPCRating.Visible = True
            ' -7777 is the stored value for no rating. The box is ticked for any other value, and
            ' the text box only shows when ticked, although its text is set either way.
            cbEnglandEPCRating.Checked = Not (myEPC.bw.S_ENG_EPC_RATING = -7777)
            txtEnglandEPCRating.Visible = cbEnglandEPCRating.Checked
            txtEnglandEPCRating.Text = myEPC.bw.S_ENG_EPC_RATING
        Else
            GroupBoxS63ActionPlan.Visible = False
            lblSTER2002.Visible = False
            txtSTER2002.Visible = False
            ' Outside Scotland the field is hidden but reset to "0" rather than left with a
            ' previous project's text.
            txtSTER2002.Text = "0"
            lblPotentialCO2.Visible = False
            txtPotentialCO2.Visible = False
            lblEnglandEPCRating.Visible = False
            cbEnglandEPCRating.Visible = False
            txtEnglandEPCRating.Visible = False
        End If

        'Certificate Issuer Details

        txtAddress0.Text = myEPC.GENERAL.B_ADDRESS_0
        txtAddress1.Text = myEPC.GENERAL.B_ADDRESS_1
        txtAddress2.Text = myEPC.GENERAL.B_ADDRESS_2
        txtAddress3.Text = myEPC.GENERAL.B_ADDRESS_3
        txtProjCity.Text = myEPC.GENERAL.B_ADDRESS_4
        txtProjPostcode.Text = myEPC.GENERAL.B_ADDRESS_5

        ' The property reference controls and the code checkbox below are only shown for buildings
        ' where DoEPCCalcs is true, while their values are still loaded regardless.
        If frmMain.myProject.Building.DoEPCCalcs Then
            txtPropertyRef.Visible = True
            lblPropertyRef.Visible = True
        Else
            txtPropertyRef.Visible = False
            lblPropertyRef.Visible = False
        End If

        If Not String.IsNullOrEmpty(myEPC.GENERAL.UPRN) Then
            txtPropertyRef.Text = myEPC.GENERAL.UPRN
        End If

        If frmMain.myProject.Building.DoEPCCalcs Then
            chkEPCgenkey.Enabled = True
            chkEPCgenkey.Visible = True
        Else
            chkEPCgenkey.Enabled = False
            chkEPCgenkey.Visible = False
        End If
        chkEPCgenkey.Checked = myEPC.HaveEAC

        If Not String.IsNullOrEmpty(myEPC.EPCGEN_EAC) Then
            txtEPCgenCode.Text = myEPC.EPCGEN_EAC
        End If

        '9 txtCertEmail

        If Not String.IsNullOrEmpty(myEPC.GENERAL.C_EMAIL) Then
            txtCertEmail.Text = myEPC.GENERAL.C_EMAIL
        End If

        '10 txtAccreditationScheme

        If Not String.IsNullOrEmpty(myEPC.GENERAL.C_ACCRED_SCHEME) Then
            txtAccreditationScheme.Text = myEPC.GENERAL.C_ACCRED_SCHEME
        End If

        '11 txtAccreditationSchemeWeb

        If Not String.IsNullOrEmpty(myEPC.GENERAL.C_PROTOCOL_ORG_WEB) Then
            txtAccreditationSchemeWeb.Text = myEPC.GENERAL.C_PROTOCOL_ORG_WEB
        End If

        '12 txtAssesorNumber

        If Not String.IsNullOrEmpty(myEPC.GENERAL.C_REG_NUMBER) Then
            ' The registration number is always shown upper-cased, whatever case it was stored in.
            txtAssesorNumber.Text = UCase(myEPC.GENERAL.C_REG_NUMBER)
        End If

        '13 cmbQualifications

        'qualifications combobox
        cmbQualifications.Items.Clear()
        Dim iq As Integer
        Dim ciq As ComboItem
        For iq = 0 To 2
            ciq = New ComboItem(iq, C_QUALIFICATIONSToString(CType(iq, epcQualifications)))
            cmbQualifications.Items.Add(ciq)
        Next
        For iq = 0 To cmbQualifications.Items.Count - 1
            If CType(cmbQualifications.Items(iq), ComboItem).EnumValue = myEPC.GENERAL.C_QUALIFICATIONS Then
                cmbQualifications.SelectedIndex = iq
            End If
        Next

        '14 txtEmployerName

        If Not String.IsNullOrEmpty(myEPC.GENERAL.C_EMP_TRAD_NAME) Then
            txtEmployerName.Text = myEPC.GENERAL.C_EMP_TRAD_NAME
        End If

        '15 txtEmployerAddress

        If Not String.IsNullOrEmpty(myEPC.GENERAL.C_EMP_TRAD_ADDRESS) Then
            txtEmployerAddress.Text = myEPC.GENERAL.C_EMP_TRAD_ADDRESS
        End If

        '17 cmbRelatedPartyDisclosure

        'EPC related party disclosure combobox
        cmbRelatedPartyDisclosure.Items.Clear()
        Dim ie As Integer
        Dim cie As ComboItem
        For ie = 0 To 11
            cie = New ComboItem(ie, C_REL_PART_DISCToString(CType(ie, epcRelPartDisc)))
            cmbRelatedPartyDisclosure.Items.Add(cie)
        Next
        For ie = 0 To cmbRelatedPartyDisclosure.Items.Count - 1
            If CType(cmbRelatedPartyDisclosure.Items(ie), ComboItem).EnumValue = myEPC.GENERAL.C_REL_PART_DISC Then
                cmbRelatedPartyDisclosure.SelectedIndex = ie
            End If
        Next
        '18 txtInsurer

        If Not String.IsNullOrEmpty(myEPC.GENERAL.C_INSURER) Then
            txtInsurer.Text = myEPC.GENERAL.C_INSURER
        End If

        '19 txtInsurancePolicyNumber

        If Not String.IsNullOrEmpty(myEPC.GENERAL.C_INS_POL_NUMBER) Then
            txtInsurancePolicyNumber.Text = myEPC.GENERAL.C_INS_POL_NUMBER
        End If

        '20 txtInsurancePILimit

        If Not String.IsNullOrEmpty(myEPC.GENERAL.C_INS_PI_LIMIT) Then
            txtInsurancePILimit.Text = myEPC.GENERAL.C_INS_PI_LIMIT
        End If

        '21 dtpInsuranceStartDate

        If myEPC.GENERAL.C_INS_EFF_DATE <> #12:00 AM# Then
            ' Unset insurance dates default to a one-year span starting today, so a new project
            ' shows a plausible period instead of a blank.
            dtpInsuranceStartDate.Value = myEPC.GENERAL.C_INS_EFF_DATE
        Else
            dtpInsuranceStartDate.Value = Date.Today
        End If

        '22 dtpInsuranceExpiryDate

        If myEPC.GENERAL.C_INS_EXP_DATE <> #12:00 AM# Then
            dtpInsuranceExpiryDate.Value = myEPC.GENERAL.C_INS_EXP_DATE
        Else
            dtpInsuranceExpiryDate.Value = Today.AddYears(1)
        End If

        ' Same move-between-controls logic as TabGeneral. Index 4 assumes at least four pages
        ' already precede it in tcBRUCKL; otherwise Insert throws.
        If frmMain.myProject.Building.DoEPCCalcs Then
            If TabAirConditioningQuestionaire.Parent IsNot tcBRUCKL Then
                tcBRUCKL.TabPages.Insert(4, TabAirConditioningQuestionaire)
            End If
        Else
            If TabAirConditioningQuestionaire.Parent IsNot tcHidden Then
                tcHidden.TabPages.Add(TabAirConditioningQuestionaire)
            End If
        End If

        'air conditioning questionnaire
        '[Management.Air Conditioning]
        '1 cmbAirCon
        '2 cmbRatedOutput
        '3  txtExactTotalRatedOutput
        '4 cmbAirConInspection

        'set current AC values for EPC (s63)
        If myEPC.AIR_CON_QUESTIONNAIRE Is Nothing Then
            ' Created before the air-conditioning combos below read their stored values from it,
            ' so those reads do not hit a missing object.
            frmMain.myProject.EPCData.AIR_CON_QUESTIONNAIRE = New EPC_AIR_CON_QUESTIONNAIRE
        End If

        'Air conditioning combobox
        cmbAirCon.Items.Clear()
        Dim iac As Integer
        Dim ciac As ComboItem
        For iac = 0 To 1
            ciac = New ComboItem(iac, AIR_CON_INSTALLEDToString(CType(iac, epcAirConInstalled)))
            cmbAirCon.Items.Add(ciac)
        Next
        For iac = 0 To cmbAirCon.Items.Count - 1
            If CType(cmbAirCon.Items(iac), ComboItem).EnumValue = myEPC.AIR_CON_QUESTIONNAIRE.AIR_CON_INSTALLED Then
                cmbAirCon.SelectedIndex = iac
            End If
        Next

        'Ratedoutput combobox
        cmbRatedOutput.Items.Clear()
        Dim iRO As Integer
        Dim ciRO As ComboItem
        For iRO = 0 To 3
            ciRO = New ComboItem(iRO, AIR_CON_KWToString(CType(iRO, epcAirConKw)))
            cmbRatedOutput.Items.Add(ciRO)
        Next
        For iRO = 0 To cmbRatedOutput.Items.Count - 1
            If CType(cmbRatedOutput.Items(iRO), ComboItem).EnumValue = myEPC.AIR_CON_QUESTIONNAIRE.AIR_CON_KW Then
                cmbRatedOutput.SelectedIndex = iRO
            End If
        Next

        ' The "R" round-trip format writes the number so it can be parsed back to the same value
        ' when the field is saved.
        txtExactTotalRatedOutput.Text = String.Format("{0:R}", myEPC.AIR_CON_QUESTIONNAIRE.AIR_CON_KW_EXACT)

        cmbAirConInspection.Items.Clear()
        Dim jai As Integer
        Dim cjai As ComboItem
        For jai = 0 To 4
            cjai = New ComboItem(jai, AIR_CON_INSPECTIONToString(CType(jai, epcAirConInspection)))
            cmbAirConInspection.Items.Add(cjai)
        Next
        For jai = 0 To cmbAirConInspection.Items.Count - 1
            If CType(cmbAirConInspection.Items(jai), ComboItem).EnumValue = myEPC.AIR_CON_QUESTIONNAIRE.AIR_CON_INSPECTION Then
                cmbAirConInspection.SelectedIndex = jai
            End If
        Next

        ' Index 5 places the recommendations tab straight after the air-conditioning questionnaire
        ' inserted above.
        If frmMain.myProject.Building.DoEPCCalcs Then
            If TabRecommendations.Parent IsNot tcBRUCKL Then
                tcBRUCKL.TabPages.Insert(5, TabRecommendations)
            End If
        Else
            If TabRecommendations.Parent IsNot tcHidden Then
                tcHidden.TabPages.Add(TabRecommendations)
            End If
        End If

        'repopulate recommendations
        PopulateRecommendationsList()

    End Sub

    ''' <summary>
    ''' Rebuilds the list view from scratch out of the project's recommendation collection, so
    ''' repeated calls do not duplicate rows. Each row's Tag holds its recommendation object, so
    ''' other handlers can get the data back from a selected row. Columns run code, description,
    ''' energy impact, CO2 impact, payback and comment.
    ''' </summary>
    Private Sub PopulateRecommendationsList()

        lvwRecommendations.Items.Clear()

        For Each myRecommendation In frmMain.myProject.EPCData.RECOMMENDATIONCol
            Dim listitem As New ListViewItem
            listitem.Tag = myRecommendation
            ' A new ListViewItem already has one sub-item for its own text, so this sets the first
            ' column. Each later Add appends the next column in order.
            listitem.SubItems(0).Text = RecommendationCodeToCodeString(myRecommendation.CODE)
            ' This code carries its own free text, so the stored text is shown instead of the
            ' standard description for the code.
            If myRecommendation.CODE = epcRecommendationCode.None_OtherNBS_IT Then
                listitem.SubItems.Add(myRecommendation.REC_TEXT)
            Else
                listitem.SubItems.Add(RecommendationCodeToString(myRecommendation.CODE))
            End If
            listitem.SubItems.Add(RecommendationImpactToString(myRecommendation.ENERGY_IMPACT))
            listitem.SubItems.Add(RecommendationImpactToString(myRecommendation.CO2_IMPACT))
            listitem.SubItems.Add(RecommendationPaybackToString(myRecommendation.PAY_BACK))
            listitem.SubItems.Add(myRecommendation.REC_COMMENT)
            listitem.ImageIndex = 5
            lvwRecommendations.Items.Add(listitem)
        Next

    End Sub

#End Region

End Class

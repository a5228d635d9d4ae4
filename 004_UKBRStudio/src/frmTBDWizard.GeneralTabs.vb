' Event handlers for the wizard's general tabs. They copy control values into the shared project
' model on frmMain.myProject (EPCData, BRUKLData and Building) as soon as the user leaves a field
' or changes a selection. Certifier and employer details are also saved to and loaded from
' per-user registry subkeys, and loading pushes each value into both the control and the model.
' The same form also manages the recommendations list through frmEditRecommendation, builds the
' source-set trees for reference-building type and infiltration editing, and starts a source TBD
' import after checking for unchanged files and existing run results.
Imports System.Math
Imports System.IO
Imports UKBRData
Imports EDSL.Controls
Imports EDSL.Controls.Tree

Partial Public Class frmTBDWizard
    Inherits System.Windows.Forms.Form

#Region "General Tab"

#Region "Project Tab"
    ''' <summary>
    ''' The assessor number is always uppercased, here, when saving to the registry and when loading
    ''' from it, so the project copy and the registry copy match in case.
    ''' </summary>
    Private Sub txtAssesorNumber_LostFocus(sender As Object, e As System.EventArgs) Handles txtAssesorNumber.LostFocus
        frmMain.myProject.EPCData.GENERAL.C_REG_NUMBER = UCase(txtAssesorNumber.Text)
    End Sub
    ''' <summary>
    ''' Normalises the property reference before storing it. All hyphens are removed, and if exactly
    ''' 20 characters remain they are regrouped into five blocks of four. For example
    ''' "ABCD1234EFGH5678IJKL" or "ABCD-12-34EFGH5678IJKL" both become "ABCD-1234-EFGH-5678-IJKL".
    ''' Any other length is stored exactly as typed, with its original hyphens.
    ''' </summary>
    Private Sub txtPropertyRef_LostFocus(sender As Object, e As System.EventArgs) Handles txtPropertyRef.LostFocus
        Dim UPRNStr As String
        UPRNStr = txtPropertyRef.Text
        Dim Temp As String = UPRNStr
        Temp = Temp.Replace("-", "")
        If Temp.Length = 20 Then
            ' Hyphens are inserted from the highest index down so that each insert does not shift
            ' the positions of the ones still to come; inserting at 4 first would push the later
            ' targets one character to the right.
            Temp = Temp.Insert(16, "-")
            Temp = Temp.Insert(12, "-")
            Temp = Temp.Insert(8, "-")
            Temp = Temp.Insert(4, "-")
            txtPropertyRef.Text = Temp
            UPRNStr = Temp
        End If
        ' The model receives the regrouped text only in the 20-character case; otherwise it
        ' receives the raw textbox text.
        frmMain.myProject.EPCData.GENERAL.UPRN = UPRNStr
    End Sub
    Private Sub txtAddress0_LostFocus(sender As Object, e As System.EventArgs) Handles txtAddress0.LostFocus
        frmMain.myProject.EPCData.GENERAL.B_ADDRESS_0 = txtAddress0.Text
    End Sub
    Private Sub txtAddress1_LostFocus(sender As Object, e As System.EventArgs) Handles txtAddress1.LostFocus
        frmMain.myProject.EPCData.GENERAL.B_ADDRESS_1 = txtAddress1.Text
    End Sub
    Private Sub txtAddress2_LostFocus(sender As Object, e As System.EventArgs) Handles txtAddress2.LostFocus
        frmMain.myProject.EPCData.GENERAL.B_ADDRESS_2 = txtAddress2.Text
    End Sub
    Private Sub txtAddress3_LostFocus(sender As Object, e As System.EventArgs) Handles txtAddress3.LostFocus
        frmMain.myProject.EPCData.GENERAL.B_ADDRESS_3 = txtAddress3.Text
    End Sub
    Private Sub txtProjCity_LostFocus(sender As Object, e As System.EventArgs) Handles txtProjCity.LostFocus
        frmMain.myProject.EPCData.GENERAL.B_ADDRESS_4 = txtProjCity.Text
    End Sub
    Private Sub txtProjPostcode_LostFocus(sender As Object, e As System.EventArgs) Handles txtProjPostcode.LostFocus
        frmMain.myProject.EPCData.GENERAL.B_ADDRESS_5 = txtProjPostcode.Text
    End Sub

#End Region


#End Region

#Region "Certifier Tab"

    ''' <summary>
    ''' Writes the certifier fields to the CertifierDetails subkey of the per-user application
    ''' registry key; CreateSubKey opens the key if it already exists. Saving touches only the
    ''' registry, not the project model.
    ''' </summary>
    Private Sub btnSaveCertifierDetails_Click(sender As Object, e As System.EventArgs) Handles btnSaveCertifierDetails.Click
        Dim rkey As Microsoft.Win32.RegistryKey
        rkey = Application.UserAppDataRegistry.CreateSubKey("CertifierDetails")
        ' A Boolean passed to SetValue is stored as its string form, and the load handler relies
        ' on VB's implicit conversion to turn it back into a Boolean for Checked.
        rkey.SetValue("HasEPCgenKey", chkEPCgenkey.Checked)
        rkey.SetValue("EPCgenCode", txtEPCgenCode.Text)
        rkey.SetValue("Name", txtCertName.Text)
        rkey.SetValue("Telephone", txtCertTelephone.Text)
        rkey.SetValue("Address", txtCertAddress.Text)
        rkey.SetValue("City", txtCertCity.Text)
        rkey.SetValue("Postcode", txtCertPostcode.Text)
        rkey.SetValue("AccreditationScheme", txtAccreditationScheme.Text)
        rkey.SetValue("AssessorNumber", UCase(txtAssesorNumber.Text))
        rkey.Close()

    End Sub

    ''' <summary>
    ''' Reads each certifier value with an empty or False default when the name is missing, so a
    ''' first run with no saved details simply clears the fields. Setting a control's Text in code
    ''' raises no LostFocus, so each value is also assigned to the model explicitly. The EPCgen flag
    ''' and code go to EPCData, contact details to BRUKLData.General, and scheme and assessor number
    ''' to EPCData.GENERAL.
    ''' </summary>
    Private Sub btnLoadCertifierDetails_Click(sender As Object, e As System.EventArgs) Handles btnLoadCertifierDetails.Click
        Dim rkey As Microsoft.Win32.RegistryKey
        rkey = Application.UserAppDataRegistry.CreateSubKey("CertifierDetails")
        chkEPCgenkey.Checked = rkey.GetValue("HasEPCgenKey", False)
        frmMain.myProject.EPCData.HaveEAC = chkEPCgenkey.Checked
        txtEPCgenCode.Text = rkey.GetValue("EPCgenCode", "")
        frmMain.myProject.EPCData.EPCGEN_EAC = txtEPCgenCode.Text
        txtCertName.Text = rkey.GetValue("Name", "")
        frmMain.myProject.BRUKLData.General.C_NAME = txtCertName.Text
        txtCertTelephone.Text = rkey.GetValue("Telephone", "")
        frmMain.myProject.BRUKLData.General.C_TELEPHONE = txtCertTelephone.Text
        txtCertAddress.Text = rkey.GetValue("Address", "")
        frmMain.myProject.BRUKLData.General.C_ADDRESS = txtCertAddress.Text
        txtCertCity.Text = rkey.GetValue("City", "")
        frmMain.myProject.BRUKLData.General.C_CITY = txtCertCity.Text
        txtCertPostcode.Text = rkey.GetValue("Postcode", "")
        frmMain.myProject.BRUKLData.General.C_POSTCODE = txtCertPostcode.Text
        txtAccreditationScheme.Text = rkey.GetValue("AccreditationScheme", "")
        frmMain.myProject.EPCData.GENERAL.C_ACCRED_SCHEME = txtAccreditationScheme.Text
        txtAssesorNumber.Text = UCase(rkey.GetValue("AssessorNumber", ""))
        frmMain.myProject.EPCData.GENERAL.C_REG_NUMBER = txtAssesorNumber.Text
        rkey.Close()
    End Sub


    ''' <summary>
    ''' The Finally block closes the key even if a parse or assignment below throws; the exception
    ''' still propagates to the caller.
    ''' </summary>
    Private Sub btnLoadEmployerDetails_Click(sender As System.Object, e As System.EventArgs) Handles btnLoadEmployerDetails.Click
        Dim rkey As Microsoft.Win32.RegistryKey
        rkey = Application.UserAppDataRegistry.CreateSubKey("EmployerDetails")
        Try
        txtEmployerName.Text = rkey.GetValue("EmployerName", "")
        frmMain.myProject.EPCData.GENERAL.C_EMP_TRAD_NAME = txtEmployerName.Text
        txtEmployerAddress.Text = rkey.GetValue("EmployerAddress", "")
        frmMain.myProject.EPCData.GENERAL.C_EMP_TRAD_ADDRESS = txtEmployerAddress.Text
        txtInsurer.Text = rkey.GetValue("Insurer", "")
        frmMain.myProject.EPCData.GENERAL.C_INSURER = txtInsurer.Text
        txtInsurancePolicyNumber.Text = rkey.GetValue("InsurancePolicyNumber", "")
        frmMain.myProject.EPCData.GENERAL.C_INS_POL_NUMBER = txtInsurancePolicyNumber.Text
        txtInsurancePILimit.Text = rkey.GetValue("InsurancePILimit", "")
        Dim piLimit As Integer = 0
        ' TryParse leaves piLimit at 0 when the stored text is empty or not a plain integer, for
        ' example "1,000,000" or "500k". The textbox still shows the raw text while the model gets
        ' 0.
        Integer.TryParse(txtInsurancePILimit.Text, piLimit)
        frmMain.myProject.EPCData.GENERAL.C_INS_PI_LIMIT = piLimit
        ' Dates are stored by the save handler using DateTime.ToString in the current culture and
        ' parsed back with DateTime.Parse, so loading expects the same culture as saving. The
        ' default string is used only when the value is absent.
        dtpInsuranceStartDate.Value = DateTime.Parse(rkey.GetValue("InsuranceStartDate", "01/01/2000 00:00:00"))
        frmMain.myProject.EPCData.GENERAL.C_INS_EFF_DATE = dtpInsuranceStartDate.Value
        dtpInsuranceExpiryDate.Value = DateTime.Parse(rkey.GetValue("InsuranceExpiryDate", "01/01/2000 00:00:00"))
        frmMain.myProject.EPCData.GENERAL.C_INS_EXP_DATE = dtpInsuranceExpiryDate.Value
        Finally
            rkey.Close()
        End Try
    End Sub

    ''' <summary>
    ''' The PI limit is saved as raw text rather than a number, so the load handler repeats the
    ''' integer parse every time.
    ''' </summary>
    Private Sub btnSaveEmployerDetails_Click(sender As System.Object, e As System.EventArgs) Handles btnSaveEmployerDetails.Click
        Dim rkey As Microsoft.Win32.RegistryKey
        rkey = Application.UserAppDataRegistry.CreateSubKey("EmployerDetails")
        rkey.SetValue("EmployerName", txtEmployerName.Text)
        rkey.SetValue("EmployerAddress", txtEmployerAddress.Text)
        rkey.SetValue("Insurer", txtInsurer.Text)
        rkey.SetValue("InsurancePolicyNumber", txtInsurancePolicyNumber.Text)
        rkey.SetValue("InsurancePILimit", txtInsurancePILimit.Text)
        rkey.SetValue("InsuranceStartDate", dtpInsuranceStartDate.Value.ToString)
        rkey.SetValue("InsuranceExpiryDate", dtpInsuranceExpiryDate.Value.ToString)
        rkey.Close()
    End Sub

#End Region

#Region "Recommendations Tab"
    ''' <summary>
    ''' The dialog edits its own RecommendationToEdit, and only on OK are its fields copied one by
    ''' one into a new EPC_RECOMMENDATION that is added to the project collection. The list is
    ''' rebuilt whether or not the dialog was accepted, and the dialog is disposed explicitly
    ''' because ShowDialog does not dispose the form on close.
    ''' </summary>
    Private Sub btnAddRec_Click(sender As System.Object, e As System.EventArgs) Handles btnAddRec.Click
        Dim rdg As New frmEditRecommendation
        If rdg.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Dim Rec As New EPC_RECOMMENDATION
            Rec.CATEGORY = rdg.RecommendationToEdit.CATEGORY
            Rec.CODE = rdg.RecommendationToEdit.CODE
            Rec.REC_SOURCE = rdg.RecommendationToEdit.REC_SOURCE
            Rec.REC_TEXT = rdg.RecommendationToEdit.REC_TEXT
            Rec.REC_COMMENT = rdg.RecommendationToEdit.REC_COMMENT
            Rec.ENERGY_IMPACT = rdg.RecommendationToEdit.ENERGY_IMPACT
            Rec.ENERGY_IMPACT_SC = rdg.RecommendationToEdit.ENERGY_IMPACT_SC
            Rec.CO2_IMPACT = rdg.RecommendationToEdit.CO2_IMPACT
            Rec.CO2_IMPACT_SC = rdg.RecommendationToEdit.CO2_IMPACT_SC
            Rec.PAY_BACK = rdg.RecommendationToEdit.PAY_BACK
            Rec.PAY_BACK_NUM = rdg.RecommendationToEdit.PAY_BACK_NUM
            Rec.PAY_BACK_SC = rdg.RecommendationToEdit.PAY_BACK_SC
            Rec.CO2_SAVE_POUND = rdg.RecommendationToEdit.CO2_SAVE_POUND
            Rec.CO2_SAVE_POUND_SC = rdg.RecommendationToEdit.CO2_SAVE_POUND_SC
            Rec.REF_OBJECT_TYPE = rdg.RecommendationToEdit.REF_OBJECT_TYPE
            Rec.REF_OBJECT = rdg.RecommendationToEdit.REF_OBJECT
            Rec.REF_OBJECT_ISBEM_ID = rdg.RecommendationToEdit.REF_OBJECT_ISBEM_ID
            frmMain.myProject.EPCData.RECOMMENDATIONCol.Add(Rec)
        End If
        PopulateRecommendationsList()
        rdg.Dispose()
    End Sub

    Private Sub btnEditRec_Click(sender As System.Object, e As System.EventArgs) Handles btnEditRec.Click
        EditRecommendation()
    End Sub

    ''' <summary>
    ''' Only the first selected item is edited. Its Tag is the recommendation object itself and is
    ''' handed to the dialog directly, so changes the dialog makes on it land in the project
    ''' collection without a copy step. The dialog result is not checked; the list is rebuilt either
    ''' way to show the current values.
    ''' </summary>
    Private Sub EditRecommendation()
        If lvwRecommendations.SelectedItems.Count <> 0 Then
            Dim rdg As New frmEditRecommendation
            Dim Rec As EPC_RECOMMENDATION
            Rec = lvwRecommendations.SelectedItems(0).Tag
            rdg.RecommendationToEdit = Rec
            rdg.ShowDialog()
            PopulateRecommendationsList()
            rdg.Dispose()
        End If
    End Sub

    Private Sub btnRemoveRec_Click(sender As System.Object, e As System.EventArgs) Handles btnRemoveRec.Click
        DeleteRecommendation()
    End Sub
    ''' <summary>
    ''' Removes by object reference, using the Tag of the first selected item, and asks for no
    ''' confirmation; the rebuilt list then drops the row.
    ''' </summary>
    Private Sub DeleteRecommendation()
        If lvwRecommendations.SelectedItems.Count <> 0 Then
            Dim Rec As EPC_RECOMMENDATION
            Rec = lvwRecommendations.SelectedItems(0).Tag
            frmMain.myProject.EPCData.RECOMMENDATIONCol.Remove(Rec)
            PopulateRecommendationsList()
        End If
    End Sub

    Private Sub lvwRecommendations_DoubleClick(sender As System.Object, e As System.EventArgs) Handles lvwRecommendations.DoubleClick
        EditRecommendation()
    End Sub

    ''' <summary>
    ''' sortColumn is a form-level field that remembers the last clicked column. Clicking a new
    ''' column starts ascending, and clicking the same column again toggles the order.
    ''' </summary>
    Private Sub lvwRecommendations_ColumnClick(sender As System.Object, e As System.Windows.Forms.ColumnClickEventArgs) Handles lvwRecommendations.ColumnClick
        If e.Column <> sortColumn Then
            ' Set the sort column to the new column.
            sortColumn = e.Column
            ' Set the sort order to ascending by default.
            lvwRecommendations.Sorting = Windows.Forms.SortOrder.Ascending
        Else
            ' Determine what the last sort order was and change it.
            If lvwRecommendations.Sorting = Windows.Forms.SortOrder.Ascending Then
                lvwRecommendations.Sorting = Windows.Forms.SortOrder.Descending
            Else
                lvwRecommendations.Sorting = Windows.Forms.SortOrder.Ascending
            End If
        End If
        ' Call the sort method to manually sort.
        lvwRecommendations.Sort()
        ' Set the ListViewItemSorter property to a new ListViewItemComparer
        ' object. Setting this property immediately sorts the 
        ' ListView using the ListViewItemComparer object.
        lvwRecommendations.ListViewItemSorter = New ListViewItemStringComparer(e.Column, lvwRecommendations.Sorting)
    End Sub

    ''' <summary>
    ''' Enter opens the edit dialog for the first selected row and Delete removes it immediately,
    ''' through the same methods the buttons use.
    ''' </summary>
    Private Sub lvwRecommendations_KeyUp(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles lvwRecommendations.KeyUp
        Select Case e.KeyValue
            Case Keys.Enter
                EditRecommendation()
            Case Keys.Delete
                DeleteRecommendation()
        End Select
    End Sub

#End Region

#Region "Alternative Compliance Tab"

    ''' <summary>
    ''' Each alternative-compliance checkbox is stored as the integer 1 when checked and 0 when
    ''' clear, not as a Boolean. The handlers for alt2 to alt6 follow the same pattern on their own
    ''' fields.
    ''' </summary>
    Private Sub chkAlt1_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkAlt1.CheckedChanged
        Dim bruklData As BRUKL = frmMain.myProject.BRUKLData
        If chkAlt1.Checked Then
            bruklData.Compliance.alt1 = 1
        Else
            bruklData.Compliance.alt1 = 0
        End If
    End Sub

    Private Sub chkAlt2_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkAlt2.CheckedChanged
        Dim bruklData As BRUKL = frmMain.myProject.BRUKLData
        If chkAlt2.Checked Then
            bruklData.Compliance.alt2 = 1
        Else
            bruklData.Compliance.alt2 = 0
        End If
    End Sub

    Private Sub chkAlt3_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkAlt3.CheckedChanged
        Dim bruklData As BRUKL = frmMain.myProject.BRUKLData
        If chkAlt3.Checked Then
            bruklData.Compliance.alt3 = 1
        Else
            bruklData.Compliance.alt3 = 0
        End If
    End Sub

    Private Sub chkAlt4_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkAlt4.CheckedChanged
        Dim bruklData As BRUKL = frmMain.myProject.BRUKLData
        If chkAlt4.Checked Then
            bruklData.Compliance.alt4 = 1
        Else
            bruklData.Compliance.alt4 = 0
        End If
    End Sub

    ''' <summary>
    ''' Same 1/0 mapping as the other alternative-compliance flags, for alt5.
    ''' </summary>
    Private Sub chkAlt5_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkAlt5.CheckedChanged
        Dim bruklData As BRUKL = frmMain.myProject.BRUKLData
        If chkAlt5.Checked Then
            bruklData.Compliance.alt5 = 1
        Else
            bruklData.Compliance.alt5 = 0
        End If
    End Sub

    Private Sub chkAlt6_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkAlt6.CheckedChanged
        Dim bruklData As BRUKL = frmMain.myProject.BRUKLData
        If chkAlt6.Checked Then
            bruklData.Compliance.alt6 = 1
        Else
            bruklData.Compliance.alt6 = 0
        End If
    End Sub

#End Region

#Region "Compliance Tab"

    ''' <summary>
    ''' SelectedItem is expected to be a ComboItem whose EnumValue is a BuildingCategoryType.
    ''' Choosing WS_Industrial sets SHELL_AND_CORE to "YES", and every other category resets it to
    ''' "NO", so changing category away from it clears the flag.
    ''' </summary>
    Private Sub cmbProjBuildCat_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmbProjBuildCat.SelectedIndexChanged
        Dim citm As ComboItem
        citm = cmbProjBuildCat.SelectedItem
        frmMain.myProject.BRUKLData.Compliance.eBR_S6_BTYPE = citm.EnumValue
        If frmMain.myProject.BRUKLData.Compliance.eBR_S6_BTYPE = BuildingCategoryType.WS_Industrial Then
            frmMain.myProject.BRUKLData.Compliance.SHELL_AND_CORE = "YES"
        Else
            frmMain.myProject.BRUKLData.Compliance.SHELL_AND_CORE = "NO"
        End If
    End Sub

#End Region

#Region "QA Checks Tab"

    Private Sub chkLightMetering_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkLightMetering.CheckedChanged
        frmMain.myProject.BRUKLData.Check2.LIGHT_METERING = chkLightMetering.Checked
    End Sub

    ''' <summary>
    ''' The enum value carried by the selected ComboItem is stored directly as the power-factor
    ''' check value.
    ''' </summary>
    Private Sub cmbElecPowerFactor_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmbElecPowerFactor.SelectedIndexChanged
        Dim citm As ComboItem
        citm = cmbElecPowerFactor.SelectedItem
        frmMain.myProject.BRUKLData.Check2.ELEC_POWER_FACTOR = citm.EnumValue
    End Sub

    Private Sub chkAirPermCheck_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkAirPermCheck.CheckedChanged
        frmMain.myProject.BRUKLData.Check2.Q50_INF_CHECK = chkAirPermCheck.Checked
    End Sub

    ''' <summary>
    ''' Checking Modular shows the two extra combos and rebuilds them from the model: two year
    ''' options (0 and 1) and four ADL2 T3 options (0 to 3), each labelled by the model's ToString
    ''' helper. Unchecking only hides them, so the stored MODULAR_YEARS and MODULAR_ADL2_T3 values
    ''' are kept.
    ''' </summary>
    Private Sub chkModular_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkModular.CheckedChanged
        Dim i As Integer
        Dim ci As ComboItem
        frmMain.myProject.BRUKLData.Compliance.MODULAR_PORTABLE = chkModular.Checked
        If frmMain.myProject.BRUKLData.Compliance.MODULAR_PORTABLE Then
            lblModularYears.Visible = True
            cmbModularYears.Visible = True
            cmbModularYears.Items.Clear()
            For i = 0 To 1
                ci = New ComboItem(i, frmMain.myProject.BRUKLData.Compliance.MODULAR_YEARSToString(CType(i, enumModularYears)))
                cmbModularYears.Items.Add(ci)
            Next i
            For i = 0 To cmbModularYears.Items.Count - 1
                ' The combo is selected to the item matching the stored value. Setting
                ' SelectedIndex raises SelectedIndexChanged, which writes the same value back to
                ' the model. If nothing matches, no item is selected.
                If CType(cmbModularYears.Items(i), ComboItem).EnumValue = frmMain.myProject.BRUKLData.Compliance.MODULAR_YEARS Then cmbModularYears.SelectedIndex = i
            Next i
            lblModularADL2T3.Visible = True
            cmbModularADL2T3.Visible = True
            cmbModularADL2T3.Items.Clear()
            For i = 0 To 3
                ci = New ComboItem(i, frmMain.myProject.BRUKLData.Compliance.MODULAR_ADL2_T3ToString(CType(i, enumModularADL3_T3)))
                cmbModularADL2T3.Items.Add(ci)
            Next i
            For i = 0 To cmbModularADL2T3.Items.Count - 1
                If CType(cmbModularADL2T3.Items(i), ComboItem).EnumValue = frmMain.myProject.BRUKLData.Compliance.MODULAR_ADL2_T3 Then cmbModularADL2T3.SelectedIndex = i
            Next i
        Else
            lblModularYears.Visible = False
            cmbModularYears.Visible = False
            lblModularADL2T3.Visible = False
            cmbModularADL2T3.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Stores the chosen years option; this also runs when chkModular_CheckedChanged restores the
    ''' selection in code.
    ''' </summary>
    Private Sub cmbModularYears_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmbModularYears.SelectedIndexChanged
        Dim ci As ComboItem
        ci = cmbModularYears.SelectedItem
        frmMain.myProject.BRUKLData.Compliance.MODULAR_YEARS = ci.EnumValue
    End Sub

    Private Sub cmbModularADL2T3_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmbModularADL2T3.SelectedIndexChanged
        Dim ci As ComboItem
        ci = cmbModularADL2T3.SelectedItem
        frmMain.myProject.BRUKLData.Compliance.MODULAR_ADL2_T3 = ci.EnumValue
    End Sub

#End Region

#Region "Building Tab"
    ''' <summary>
    ''' Stores the country and relabels the Part L and EPC checkboxes through the Functions helpers,
    ''' so their captions always follow the selected country.
    ''' </summary>
    Private Sub cmbCountry_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmbCountry.SelectedIndexChanged
        Dim tag As ComboItem = cmbCountry.SelectedItem
        frmMain.myProject.Building.Country = tag.EnumValue
        chkDoPartL.Text = Functions.CountryToBuildingRegsString(frmMain.myProject.Building.Country)
        chkDoEPC.Text = Functions.CountryToEPCString(frmMain.myProject.Building.Country)
    End Sub

    Private Sub chkDoPartL_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkDoPartL.CheckedChanged
        frmMain.myProject.Building.DoBuildingRegsCalcs = chkDoPartL.Checked
    End Sub
    ''' <summary>
    ''' The reference-building tree and its label are shown only while EPC calculations are enabled.
    ''' </summary>
    Private Sub chkDoEPC_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkDoEPC.CheckedChanged
        frmMain.myProject.Building.DoEPCCalcs = chkDoEPC.Checked
        tvaRefBuild.Visible = chkDoEPC.Checked
        lblRefBuild.Visible = chkDoEPC.Checked
    End Sub

    Private Sub chkAccreditedConstructions_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkAccreditedConstructions.CheckedChanged
        frmMain.myProject.BRUKLData.Check2.ACCRED_CONST = chkAccreditedConstructions.Checked
    End Sub

    ''' <summary>
    ''' Builds one top-level node per source set, with both SourceSet and Tag holding the same
    ''' object. The model is assigned to the tree only after all nodes are added.
    ''' </summary>
    Private Sub InitRefBuildTree()
        rbModelField.Nodes.Clear()
        Dim UKBRNode As frmTBDWizard.SourceSetBuildingNode

        For Each ss In frmMain.myProject.Building.SourceSets
            UKBRNode = New frmTBDWizard.SourceSetBuildingNode
            UKBRNode.SourceSet = ss
            UKBRNode.Tag = ss
            UKBRNode.Image = imgList.Images("tbddoc")
            rbModelField.Nodes.Add(UKBRNode)
        Next

        tvaRefBuild.Model = rbModelField
    End Sub

    Private Sub ResidentalToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles ResidentalToolStripMenuItem.Click
        UpdateRefBuildType(BuildingUseType.Residential)
    End Sub

    Private Sub IndustrialAndStorageToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles IndustrialAndStorageToolStripMenuItem.Click
        UpdateRefBuildType(BuildingUseType.Industrial)
    End Sub

    Private Sub PlacesOfAssemblyOfficeShopToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles PlacesOfAssemblyOfficeShopToolStripMenuItem.Click
        UpdateRefBuildType(BuildingUseType.Non_Res)
    End Sub

    ''' <summary>
    ''' Each selected tree node's Tag is expected to be the model node. GetType Is compares exact
    ''' runtime types, so only SourceSetBuildingNode entries match, and their Tag carries the
    ''' SourceSet set in InitRefBuildTree. The building type is changed in place on each matching
    ''' source set, and Refresh redraws the tree so the new type is displayed.
    ''' </summary>
    Public Sub UpdateRefBuildType(type As UKBRData.BuildingUseType)
        For Each tn As TreeNodeAdv In tvaRefBuild.SelectedNodes
            Dim o As Object = tn.Tag
            If o.GetType Is GetType(frmTBDWizard.SourceSetBuildingNode) Then
                Dim ss As UKBRData.SourceSet = o.Tag
                ss.BuildingType = type
            End If
        Next
        tvaRefBuild.Refresh()
    End Sub

    ''' <summary>
    ''' On a right click the context menu opens at the cursor only if at least one selected node is
    ''' a source-set node. Exit For ensures it is shown once, however many such nodes are selected.
    ''' </summary>
    Private Sub tvaRefBuild_MouseUp(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles tvaRefBuild.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Right Then
            For Each tn As TreeNodeAdv In tvaRefBuild.SelectedNodes
                Dim o As Object = tn.Tag
                If o.GetType Is GetType(frmTBDWizard.SourceSetBuildingNode) Then
                    ContextMenuRefBuild.Show(New Point(Cursor.Position.X, Cursor.Position.Y))
                    Exit For
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Each source set gets a parent node with three InfiltrationNode children, for Design,
    ''' Notional and Reference, all sharing the same SourceSet. ExpandAll shows all three children
    ''' straight away.
    ''' </summary>
    Private Sub InitInfTree()
        infModelField.Nodes.Clear()
        Dim UKBRNode As frmTBDWizard.SourceSetBuildingNode
        Dim infUKBRNode As frmTBDWizard.InfiltrationNode
        For Each ss In frmMain.myProject.Building.SourceSets
            UKBRNode = New frmTBDWizard.SourceSetBuildingNode
            UKBRNode.SourceSet = ss
            UKBRNode.Tag = ss
            UKBRNode.Image = imgList.Images("tbddoc")
            infModelField.Nodes.Add(UKBRNode)
            infUKBRNode = New frmTBDWizard.InfiltrationNode
            infUKBRNode.SourceSet = ss
            infUKBRNode.Tag = ss
            infUKBRNode.BuildingType = BuildFileType.Design
            UKBRNode.Nodes.Add(infUKBRNode)
            infUKBRNode = New frmTBDWizard.InfiltrationNode
            infUKBRNode.SourceSet = ss
            infUKBRNode.Tag = ss
            infUKBRNode.BuildingType = BuildFileType.Notional
            UKBRNode.Nodes.Add(infUKBRNode)
            infUKBRNode = New frmTBDWizard.InfiltrationNode
            infUKBRNode.SourceSet = ss
            infUKBRNode.Tag = ss
            infUKBRNode.BuildingType = BuildFileType.Reference
            UKBRNode.Nodes.Add(infUKBRNode)
        Next

        tvaInfiltration.Model = infModelField
        tvaInfiltration.ExpandAll()
    End Sub

    Private Sub tvaInfiltration_SelectionChanged(sender As System.Object, e As System.EventArgs) Handles tvaInfiltration.SelectionChanged
        ' Pending edits in the infiltration panel are applied only on Yes. On No the Changed flag
        ' is cleared without applying, so those edits are dropped from the panel's pending state.
        If pnlInfiltration.Changed AndAlso MsgBox("Unapplied changes have been made on the infiltration editor." + Chr(13) + Chr(10) + "Apply changes?", MsgBoxStyle.YesNo, "Warning") = MsgBoxResult.Yes Then
            pnlInfiltration.ApplyChanges()
        Else
            pnlInfiltration.Changed = False
        End If
        Dim ss As UKBRData.SourceSet = Nothing
        ' Only exact SourceSetBuildingNode entries count, and the last one wins. For example,
        ' selecting just a Design child leaves ss as Nothing and collapses the editor panel.
        For Each tn As TreeNodeAdv In tvaInfiltration.SelectedNodes
            Dim o As Object = tn.Tag
            If o.GetType Is GetType(frmTBDWizard.SourceSetBuildingNode) Then
                ss = o.tag
            End If
        Next
        If ss Is Nothing Then
            SplitContainer2.Panel2Collapsed = True
        Else
            SplitContainer2.Panel2Collapsed = False
            pnlInfiltration.SetSelection(ss)
        End If
    End Sub

    ''' <summary>
    ''' The dialog starts in the path held by the VB GetSetting store. If the chosen file matches an
    ''' existing source set's path, an identical last-write time stops with a message, and a newer
    ''' time asks whether to update; Cancel stops. A file that matches no source set goes straight
    ''' on to the import steps.
    ''' </summary>
    Private Sub btnSourceTBD_Click(sender As System.Object, e As System.EventArgs) Handles btnSourceTBD.Click
        Dim Filename As String = ""
        frmMain.OpenFileDialog1.InitialDirectory = GetSetting("TasManager", "CurrentProject", "Path", "")
        frmMain.OpenFileDialog1.Filter = "tbd files (*.tbd)|*.tbd"
        frmMain.OpenFileDialog1.FilterIndex = 1
        frmMain.OpenFileDialog1.RestoreDirectory = True
        frmMain.OpenFileDialog1.FileName = Filename
        If frmMain.OpenFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
            Filename = frmMain.OpenFileDialog1.FileName
            For Each ss In frmMain.myProject.Building.SourceSets
                If Filename = ss.SourceTBD.FilePath Then
                    ' Exact DateTime equality with the stored LastModified is what counts as
                    ' unchanged.
                    If File.GetLastWriteTime(Filename) = ss.SourceTBD.LastModified Then
                        MsgBox("Source TBD file unchanged.", MsgBoxStyle.Information)
                        Exit Sub
                    ElseIf MsgBox("Update source TBD file?", MsgBoxStyle.OkCancel Or MsgBoxStyle.Question) = MsgBoxResult.Ok Then
                        Exit For
                    Else
                        Exit Sub
                    End If
                End If
            Next
            ProgressBar1.Value = 0
            lblProg.Text = ""
            tvwRpt.Visible = True
            lblRpt.Visible = True
            tvwRpt.Nodes.Clear()
            Dim ResultsExist As Boolean = False
            For Each run In frmMain.myProject.Runs
                ' Or rather than OrElse means all three result sets are always evaluated; any
                ' non-Nothing one marks results as present.
                If Not run.ActualFileSet.ResultSet Is Nothing Or Not run.NotionalFileSet.ResultSet Is Nothing Or Not run.ReferenceFileSet.ResultSet Is Nothing Then
                    ResultsExist = True
                    Exit For
                End If
            Next
            ' The warning appears only when some run already has results, and only an explicit No
            ' stops the import. With no results, ImportSourceTBD runs without prompting.
            If Not ResultsExist OrElse MessageBox.Show("Result data for runs will be invalidated - ok to import?", "Warning", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) <> Windows.Forms.DialogResult.No Then
                ImportSourceTBD(Filename, frmMain.myProject, False, False, False)
            End If
        End If
    End Sub

#End Region

End Class

' Binds the wizard's EPC and BRUKL tabs to the project held in frmMain.myProject, and also handles
' the lighting tree's selection and its undo/redo buttons. InitializeEPCForm and
' InitializeBRUKLForm fill the combo boxes, text boxes and date pickers from EPCData and
' BRUKLData, and move EPC-only tabs between tcBRUCKL and tcHidden according to
' Building.DoEPCCalcs. After that, each control writes its own field back as soon as it changes
' (SelectedIndexChanged, ValueChanged) or loses focus, while SetBRUKLInfo copies the BRUKL general
' fields in one pass. Because selections and dates are set during initialisation, those same
' handlers also fire then and write the loaded values back into the model.
Imports UKBRData
Imports UKBRData.Functions
Imports UKBRStudio.Tools

Partial Public Class frmTBDWizard
    Inherits System.Windows.Forms.Form

    Private Sub btnUndo_Click(sender As Object, e As EventArgs) Handles btnUndo.Click
        ' Undo runs only when CanUndo is true, and the tree is refreshed afterwards so it shows
        ' the restored state.
        If frmMain.myProject.os.CanUndo Then
            frmMain.myProject.os.Undo()
            tvaLighting.Refresh()
        End If

        ' Both buttons are re-read after every click, because an undo can make redo available and
        ' can use up the last undo step.
        btnUndo.Enabled = frmMain.myProject.os.CanUndo
        btnRedo.Enabled = frmMain.myProject.os.CanRedo
    End Sub
    ''' <summary>
    ''' Mirrors btnUndo_Click: it redoes only when CanRedo is true, refreshes the tree, and then
    ''' re-reads the enabled state of both buttons.
    ''' </summary>
    Private Sub btnRedo_Click(sender As Object, e As EventArgs) Handles btnRedo.Click
        If frmMain.myProject.os.CanRedo Then
            frmMain.myProject.os.Redo()
            tvaLighting.Refresh()
        End If

        btnUndo.Enabled = frmMain.myProject.os.CanUndo
        btnRedo.Enabled = frmMain.myProject.os.CanRedo
    End Sub
    Private Sub tvaLighting_SelectionChanged(sender As Object, e As EventArgs) Handles tvaLighting.SelectionChanged
        ' Pending edits in the lighting editor are resolved before the selection moves on. If the
        ' user answers Yes they are applied, and if the user answers No (or nothing had changed)
        ' Changed is cleared, so the edits are dropped once the new selection loads.
        If pnlLighting.Changed AndAlso MsgBox("Unapplied changes have been made on the lighting editor." & vbNewLine & "Apply changes?", MsgBoxStyle.YesNo, "Warning") = MsgBoxResult.Yes Then
            pnlLighting.ApplyChanges()
        Else
            pnlLighting.Changed = False
        End If

        Dim col As New ObjectModel.Collection(Of Zone)

        ' Only nodes whose Tag is exactly a LightingZoneNode count, because GetType Is does not
        ' match subclasses. For example, selecting two zone nodes and one other node passes a
        ' collection of two zones to the editor.
        For Each node As EDSL.Controls.Tree.TreeNodeAdv In tvaLighting.SelectedNodes
            If node.Tag.GetType Is GetType(LightingZoneNode) Then col.Add(node.Tag.tag)
        Next

        ' With no zones selected, the editor panel is collapsed and SetSelection is not called, so
        ' the editor keeps its previous selection.
        If col.Count = 0 Then
            SplitContainer1.Panel2Collapsed = True
            Return
        Else
            SplitContainer1.Panel2Collapsed = False
            pnlLighting.SetSelection(col)
        End If

    End Sub
    Public Sub InitializeEPCForm()
        ' Every field below is read through e, while the questionnaire is created on
        ' frmMain.myProject.EPCData directly.
        Dim e = frmMain.myProject.EPCData

        If frmMain.myProject.Building.DoEPCCalcs Then
            ' Adding a TabPage to another control's TabPages moves it out of whichever control
            ' held it. The Parent check stops a page that is already shown from being inserted
            ' again and shifted. Insert(0) puts General first.
            If TabGeneral.Parent IsNot tcBRUCKL Then tcBRUCKL.TabPages.Insert(0, TabGeneral)
        Else
            If TabGeneral.Parent IsNot tcHidden Then tcHidden.TabPages.Add(TabGeneral)
        End If

        '******* GENERAL DATA *******
        'Inspection Date
        If e.GENERAL.B_INSP_DATE <> Nothing Then dtpInspectionDate.Value = e.GENERAL.B_INSP_DATE

        'Language
        cmbLanguage.Items.Clear()
        ' Each combo below follows the same pattern: clear it, add one ComboItem per index in a
        ' fixed range with its display text, then select the item whose EnumValue equals the
        ' stored value. If nothing matches, the selection stays at -1 after Clear.
        For i = 0 To 1
            Dim it As New ComboItem(i, Functions.EPC_LANGUAGEToString(i))
            cmbLanguage.Items.Add(it)
        Next
        For i = 0 To cmbLanguage.Items.Count - 1
            ' Setting SelectedIndex raises SelectedIndexChanged, so
            ' cmbLanguage_SelectedIndexChanged writes this same value back into EPCData.EPC.
            If DirectCast(cmbLanguage.Items(i), ComboItem).EnumValue = e.EPC.EPC_LANGUAGE Then cmbLanguage.SelectedIndex = i
        Next

        'Transaction Type
        cmbTransactionType.Items.Clear()
        For i = 0 To 5
            Dim it As New ComboItem(i, Functions.TRANSACTION_TYPEToString(i))
            cmbTransactionType.Items.Add(it)
        Next
        For i = 0 To cmbTransactionType.Items.Count - 1
            If DirectCast(cmbTransactionType.Items(i), ComboItem).EnumValue = e.EPC.TRANSACTION_TYPE Then cmbTransactionType.SelectedIndex = i
        Next

        'Main Fuel Type
        cmbMainHeatingFuel.Items.Clear()
        For i = 0 To 13
            Dim it As New ComboItem(i, Functions.MAIN_FUEL_TYPEToString(i))
            cmbMainHeatingFuel.Items.Add(it)
        Next
        For i = 0 To cmbMainHeatingFuel.Items.Count - 1
            If DirectCast(cmbMainHeatingFuel.Items(i), ComboItem).EnumValue = e.EPC.MAIN_FUEL_TYPE Then cmbMainHeatingFuel.SelectedIndex = i
        Next

        'Building Environment
        cmbBuildingEnvironment.Items.Clear()
        For i = 0 To 5
            Dim it As New ComboItem(i, Functions.BUILDING_ENVIRONMENTToString(i))
            cmbBuildingEnvironment.Items.Add(it)
        Next
        For i = 0 To cmbBuildingEnvironment.Items.Count - 1
            If DirectCast(cmbBuildingEnvironment.Items(i), ComboItem).EnumValue = e.EPC.BUILDING_ENVIRONMENT Then cmbBuildingEnvironment.SelectedIndex = i
        Next

        'Index Type
        cmbIndexType.Items.Clear()
        For i = 0 To 1
            Dim it As New ComboItem(i, Functions.INDEX_TYPEToString(i))
            cmbIndexType.Items.Add(it)
        Next
        For i = 0 To cmbIndexType.Items.Count - 1
            If DirectCast(cmbIndexType.Items(i), ComboItem).EnumValue = e.EPC.INDEX_TYPE Then cmbIndexType.SelectedIndex = i
        Next

        'Context Type
        cmbContextType.Items.Clear()
        For i = 0 To 1
            Dim it As New ComboItem(i, Functions.CONTEXT_TYPEToString(i))
            cmbContextType.Items.Add(it)
        Next
        For i = 0 To cmbContextType.Items.Count - 1
            If DirectCast(cmbContextType.Items(i), ComboItem).EnumValue = e.EPC.CONTEXT_TYPE Then cmbContextType.SelectedIndex = i
        Next

        'NOS LEVEL
        cmbNOSLevel.Items.Clear()
        ' This range starts at 1, unlike the others.
        For i = 1 To 3
            ' Item positions are offset from their values here. NOS levels 1 to 3 sit at indexes 0
            ' to 2, so a stored NOS_LEVEL of 2 selects index 1.
            Dim it As New ComboItem(i, Functions.NOS_LEVELToString(i))
            cmbNOSLevel.Items.Add(it)
        Next
        For i = 0 To cmbNOSLevel.Items.Count - 1
            If DirectCast(cmbNOSLevel.Items(i), ComboItem).EnumValue = e.EPC.NOS_LEVEL Then cmbNOSLevel.SelectedIndex = i
        Next

        txtAddress0.Text = e.GENERAL.B_ADDRESS_0
        txtAddress1.Text = e.GENERAL.B_ADDRESS_1
        txtAddress2.Text = e.GENERAL.B_ADDRESS_2
        txtAddress3.Text = e.GENERAL.B_ADDRESS_3
        txtProjCity.Text = e.GENERAL.B_ADDRESS_4
        txtProjPostcode.Text = e.GENERAL.B_ADDRESS_5

        ' The property reference box and its label are shown only when EPC calculations are on.
        ' Its text is still loaded either way.
        If frmMain.myProject.Building.DoEPCCalcs Then
            txtPropertyRef.Visible = True
            lblPropertyRef.Visible = True
        Else
            txtPropertyRef.Visible = False
            lblPropertyRef.Visible = False
        End If

        ' This text box and those below it are written only when the stored string is non-empty.
        ' An empty stored value leaves the box's current text in place.
        If Not String.IsNullOrEmpty(e.GENERAL.UPRN) Then txtPropertyRef.Text = e.GENERAL.UPRN

        'EPC GEN KEY
        If frmMain.myProject.Building.DoEPCCalcs Then
            chkEPCgenkey.Enabled = True
            chkEPCgenkey.Visible = True
        Else
            chkEPCgenkey.Enabled = False
            chkEPCgenkey.Visible = False
        End If

        ' Enabled is set before Checked, so the CheckedChanged handler sees the final enabled
        ' state when it decides whether to show the code box.
        chkEPCgenkey.Checked = e.HaveEAC

        If Not String.IsNullOrEmpty(e.EPCGEN_EAC) Then txtEPCgenCode.Text = e.EPCGEN_EAC

        'Accreditation Scheme
        If Not String.IsNullOrEmpty(e.GENERAL.C_ACCRED_SCHEME) Then
            txtAccreditationScheme.Text = e.GENERAL.C_ACCRED_SCHEME
        End If

        'Assessor registration number
        If Not String.IsNullOrEmpty(e.GENERAL.C_REG_NUMBER) Then txtAssesorNumber.Text = UCase(e.GENERAL.C_REG_NUMBER)

        'Related materials qualifications
        cmbQualifications.Items.Clear()
        For i = 0 To 2
            Dim it As New ComboItem(i, Functions.C_QUALIFICATIONSToString(i))
            cmbQualifications.Items.Add(it)
        Next
        For i = 0 To cmbQualifications.Items.Count - 1
            If DirectCast(cmbQualifications.Items(i), ComboItem).EnumValue = e.GENERAL.C_QUALIFICATIONS Then cmbQualifications.SelectedIndex = i
        Next

        'Employer name
        If Not String.IsNullOrEmpty(e.GENERAL.C_EMP_TRAD_NAME) Then txtEmployerName.Text = e.GENERAL.C_EMP_TRAD_NAME

        'Employer Address
        If Not String.IsNullOrEmpty(e.GENERAL.C_EMP_TRAD_ADDRESS) Then txtEmployerAddress.Text = e.GENERAL.C_EMP_TRAD_ADDRESS

        'Related party disclosure
        cmbRelatedPartyDisclosure.Items.Clear()
        For i = 0 To 11
            Dim it As New ComboItem(i, Functions.C_REL_PART_DISCToString(i))
            cmbRelatedPartyDisclosure.Items.Add(it)
        Next
        For i = 0 To cmbRelatedPartyDisclosure.Items.Count - 1
            If DirectCast(cmbRelatedPartyDisclosure.Items(i), ComboItem).EnumValue = e.GENERAL.C_REL_PART_DISC Then cmbRelatedPartyDisclosure.SelectedIndex = i
        Next

        'Insurer
        If Not String.IsNullOrEmpty(e.GENERAL.C_INSURER) Then txtInsurer.Text = e.GENERAL.C_INSURER

        'Insurance Policy Number
        If Not String.IsNullOrEmpty(e.GENERAL.C_INS_POL_NUMBER) Then txtInsurancePolicyNumber.Text = e.GENERAL.C_INS_POL_NUMBER

        'Insurance PI Limit
        If Not String.IsNullOrEmpty(CStr(e.GENERAL.C_INS_PI_LIMIT)) Then txtInsurancePILimit.Text = CStr(e.GENERAL.C_INS_PI_LIMIT)

        'Insurance start date
        If e.GENERAL.C_INS_EFF_DATE <> Nothing Then
            ' Assigning Value raises ValueChanged when the value actually changes, so
            ' dtpInsuranceStartDate_ValueChanged stores the shown date back into C_INS_EFF_DATE.
            dtpInsuranceStartDate.Value = e.GENERAL.C_INS_EFF_DATE
        Else
            ' An unset start date (the default Date) becomes today. Through the ValueChanged
            ' handler, that default is then saved into the model.
            dtpInsuranceStartDate.Value = Date.Today
        End If

        'Insurance expiry date
        If e.GENERAL.C_INS_EXP_DATE <> Nothing Then
            dtpInsuranceExpiryDate.Value = e.GENERAL.C_INS_EXP_DATE
        Else
            ' An unset expiry date defaults to one year from today, and the ValueChanged handler
            ' saves that default too.
            dtpInsuranceExpiryDate.Value = Today.AddYears(1)
        End If

        '******* AIR CONDITIONING QUESTIONAIRE *******
        If frmMain.myProject.Building.DoEPCCalcs Then
            ' TabPages.Insert(4) needs tcBRUCKL to already hold at least four pages. That index
            ' fixes where the questionnaire appears among the visible tabs.
            If TabAirConditioningQuestionaire.Parent IsNot tcBRUCKL Then tcBRUCKL.TabPages.Insert(4, TabAirConditioningQuestionaire)
        Else
            If TabAirConditioningQuestionaire.Parent IsNot tcHidden Then tcHidden.TabPages.Add(TabAirConditioningQuestionaire)
        End If

        ' The questionnaire must exist before the three combos below read its AIR_CON_INSTALLED,
        ' AIR_CON_KW and AIR_CON_INSPECTION fields.
        If e.AIR_CON_QUESTIONNAIRE Is Nothing Then frmMain.myProject.EPCData.AIR_CON_QUESTIONNAIRE = New EPC_AIR_CON_QUESTIONNAIRE

        'Does the building have air conditioning
        cmbAirCon.Items.Clear()
        For i = 0 To 1
            Dim it As New ComboItem(i, Functions.AIR_CON_INSTALLEDToString(i))
            cmbAirCon.Items.Add(it)
        Next
        For i = 0 To cmbAirCon.Items.Count - 1
            ' Selecting an item here runs cmbAirCon_SelectedIndexChanged. That handler enables or
            ' disables the rated-output and inspection combos before they are filled.
            If DirectCast(cmbAirCon.Items(i), ComboItem).EnumValue = e.AIR_CON_QUESTIONNAIRE.AIR_CON_INSTALLED Then cmbAirCon.SelectedIndex = i
        Next

        'What is the rated output of the air conditioning in the building
        cmbRatedOutput.Items.Clear()
        For i = 0 To 3
            Dim it As New ComboItem(i, Functions.AIR_CON_KWToString(i))
            cmbRatedOutput.Items.Add(it)
        Next
        For i = 0 To cmbRatedOutput.Items.Count - 1
            If DirectCast(cmbRatedOutput.Items(i), ComboItem).EnumValue = e.AIR_CON_QUESTIONNAIRE.AIR_CON_KW Then cmbRatedOutput.SelectedIndex = i
        Next

        ' The R (round-trip) format writes the Double so that parsing it back in
        ' txtExactTotalRatedOutput_LostFocus gives the same value.
        txtExactTotalRatedOutput.Text = String.Format("{0:R}", e.AIR_CON_QUESTIONNAIRE.AIR_CON_KW_EXACT)

        'What is the result of the most recent inspection of Air conditioning
        cmbAirConInspection.Items.Clear()
        For i = 0 To 4
            Dim it As New ComboItem(i, Functions.AIR_CON_INSPECTIONToString(i))
            cmbAirConInspection.Items.Add(it)
        Next
        For i = 0 To cmbAirConInspection.Items.Count - 1
            If DirectCast(cmbAirConInspection.Items(i), ComboItem).EnumValue = e.AIR_CON_QUESTIONNAIRE.AIR_CON_INSPECTION Then cmbAirConInspection.SelectedIndex = i
        Next

        '******* RECOMMENDATIONS TAB *******
        If frmMain.myProject.Building.DoEPCCalcs Then
            ' Recommendations go at index 5, right after the questionnaire inserted at 4, so this
            ' insert also needs at least five pages already present.
            If TabRecommendations.Parent IsNot tcBRUCKL Then tcBRUCKL.TabPages.Insert(5, TabRecommendations)
        Else
            If TabRecommendations.Parent IsNot tcHidden Then tcHidden.TabPages.Add(TabRecommendations)
        End If

        ' The recommendations list is rebuilt whether or not its tab is visible.
        PopulateRecommendationsList()
    End Sub
    Private Sub PopulateRecommendationsList()
        ' The list is cleared and rebuilt from RECOMMENDATIONCol on every call, so it always
        ' reflects the collection as it stands now.
        lvwRecommendations.Items.Clear()

        For Each rec As EPC_RECOMMENDATION In frmMain.myProject.EPCData.RECOMMENDATIONCol
            Dim it As New System.Windows.Forms.ListViewItem
            ' The recommendation object is kept in Tag so code working on a selected row can reach
            ' the underlying record.
            it.Tag = rec
            it.SubItems(0).Text = RecommendationCodeToCodeString(rec.CODE)

            ' ONO recommendations show their own REC_TEXT. Every other code shows the standard
            ' description for that code.
            If rec.CODE = epcRecommendationCode.ONO Then
                it.SubItems.Add(rec.REC_TEXT)
            Else
                it.SubItems.Add(RecommendationCodeToString(rec.CODE))
            End If

            it.SubItems.Add(RecommendationImpactToString(rec.ENERGY_IMPACT))
            it.SubItems.Add(RecommendationImpactToString(rec.CO2_IMPACT))
            it.SubItems.Add(RecommendationPaybackToString(rec.PAY_BACK))
            it.SubItems.Add(rec.REC_COMMENT)
            ' Every row uses image 5 of the list view's image list.
            it.ImageIndex = 5

            lvwRecommendations.Items.Add(it)
        Next
    End Sub

    ''' <summary>
    ''' Loads the BRUKL general fields and the Part L compliance settings into the form. This needs
    ''' BRUKLData, its General and its Compliance to be present.
    ''' </summary>
    Public Sub InitializeBRUKLForm()
        Dim o As BRUKL = frmMain.myProject.BRUKLData
        Dim i As Integer

        With o.General
            txtProjName.Text = .P_Name

            cmbProjBuildType.Items.Clear()

            ' The 23 building types (0 to 22) take their labels from General's own B_TypeToString,
            ' not from Functions.
            For i = 0 To 22
                Dim it As New ComboItem(i, o.General.B_TypeToString(i))
                cmbProjBuildType.Items.Add(it)
            Next
            For i = 0 To cmbProjBuildType.Items.Count - 1
                If DirectCast(cmbProjBuildType.Items(i), ComboItem).EnumValue = .B_Type Then cmbProjBuildType.SelectedIndex = i
            Next

            ' Certifier fields are overwritten only when the stored value is non-empty, the same
            ' as the EPC text boxes.
            If Not String.IsNullOrEmpty(o.General.C_NAME) Then txtCertName.Text = o.General.C_NAME
            If Not String.IsNullOrEmpty(o.General.C_TELEPHONE) Then txtCertTelephone.Text = o.General.C_TELEPHONE
            If Not String.IsNullOrEmpty(o.General.C_ADDRESS) Then txtCertAddress.Text = o.General.C_ADDRESS
            If Not String.IsNullOrEmpty(o.General.C_CITY) Then txtCertCity.Text = o.General.C_CITY
            If Not String.IsNullOrEmpty(o.General.C_POSTCODE) Then txtCertPostcode.Text = o.General.C_POSTCODE
        End With

        'PART L tab
        cmbProjBuildCat.Items.Clear()
        For i = 0 To 2
            Dim it As New ComboItem(i, Functions.BuildingCategoryTypeToString(i))
            cmbProjBuildCat.Items.Add(it)
        Next
        For i = 0 To cmbProjBuildCat.Items.Count - 1
            ' Selecting the category writes nothing back, because no SelectedIndexChanged handler
            ' for cmbProjBuildCat appears in this class. The stage combo below is written back by
            ' cmbProjBuildStage_SelectedIndexChanged.
            If DirectCast(cmbProjBuildCat.Items(i), ComboItem).EnumValue = o.Compliance.eBR_S6_BTYPE Then cmbProjBuildCat.SelectedIndex = i
        Next

        cmbProjBuildStage.Items.Clear()
        For i = 0 To 1
            Dim it As New ComboItem(i, Functions.brStageTypeToString(i))
            cmbProjBuildStage.Items.Add(it)
        Next
        For i = 0 To cmbProjBuildStage.Items.Count - 1
            If DirectCast(cmbProjBuildStage.Items(i), ComboItem).EnumValue = o.Compliance.eBR_STAGE Then cmbProjBuildStage.SelectedIndex = i
        Next

        ' Each alt flag counts as ticked for any non-zero value. For example, alt3 = 2 ticks
        ' chkAlt3. This method only reads the flags and never writes them.
        If o.Compliance.alt1 = 0 Then
            chkAlt1.Checked = False
        Else
            chkAlt1.Checked = True
        End If
        If o.Compliance.alt2 = 0 Then
            chkAlt2.Checked = False
        Else
            chkAlt2.Checked = True
        End If
        If o.Compliance.alt3 = 0 Then
            chkAlt3.Checked = False
        Else
            chkAlt3.Checked = True
        End If
        If o.Compliance.alt4 = 0 Then
            chkAlt4.Checked = False
        Else
            chkAlt4.Checked = True
        End If
        If o.Compliance.alt5 = 0 Then
            chkAlt5.Checked = False
        Else
            chkAlt5.Checked = True
        End If
        If o.Compliance.alt6 = 0 Then
            chkAlt6.Checked = False
        Else
            chkAlt6.Checked = True
        End If
    End Sub

    ''' <summary>
    ''' Copies the BRUKL general fields from the form in one pass. It needs a selected build type,
    ''' because val.EnumValue is read without a Nothing check.
    ''' </summary>
    Public Sub SetBRUKLInfo()
        Dim gen As BRUKL_GENERAL = frmMain.myProject.BRUKLData.General
        With gen
            .P_Name = txtProjName.Text
            Dim val As ComboItem = cmbProjBuildType.SelectedItem
            .B_Type = val.EnumValue
            .B_Address = txtAddress1.Text
            .B_CITY = txtProjCity.Text
            .B_POSTCODE = txtProjPostcode.Text
            .C_NAME = txtCertName.Text
            .C_TELEPHONE = txtCertTelephone.Text
            .C_ADDRESS = txtCertAddress.Text
            .C_CITY = txtCertCity.Text
            .C_POSTCODE = txtCertPostcode.Text
        End With
    End Sub

    ''' <summary>
    ''' The text-box handlers below save on LostFocus, so the model changes only when the user
    ''' leaves the box, not on each keystroke.
    ''' </summary>
    Private Sub txtCertAddress_LostFocus(sender As Object, e As EventArgs) Handles txtCertAddress.LostFocus
        frmMain.myProject.BRUKLData.General.C_ADDRESS = txtCertAddress.Text
    End Sub

    Private Sub txtProjName_LostFocus(sender As Object, e As EventArgs) Handles txtProjName.LostFocus
        frmMain.myProject.BRUKLData.General.P_Name = txtProjName.Text
    End Sub

    Private Sub txtCertTelephone_LostFocus(sender As Object, e As EventArgs) Handles txtCertTelephone.LostFocus
        frmMain.myProject.BRUKLData.General.C_TELEPHONE = txtCertTelephone.Text
    End Sub

    Private Sub txtCertName_LostFocus(sender As Object, e As EventArgs) Handles txtCertName.LostFocus
        frmMain.myProject.BRUKLData.General.C_NAME = txtCertName.Text
    End Sub

    Private Sub txtCertCity_LostFocus(sender As Object, e As EventArgs) Handles txtCertCity.LostFocus
        frmMain.myProject.BRUKLData.General.C_CITY = txtCertCity.Text
    End Sub

    Private Sub txtCertPostcode_LostFocus(sender As Object, e As EventArgs) Handles txtCertPostcode.LostFocus
        frmMain.myProject.BRUKLData.General.C_POSTCODE = txtCertPostcode.Text
    End Sub

    ''' <summary>
    ''' These handlers store the selected item's EnumValue straight into the model, so a
    ''' SelectedItem must be present whenever they fire.
    ''' </summary>
    Private Sub cmbProjBuildType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbProjBuildType.SelectedIndexChanged
        Dim val As ComboItem = cmbProjBuildType.SelectedItem
        frmMain.myProject.BRUKLData.General.B_Type = val.EnumValue
    End Sub
    Private Sub cmbProjBuildStage_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbProjBuildStage.SelectedIndexChanged
        Dim val As ComboItem = cmbProjBuildStage.SelectedItem
        frmMain.myProject.BRUKLData.Compliance.eBR_STAGE = val.EnumValue
    End Sub


    Private Sub cmbAirCon_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbAirCon.SelectedIndexChanged
        Dim val As ComboItem = cmbAirCon.SelectedItem

        ' The installed flag is stored first, and the enabled state is then read back from the
        ' model rather than from the combo.
        frmMain.myProject.EPCData.AIR_CON_QUESTIONNAIRE.AIR_CON_INSTALLED = val.EnumValue

        Dim IsEnabled As Boolean = (frmMain.myProject.EPCData.AIR_CON_QUESTIONNAIRE.AIR_CON_INSTALLED = epcAirConInstalled.YES)

        ' Changing Enabled on cmbRatedOutput raises its EnabledChanged event, which runs
        ' cmbRatedOutput_SelectedIndexChanged and re-evaluates the exact-output box.
        cmbRatedOutput.Enabled = IsEnabled
        cmbAirConInspection.Enabled = IsEnabled
    End Sub

    ''' <summary>
    ''' This handler also runs on EnabledChanged, when there may be no selected item, so the store
    ''' is skipped if val is Nothing. The enabled test then uses whatever AIR_CON_KW already holds.
    ''' </summary>
    Private Sub cmbRatedOutput_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbRatedOutput.SelectedIndexChanged, cmbRatedOutput.EnabledChanged
        Dim val As ComboItem = cmbRatedOutput.SelectedItem

        If val IsNot Nothing Then frmMain.myProject.EPCData.AIR_CON_QUESTIONNAIRE.AIR_CON_KW = val.EnumValue

        ' The exact-output box is editable only while AIR_CON_KW equals AIR_CON_KW_0.
        Dim IsEnabled As Boolean = (frmMain.myProject.EPCData.AIR_CON_QUESTIONNAIRE.AIR_CON_KW = epcAirConKw.AIR_CON_KW_0)

        txtExactTotalRatedOutput.Enabled = IsEnabled
    End Sub

    Private Sub cmbAirConInspection_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbAirConInspection.SelectedIndexChanged
        Dim val As ComboItem = cmbAirConInspection.SelectedItem

        frmMain.myProject.EPCData.AIR_CON_QUESTIONNAIRE.AIR_CON_INSPECTION = val.EnumValue
    End Sub

    Private Sub txtExactTotalRatedOutput_LostFocus(sender As Object, e As EventArgs) Handles txtExactTotalRatedOutput.LostFocus
        Dim val As Double

        ' When parsing fails, TryParse sets val to 0, so text such as "abc" stores 0. Negative
        ' results are also clamped to 0: "-5" stores 0 and "12.5" stores 12.5.
        Double.TryParse(txtExactTotalRatedOutput.Text, val)

        If val >= 0 Then
            frmMain.myProject.EPCData.AIR_CON_QUESTIONNAIRE.AIR_CON_KW_EXACT = val
        Else
            frmMain.myProject.EPCData.AIR_CON_QUESTIONNAIRE.AIR_CON_KW_EXACT = 0
        End If
    End Sub

    Private Sub txtEmployerName_LostFocus(sender As Object, e As EventArgs) Handles txtEmployerName.LostFocus
        frmMain.myProject.EPCData.GENERAL.C_EMP_TRAD_NAME = txtEmployerName.Text
    End Sub

    Private Sub txtEmployerAddress_LostFocus(sender As Object, e As EventArgs) Handles txtEmployerAddress.LostFocus
        frmMain.myProject.EPCData.GENERAL.C_EMP_TRAD_ADDRESS = txtEmployerAddress.Text
    End Sub

    Private Sub cmbRelatedPartyDisclosure_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbRelatedPartyDisclosure.SelectedIndexChanged
        Dim val As ComboItem = cmbRelatedPartyDisclosure.SelectedItem

        frmMain.myProject.EPCData.GENERAL.C_REL_PART_DISC = val.EnumValue
    End Sub

    Private Sub txtInsurer_LostFocus(sender As Object, e As EventArgs) Handles txtInsurer.LostFocus
        frmMain.myProject.EPCData.GENERAL.C_INSURER = txtInsurer.Text
    End Sub

    Private Sub txtInsurancePolicyNumber_LostFocus(sender As Object, e As EventArgs) Handles txtInsurancePolicyNumber.LostFocus
        frmMain.myProject.EPCData.GENERAL.C_INS_POL_NUMBER = txtInsurancePolicyNumber.Text
    End Sub

    Private Sub txtInsurancePILimit_LostFocus(sender As Object, e As EventArgs) Handles txtInsurancePILimit.LostFocus
        Dim val As Integer = 0

        ' Only whole numbers in the default integer style are accepted. For example, "250000" is
        ' stored, while "1,000,000" or "1.5" fails, shows a message and puts the stored limit back
        ' into the box.
        If Integer.TryParse(txtInsurancePILimit.Text, val) Then
            frmMain.myProject.EPCData.GENERAL.C_INS_PI_LIMIT = val
        Else
            MsgBox("Insurance PI Limit must be an integer value")
            txtInsurancePILimit.Text = CStr(frmMain.myProject.EPCData.GENERAL.C_INS_PI_LIMIT)
        End If
    End Sub

    ''' <summary>
    ''' The three date pickers save on ValueChanged, including changes made by InitializeEPCForm
    ''' when it loads or defaults a date.
    ''' </summary>
    Private Sub dtpInsuranceStartDate_ValueChanged(sender As Object, e As EventArgs) Handles dtpInsuranceStartDate.ValueChanged
        frmMain.myProject.EPCData.GENERAL.C_INS_EFF_DATE = dtpInsuranceStartDate.Value
    End Sub

    Private Sub dtpInsuranceExpiryDate_ValueChanged(sender As Object, e As EventArgs) Handles dtpInsuranceExpiryDate.ValueChanged
        frmMain.myProject.EPCData.GENERAL.C_INS_EXP_DATE = dtpInsuranceExpiryDate.Value
    End Sub

    Private Sub dtpInspectionDate_ValueChanged(sender As Object, e As EventArgs) Handles dtpInspectionDate.ValueChanged
        frmMain.myProject.EPCData.GENERAL.B_INSP_DATE = dtpInspectionDate.Value
    End Sub
    ''' <summary>
    ''' The EPC combo handlers below write the chosen EnumValue into EPCData.EPC. They also fire
    ''' when InitializeEPCForm selects the stored item, which writes that same value back.
    ''' </summary>
    Private Sub cmbTransactionType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbTransactionType.SelectedIndexChanged
        Dim val As ComboItem = cmbTransactionType.SelectedItem

        frmMain.myProject.EPCData.EPC.TRANSACTION_TYPE = val.EnumValue
    End Sub
    Private Sub cmbLanguage_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbLanguage.SelectedIndexChanged
        Dim val As ComboItem = cmbLanguage.SelectedItem

        frmMain.myProject.EPCData.EPC.EPC_LANGUAGE = val.EnumValue
    End Sub
    Private Sub cmbMainHeatingFuel_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbMainHeatingFuel.SelectedIndexChanged
        Dim val As ComboItem = cmbMainHeatingFuel.SelectedItem

        frmMain.myProject.EPCData.EPC.MAIN_FUEL_TYPE = val.EnumValue
    End Sub
    Private Sub cmbBuildingEnvironment_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbBuildingEnvironment.SelectedIndexChanged
        Dim val As ComboItem = cmbBuildingEnvironment.SelectedItem

        frmMain.myProject.EPCData.EPC.BUILDING_ENVIRONMENT = val.EnumValue
    End Sub
    Private Sub cmbContextType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbContextType.SelectedIndexChanged
        Dim val As ComboItem = cmbContextType.SelectedItem

        frmMain.myProject.EPCData.EPC.CONTEXT_TYPE = val.EnumValue
    End Sub
    ''' <summary>
    ''' For NOS level, the value stored is EnumValue (1 to 3), not the combo index (0 to 2).
    ''' </summary>
    Private Sub cmbNOSLevel_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbNOSLevel.SelectedIndexChanged
        Dim val As ComboItem = cmbNOSLevel.SelectedItem

        frmMain.myProject.EPCData.EPC.NOS_LEVEL = val.EnumValue
    End Sub
    Private Sub cmbIndexType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbIndexType.SelectedIndexChanged
        Dim val As ComboItem = cmbIndexType.SelectedItem

        frmMain.myProject.EPCData.EPC.INDEX_TYPE = val.EnumValue
    End Sub

    Private Sub chkEPCgenkey_CheckedChanged(sender As Object, e As EventArgs) Handles chkEPCgenkey.CheckedChanged, chkEPCgenkey.EnabledChanged
        ' The code box and its label appear only while the key box is both checked and enabled.
        ' Because this also runs on EnabledChanged, hiding the checkbox for non-EPC projects hides
        ' them too.
        Dim vis As Boolean = chkEPCgenkey.Checked And chkEPCgenkey.Enabled

        ' HaveEAC follows the Checked state even while the checkbox is disabled. The myProject
        ' check skips the store when no project is loaded.
        If frmMain.myProject IsNot Nothing Then frmMain.myProject.EPCData.HaveEAC = chkEPCgenkey.Checked
        txtEPCgenCode.Enabled = vis
        txtEPCgenCode.Visible = vis
        lblEPCGenCode.Visible = vis
    End Sub
    Private Sub txtEPCgenCode_LostFocus(sender As Object, e As EventArgs) Handles txtEPCgenCode.LostFocus
        ' The code text is saved whenever the box loses focus, even if HaveEAC is currently off.
        frmMain.myProject.EPCData.EPCGEN_EAC = txtEPCgenCode.Text
    End Sub
    Private Sub txtAccreditationScheme_LostFocus(sender As Object, e As EventArgs) Handles txtAccreditationScheme.LostFocus
        frmMain.myProject.EPCData.GENERAL.C_ACCRED_SCHEME = txtAccreditationScheme.Text
    End Sub

End Class

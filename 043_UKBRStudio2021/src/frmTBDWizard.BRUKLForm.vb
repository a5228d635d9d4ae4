' Binds the wizard's project, certifier, employer, EPC and recommendation controls to the shared
' project held in frmMain.myProject. InitializeBRUKLForm fills combos and checkboxes from
' BRUKLData. After that, edits reach the model one control at a time: text boxes commit on
' LostFocus, and combos, checkboxes and date pickers commit on their change events. SetBRUKLInfo
' copies the general project and certifier boxes in a single pass. Certifier and employer details
' can be saved to and loaded from per-user registry keys, and loads write each value to both the
' box and the model. Recommendations live in EPCData.RECOMMENDATIONCol, are added, edited and
' removed through frmEditRecommendation and the list view, and the list is rebuilt by
' PopulateRecommendationsList after each change.
Imports CYDAFEN.UserInterfaceControls
Imports CYDAFEN.ReportGenerator
Imports TAS3D
Imports UKBRData2021


Partial Public Class frmTBDWizard
  Inherits System.Windows.Forms.Form

  ''' <summary>
  ''' Fills the project, category, stage, alternative-compliance and ancillary-load controls from
  ''' the current project's BRUKLData and Building. Setting SelectedIndex and Checked here raises
  ''' the same change handlers the user would trigger, so those handlers write the values just read
  ''' straight back into the model. Nothing in this method assigns to the model directly.
  ''' </summary>
  Public Sub InitializeBRUKLForm()
    ' Project
    Dim ThisBRUKL As BRUKL = frmMain.myProject.BRUKLData
    Dim nIndex As Integer

    txtProjName.Text = ThisBRUKL.General.P_Name

    ' Clearing first stops repeated calls from duplicating the list, and it leaves SelectedIndex
    ' at -1, so if no item matches the stored B_Type the combo shows no selection.
    cmbProjBuildType.Items.Clear()
    ' Building types are the fixed indices 0 to 22, so there are 23 entries; each item pairs its
    ' index with the text B_TypeToString gives for it.
    For nIndex = 0 To 22
      Dim cItem As ComboItem = New ComboItem(nIndex, ThisBRUKL.General.B_TypeToString(nIndex))
      cmbProjBuildType.Items.Add(cItem)
    Next
    ' The match is found by EnumValue, not by list position. The loop does not stop at a hit, so
    ' if two items shared a value the last one would be selected.
    For nIndex = 0 To cmbProjBuildType.Items.Count - 1
      If CType(cmbProjBuildType.Items(nIndex), ComboItem).EnumValue = ThisBRUKL.General.B_Type Then
        ' Selecting here raises cmbProjBuildType_SelectedIndexChanged, which stores the same
        ' building type back into B_Type.
        cmbProjBuildType.SelectedIndex = nIndex
      End If
    Next

    ' Empty or null certifier fields leave whatever text the boxes already hold, such as values
    ' loaded from the registry, rather than blanking them.
    If Not String.IsNullOrEmpty(ThisBRUKL.General.C_NAME) Then txtCertName.Text = ThisBRUKL.General.C_NAME
    If Not String.IsNullOrEmpty(ThisBRUKL.General.C_TELEPHONE) Then txtCertTelephone.Text = ThisBRUKL.General.C_TELEPHONE
    If Not String.IsNullOrEmpty(ThisBRUKL.General.C_ADDRESS) Then txtCertAddress.Text = ThisBRUKL.General.C_ADDRESS
    If Not String.IsNullOrEmpty(ThisBRUKL.General.C_CITY) Then txtCertCity.Text = ThisBRUKL.General.C_CITY
    If Not String.IsNullOrEmpty(ThisBRUKL.General.C_POSTCODE) Then txtCertPostcode.Text = ThisBRUKL.General.C_POSTCODE

    cmbProjBuildCat.Items.Clear()

    ' Building categories are indices 0 to 2, matched against Compliance.eBR_S6_BTYPE the same way
    ' as the building type.
    For nIndex = 0 To 2
      Dim cItem As ComboItem = New ComboItem(nIndex, Functions.BuildingCategoryTypeToString(nIndex))
      Me.cmbProjBuildCat.Items.Add(cItem)
    Next
    For nIndex = 0 To cmbProjBuildCat.Items.Count - 1
      If CType(cmbProjBuildCat.Items(nIndex), ComboItem).EnumValue = ThisBRUKL.Compliance.eBR_S6_BTYPE Then
        cmbProjBuildCat.SelectedIndex = nIndex
      End If
    Next

    cmbProjBuildStage.Items.Clear()

    ' There are two stages, 0 and 1; selecting the match raises
    ' cmbProjBuildStage_SelectedIndexChanged, which writes eBR_STAGE back unchanged.
    For nIndex = 0 To 1
      Dim cItem As ComboItem = New ComboItem(nIndex, Functions.brStageTypeToString(nIndex))
      cmbProjBuildStage.Items.Add(cItem)
    Next
    For nIndex = 0 To cmbProjBuildStage.Items.Count - 1
      If CType(Me.cmbProjBuildStage.Items(nIndex), ComboItem).EnumValue = ThisBRUKL.Compliance.eBR_STAGE Then
        cmbProjBuildStage.SelectedIndex = nIndex
      End If
    Next

    ' Each alt flag is read as unticked for zero and ticked for any other value. A change to
    ' Checked raises the matching chkAltN_CheckedChanged, which stores 1 or 0. So a stored 2
    ' becomes 1 if the box was unticked before this call, but if the box already shows the right
    ' state no event fires and the 2 stays.
    If ThisBRUKL.Compliance.alt1 = 0 Then
      chkAlt1.Checked = False
    Else
      chkAlt1.Checked = True
    End If

    If ThisBRUKL.Compliance.alt2 = 0 Then
      chkAlt2.Checked = False
    Else
      chkAlt2.Checked = True
    End If

    If ThisBRUKL.Compliance.alt3 = 0 Then
      chkAlt3.Checked = False
    Else
      chkAlt3.Checked = True
    End If

    If ThisBRUKL.Compliance.alt4 = 0 Then
      chkAlt4.Checked = False
    Else
      chkAlt4.Checked = True
    End If

    If ThisBRUKL.Compliance.alt5 = 0 Then
      chkAlt5.Checked = False
    Else
      chkAlt5.Checked = True
    End If

    If ThisBRUKL.Compliance.alt6 = 0 Then
      chkAlt6.Checked = False
    Else
      chkAlt6.Checked = True
    End If

    chkLENI.Checked = ThisBRUKL.Check2.LENI_CALC_CRIT2

    ' Ancilliary Energy Use
    txtAncillaryFan.Text = String.Format("{0:R}", frmMain.myProject.Building.AncillaryFanLoad)
    ' The "R" round-trip format, used for both loads, writes enough digits that parsing the text
    ' back gives the same number as stored.
    txtAncillaryPump.Text = String.Format("{0:R}", frmMain.myProject.Building.AncillaryPumpLoad)

  End Sub

  ''' <summary>
  ''' Copies the project name, building type, building address and certifier boxes into
  ''' BRUKLData.General in one pass, including text that was never committed because its box did not
  ''' lose focus. A building type must be selected, since the selected item's EnumValue is read
  ''' without a check.
  ''' </summary>
  Public Sub SetBRUKLInfo()
    With frmMain.myProject.BRUKLData.General
      .P_Name = txtProjName.Text
      Dim TBDB_B_Type As ComboItem = CType(cmbProjBuildType.SelectedItem, ComboItem)
      .B_Type = CType(TBDB_B_Type.EnumValue, BuildingType)
      ' The address, city and postcode come from the same boxes whose LostFocus handlers also fill
      ' EPCData.GENERAL.B_ADDRESS_1, B_ADDRESS_4 and B_ADDRESS_5, so both models are fed from one
      ' set of inputs.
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
  ''' Certifier and project text boxes commit to the model when focus leaves them. A value typed but
  ''' not yet left stays out of the model until focus moves or SetBRUKLInfo runs.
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

  ''' <summary>
  ''' The e-mail goes to EPCData.GENERAL, not to BRUKLData like the other certifier fields.
  ''' </summary>
  Private Sub txtCertEmail_LostFocus(sender As Object, e As EventArgs) Handles txtCertEmail.LostFocus
    frmMain.myProject.EPCData.GENERAL.C_EMAIL = txtCertEmail.Text
  End Sub
  Private Sub txtCertCity_LostFocus(sender As Object, e As EventArgs) Handles txtCertCity.LostFocus
    frmMain.myProject.BRUKLData.General.C_CITY = txtCertCity.Text
  End Sub

  Private Sub txtCertPostcode_LostFocus(sender As Object, e As EventArgs) Handles txtCertPostcode.LostFocus
    frmMain.myProject.BRUKLData.General.C_POSTCODE = txtCertPostcode.Text
  End Sub

  ''' <summary>
  ''' Stores the item's EnumValue cast to BuildingType, not its position in the list.
  ''' </summary>
  Private Sub cmbProjBuildType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbProjBuildType.SelectedIndexChanged
    Dim TBDBuildingType As ComboItem = CType(cmbProjBuildType.SelectedItem, ComboItem)
    frmMain.myProject.BRUKLData.General.B_Type = CType(TBDBuildingType.EnumValue, BuildingType)
  End Sub

  Private Sub cmbProjBuildStage_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbProjBuildStage.SelectedIndexChanged
    Dim TBDStageType As ComboItem = CType(Me.cmbProjBuildStage.SelectedItem, ComboItem)
    frmMain.myProject.BRUKLData.Compliance.eBR_STAGE = CType(TBDStageType.EnumValue, brStageType)

  End Sub

  ''' <summary>
  ''' The answer is stored before the follow-up controls are enabled or disabled, because the
  ''' Enabled test below reads the stored value rather than the combo.
  ''' </summary>
  Private Sub cmbAirCon_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbAirCon.SelectedIndexChanged
    Dim AirConSetting As ComboItem = CType(cmbAirCon.SelectedItem, ComboItem)
    frmMain.myProject.EPCData.AIR_CON_QUESTIONNAIRE.AIR_CON_INSTALLED = CType(AirConSetting.EnumValue, epcAirConInstalled)

    ' Only YES enables the follow-up combos. Changing their Enabled state raises
    ' cmbRatedOutput.EnabledChanged, which re-evaluates the exact-output box.
    Dim IsEnabled As Boolean = (frmMain.myProject.EPCData.AIR_CON_QUESTIONNAIRE.AIR_CON_INSTALLED = epcAirConInstalled.YES)
    cmbRatedOutput.Enabled = IsEnabled
    cmbAirConInspection.Enabled = IsEnabled
  End Sub

  ''' <summary>
  ''' Runs both on selection and when cmbAirCon_SelectedIndexChanged toggles this combo's Enabled
  ''' state. With no item selected, the stored AIR_CON_KW is left alone. The exact-output box tracks
  ''' the stored AIR_CON_KW rather than this combo's own Enabled state.
  ''' </summary>
  Private Sub cmbRatedOutput_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbRatedOutput.SelectedIndexChanged, cmbRatedOutput.EnabledChanged
    Dim RatedOutput As ComboItem = CType(cmbRatedOutput.SelectedItem, ComboItem)
    If RatedOutput IsNot Nothing Then
      frmMain.myProject.EPCData.AIR_CON_QUESTIONNAIRE.AIR_CON_KW = CType(RatedOutput.EnumValue, epcAirConKw)
    End If
    ' The free-text kW box is enabled only while the stored rated output is EXACT.
    Dim IsEnabled As Boolean = (frmMain.myProject.EPCData.AIR_CON_QUESTIONNAIRE.AIR_CON_KW = epcAirConKw.EXACT)

    txtExactTotalRatedOutput.Enabled = IsEnabled
  End Sub

  Private Sub cmbAirConInspection_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbAirConInspection.SelectedIndexChanged
    Dim ACInspection As ComboItem = CType(cmbAirConInspection.SelectedItem, ComboItem)
    frmMain.myProject.EPCData.AIR_CON_QUESTIONNAIRE.AIR_CON_INSPECTION = CType(ACInspection.EnumValue, epcAirConInspection)
  End Sub

  ''' <summary>
  ''' TryParse leaves kWValue at 0 when the text does not parse in the current culture. So "abc"
  ''' stores 0, "-5" is clamped to 0 and "12.5" stores 12.5.
  ''' </summary>
  Private Sub txtExactTotalRatedOutput_LostFocus(sender As Object, e As EventArgs) Handles txtExactTotalRatedOutput.LostFocus
    Dim kWValue As Double = 0
    Double.TryParse(txtExactTotalRatedOutput.Text, kWValue)
    If kWValue >= 0 Then
      frmMain.myProject.EPCData.AIR_CON_QUESTIONNAIRE.AIR_CON_KW_EXACT = kWValue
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
    Dim RelatedParties As ComboItem = CType(cmbRelatedPartyDisclosure.SelectedItem, ComboItem)
    frmMain.myProject.EPCData.GENERAL.C_REL_PART_DISC = CType(RelatedParties.EnumValue, epcRelPartDisc)
  End Sub

  Private Sub txtInsurer_LostFocus(sender As Object, e As EventArgs) Handles txtInsurer.LostFocus
    frmMain.myProject.EPCData.GENERAL.C_INSURER = txtInsurer.Text
  End Sub

  Private Sub txtInsurancePolicyNumber_LostFocus(sender As Object, e As EventArgs) Handles txtInsurancePolicyNumber.LostFocus
    frmMain.myProject.EPCData.GENERAL.C_INS_POL_NUMBER = txtInsurancePolicyNumber.Text

  End Sub

  ''' <summary>
  ''' Only whole numbers within Integer range are accepted. An entry such as "10,000" or "2.5"
  ''' fails, shows the message and restores the box from the stored C_INS_PI_LIMIT, leaving the
  ''' model unchanged.
  ''' </summary>
  Private Sub txtInsurancePILimit_LostFocus(sender As Object, e As EventArgs) Handles txtInsurancePILimit.LostFocus
    Dim IntValue As Integer = 0
    If Integer.TryParse(txtInsurancePILimit.Text, IntValue) Then
      frmMain.myProject.EPCData.GENERAL.C_INS_PI_LIMIT = IntValue
    Else
      MsgBox("Insurance PI Limit must be an integer value")
      txtInsurancePILimit.Text = CStr(frmMain.myProject.EPCData.GENERAL.C_INS_PI_LIMIT)
    End If
  End Sub

  ''' <summary>
  ''' Date pickers commit on every ValueChanged, so the model follows the picker at once, including
  ''' values set in code by btnLoadEmployerDetails_Click.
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
  ''' This and the EPC combo handlers that follow store their item's EnumValue, cast to the matching
  ''' EPC enum, in EPCData.bw, and assume an item is selected.
  ''' </summary>
  Private Sub cmbTransactionType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbTransactionType.SelectedIndexChanged
    Dim TransactionType As ComboItem = CType(cmbTransactionType.SelectedItem, ComboItem)
    frmMain.myProject.EPCData.bw.TRANSACTION_TYPE = CType(TransactionType.EnumValue, epcTransactionType)
  End Sub

  Private Sub cmbLanguage_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbLanguage.SelectedIndexChanged
    Dim LanguageType As ComboItem = CType(cmbLanguage.SelectedItem, ComboItem)
    frmMain.myProject.EPCData.bw.EPC_LANGUAGE = CType(LanguageType.EnumValue, epcLanguage)
  End Sub

  Private Sub cmbMainHeatingFuel_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbMainHeatingFuel.SelectedIndexChanged
    Dim MainFuelType As ComboItem = CType(cmbMainHeatingFuel.SelectedItem, ComboItem)
    frmMain.myProject.EPCData.bw.MAIN_FUEL_TYPE = CType(MainFuelType.EnumValue, epcFuelType)
  End Sub

  Private Sub cmbBuildingEnvironment_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbBuildingEnvironment.SelectedIndexChanged
    Dim BuildingEnv As ComboItem = CType(cmbBuildingEnvironment.SelectedItem, ComboItem)
    frmMain.myProject.EPCData.bw.BUILDING_ENVIRONMENT = CType(BuildingEnv.EnumValue, epcBuildingEnvironment)
  End Sub

  Private Sub cmbContextType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbContextType.SelectedIndexChanged
    Dim ContextType As ComboItem = CType(cmbContextType.SelectedItem, ComboItem)
    frmMain.myProject.EPCData.bw.CONTEXT_TYPE = CType(ContextType.EnumValue, epcContextType)
  End Sub

  Private Sub cmbNOSLevel_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbNOSLevel.SelectedIndexChanged
    Dim NosLevel As ComboItem = CType(cmbNOSLevel.SelectedItem, ComboItem)
    frmMain.myProject.EPCData.bw.NOS_LEVEL = CType(NosLevel.EnumValue, epcNOSLevel)
  End Sub

  Private Sub cmbIndexType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbIndexType.SelectedIndexChanged
    Dim IndexType As ComboItem = CType(cmbIndexType.SelectedItem, ComboItem)
    frmMain.myProject.EPCData.bw.INDEX_TYPE = CType(IndexType.EnumValue, epcIndexType)
  End Sub


  ''' <summary>
  ''' Also handles EnabledChanged, so disabling the checkbox hides the code box while HaveEAC keeps
  ''' following the tick.
  ''' </summary>
  Private Sub chkEPCgenkey_CheckedChanged(sender As Object, e As EventArgs) Handles chkEPCgenkey.CheckedChanged, chkEPCgenkey.EnabledChanged

    ' HaveEAC follows the tick alone (no project while an open fails: Mono raises this as a message disables the
    ' form). The code box is shown only when the checkbox is both ticked and enabled.
    Dim UsingEPCGenKey As Boolean = chkEPCgenkey.Checked And chkEPCgenkey.Enabled

    ' The null guard lets this handler run while no project is loaded; the code box is still shown
    ' or hidden.
    If frmMain.myProject IsNot Nothing Then frmMain.myProject.EPCData.HaveEAC = chkEPCgenkey.Checked
    ' Hiding the code box clears neither its text nor EPCGEN_EAC; both keep their last values.
    txtEPCgenCode.Enabled = UsingEPCGenKey
    txtEPCgenCode.Visible = UsingEPCGenKey
    lblEPCGenCode.Visible = UsingEPCGenKey
  End Sub

  ''' <summary>
  ''' Written only when the box loses focus, which it can do only while it is shown and enabled.
  ''' </summary>
  Private Sub txtEPCgenCode_LostFocus(sender As Object, e As EventArgs) Handles txtEPCgenCode.LostFocus

    frmMain.myProject.EPCData.EPCGEN_EAC = txtEPCgenCode.Text
  End Sub

  ''' <summary>
  ''' The single accreditation-scheme entry fills both C_ACCRED_SCHEME and C_PROTOCOL_ORG, so the
  ''' two hold the same text after this handler or a registry load.
  ''' </summary>
  Private Sub txtAccreditationScheme_LostFocus(sender As Object, e As EventArgs) Handles txtAccreditationScheme.LostFocus
    Dim String1 As String = txtAccreditationScheme.Text
    frmMain.myProject.EPCData.GENERAL.C_ACCRED_SCHEME = String1
    frmMain.myProject.EPCData.GENERAL.C_PROTOCOL_ORG = String1
  End Sub

  Private Sub txtAccreditationSchemeWeb_LostFocus(sender As Object, e As EventArgs) Handles txtAccreditationSchemeWeb.LostFocus
    frmMain.myProject.EPCData.GENERAL.C_PROTOCOL_ORG_WEB = txtAccreditationSchemeWeb.Text
  End Sub


  ''' <summary>
  ''' Stores an upper-cased copy while the box keeps the text as typed; the registry save and load
  ''' upper-case it too.
  ''' </summary>
  Private Sub txtAssesorNumber_LostFocus(sender As Object, e As EventArgs) Handles txtAssesorNumber.LostFocus
    Dim String1 As String = txtAssesorNumber.Text
    frmMain.myProject.EPCData.GENERAL.C_REG_NUMBER = UCase(String1) 'Uppercase for validation

  End Sub

  ''' <summary>
  ''' Hyphens are stripped first, so an entry typed with or without separators is judged by its
  ''' remaining characters alone.
  ''' </summary>
  Private Sub txtPropertyRef_LostFocus(sender As Object, e As EventArgs) Handles txtPropertyRef.LostFocus
    Dim String1 As String = txtPropertyRef.Text
    Dim TempString As String = String1
    TempString = TempString.Replace("-", "")

    ' UPRN is a numerical string for Irish EPCS

    If TempString.Length = 20 Then
      ' Twenty characters become five groups of four. Inserting from the highest position down
      ' keeps the earlier offsets valid, so "12345678901234567890" becomes
      ' "1234-5678-9012-3456-7890".
      TempString = TempString.Insert(16, "-")
      TempString = TempString.Insert(12, "-")
      TempString = TempString.Insert(8, "-")
      TempString = TempString.Insert(4, "-")
      txtPropertyRef.Text = TempString
      String1 = TempString
    End If

    ' Any other length is stored exactly as typed, hyphens included, so "1234-5678" stays
    ' "1234-5678".
    frmMain.myProject.EPCData.GENERAL.UPRN = String1
  End Sub

  ''' <summary>
  ''' Double.TryParse writes straight into bw.PER, so text that does not parse stores 0 rather than
  ''' keeping the previous value.
  ''' </summary>
  Private Sub txtPotentialCO2_LostFocus(sender As Object, e As EventArgs) Handles txtPotentialCO2.LostFocus

    Dim String1 As String = txtPotentialCO2.Text
    Double.TryParse(String1, frmMain.myProject.EPCData.bw.PER)

  End Sub

  ''' <summary>
  ''' The rating is read from the text only while cbEnglandEPCRating is ticked, and unparsable text
  ''' then stores 0. When unticked, the fixed -7777 is stored whatever the box holds.
  ''' </summary>
  Private Sub txtEnglandEPCRating_LostFocus(sender As Object, e As EventArgs) Handles txtEnglandEPCRating.LostFocus
    If cbEnglandEPCRating.Checked = True Then

      Dim String1 As String = txtEnglandEPCRating.Text
      Double.TryParse(String1, frmMain.myProject.EPCData.bw.S_ENG_EPC_RATING) 'cast to int32

    Else
      ' Outside enum values !
      frmMain.myProject.EPCData.bw.S_ENG_EPC_RATING = -7777

    End If
  End Sub

  ''' <summary>
  ''' Same pattern as the potential CO2 box: unparsable text stores 0 in S_TER_2002.
  ''' </summary>
  Private Sub txtSTER2002_LostFocus(sender As Object, e As EventArgs) Handles txtSTER2002.LostFocus
    Dim String1 As String = txtSTER2002.Text
    Double.TryParse(String1, frmMain.myProject.EPCData.bw.S_TER_2002)

  End Sub
  ''' <summary>
  ''' The building-address boxes map in order to B_ADDRESS_0 through B_ADDRESS_3, and the project
  ''' city and postcode boxes supply B_ADDRESS_4 and B_ADDRESS_5.
  ''' </summary>
  Private Sub txtAddress0_LostFocus(sender As Object, e As EventArgs) Handles txtAddress0.LostFocus
    frmMain.myProject.EPCData.GENERAL.B_ADDRESS_0 = txtAddress0.Text
  End Sub

  Private Sub txtAddress1_LostFocus(sender As Object, e As EventArgs) Handles txtAddress1.LostFocus
    frmMain.myProject.EPCData.GENERAL.B_ADDRESS_1 = txtAddress1.Text
  End Sub

  Private Sub txtAddress2_LostFocus(sender As Object, e As EventArgs) Handles txtAddress2.LostFocus
    frmMain.myProject.EPCData.GENERAL.B_ADDRESS_2 = txtAddress2.Text
  End Sub

  Private Sub txtAddress3_LostFocus(sender As Object, e As EventArgs) Handles txtAddress3.LostFocus
    frmMain.myProject.EPCData.GENERAL.B_ADDRESS_3 = txtAddress3.Text
  End Sub

  Private Sub txtProjCity_LostFocus(sender As Object, e As EventArgs) Handles txtProjCity.LostFocus
    frmMain.myProject.EPCData.GENERAL.B_ADDRESS_4 = txtProjCity.Text
  End Sub

  Private Sub txtProjPostcode_LostFocus(sender As Object, e As EventArgs) Handles txtProjPostcode.LostFocus
    frmMain.myProject.EPCData.GENERAL.B_ADDRESS_5 = txtProjPostcode.Text
  End Sub

  ''' <summary>
  ''' Overwrites the per-user CertifierDetails key only after a Yes. CreateSubKey opens the key if
  ''' it exists and creates it otherwise.
  ''' </summary>
  Private Sub btnSaveCertifierDetails_Click(sender As Object, e As EventArgs) Handles btnSaveCertifierDetails.Click
    Dim Result As MsgBoxResult = MsgBox("Confirm overwrite details?", MsgBoxStyle.YesNo)
    If Result = MsgBoxResult.Yes Then
      ' Save to registry
      Dim RegKey As Microsoft.Win32.RegistryKey = System.Windows.Forms.Application.UserAppDataRegistry.CreateSubKey("CertifierDetails")
      ' A Boolean passed to SetValue is stored as its string form, "True" or "False", which CBool
      ' in btnLoadCertifierDetails_Click turns back into a Boolean.
      RegKey.SetValue("HasEPCgenKey", chkEPCgenkey.Checked)
      RegKey.SetValue("EPCgenCode", txtEPCgenCode.Text)
      RegKey.SetValue("Name", txtCertName.Text)
      RegKey.SetValue("Telephone", txtCertTelephone.Text)
      RegKey.SetValue("Address", txtCertAddress.Text)
      RegKey.SetValue("City", txtCertCity.Text)
      RegKey.SetValue("Postcode", txtCertPostcode.Text)
      RegKey.SetValue("AccreditationScheme", txtAccreditationScheme.Text)
      ' Upper-cased here as well, matching what txtAssesorNumber_LostFocus stores in the model.
      RegKey.SetValue("AssessorNumber", UCase(txtAssesorNumber.Text))
      RegKey.SetValue("Email", txtCertEmail.Text)
      RegKey.SetValue("ProtocolOrgWeb", txtAccreditationSchemeWeb.Text)
      RegKey.Close()
    End If
  End Sub

  ''' <summary>
  ''' Reads the CertifierDetails values back, with missing names falling back to "" or False.
  ''' Setting a box's Text does not raise its LostFocus handler, so each value is also written to
  ''' the model right after it is put in the box.
  ''' </summary>
  Private Sub btnLoadCertifierDetails_Click(sender As Object, e As EventArgs) Handles btnLoadCertifierDetails.Click
    ' Load from registry
    Dim RegKey As Microsoft.Win32.RegistryKey = System.Windows.Forms.Application.UserAppDataRegistry.CreateSubKey("CertifierDetails")
    ' Because the key was opened with CreateSubKey, a first load finds an empty key rather than
    ' Nothing, and every GetValue returns its default.
    chkEPCgenkey.Checked = CBool(RegKey.GetValue("HasEPCgenKey", False))
    ' If the tick changed, chkEPCgenkey_CheckedChanged has already set HaveEAC and shown or hidden
    ' the code box. This line covers the case where the tick stayed the same.
    frmMain.myProject.EPCData.HaveEAC = chkEPCgenkey.Checked
    txtEPCgenCode.Text = CStr(RegKey.GetValue("EPCgenCode", ""))
    frmMain.myProject.EPCData.EPCGEN_EAC = txtEPCgenCode.Text

    txtCertName.Text = CStr(RegKey.GetValue("Name", ""))
    frmMain.myProject.BRUKLData.General.C_NAME = txtCertName.Text
    txtCertTelephone.Text = CStr(RegKey.GetValue("Telephone", ""))
    frmMain.myProject.BRUKLData.General.C_TELEPHONE = txtCertTelephone.Text
    txtCertAddress.Text = CStr(RegKey.GetValue("Address", ""))
    frmMain.myProject.BRUKLData.General.C_ADDRESS = txtCertAddress.Text
    txtCertCity.Text = CStr(RegKey.GetValue("City", ""))
    frmMain.myProject.BRUKLData.General.C_CITY = txtCertCity.Text
    txtCertPostcode.Text = CStr(RegKey.GetValue("Postcode", ""))
    frmMain.myProject.BRUKLData.General.C_POSTCODE = txtCertPostcode.Text

    txtAccreditationScheme.Text = CStr(RegKey.GetValue("AccreditationScheme", ""))
    frmMain.myProject.EPCData.GENERAL.C_ACCRED_SCHEME = txtAccreditationScheme.Text
    ' The scheme fills both fields, as in txtAccreditationScheme_LostFocus.
    frmMain.myProject.EPCData.GENERAL.C_PROTOCOL_ORG = txtAccreditationScheme.Text

    ' GetValue returns an Object; UCase turns it into an upper-cased string, so the box and
    ' C_REG_NUMBER both hold the upper-case form.
    txtAssesorNumber.Text = UCase(RegKey.GetValue("AssessorNumber", "")) ' uppercase helps
    frmMain.myProject.EPCData.GENERAL.C_REG_NUMBER = txtAssesorNumber.Text

    txtCertEmail.Text = CStr(RegKey.GetValue("Email", ""))
    frmMain.myProject.EPCData.GENERAL.C_EMAIL = txtCertEmail.Text

    txtAccreditationSchemeWeb.Text = CStr(RegKey.GetValue("ProtocolOrgWeb", ""))
    frmMain.myProject.EPCData.GENERAL.C_PROTOCOL_ORG_WEB = txtAccreditationSchemeWeb.Text
    RegKey.Close()

  End Sub

  ''' <summary>
  ''' Reads the EmployerDetails key inside Try/Finally, so the key is closed even if a parse below
  ''' throws.
  ''' </summary>
  Private Sub btnLoadEmployerDetails_Click(sender As Object, e As EventArgs) Handles btnLoadEmployerDetails.Click
    ' Load from registry
    Dim RegKey As Microsoft.Win32.RegistryKey = System.Windows.Forms.Application.UserAppDataRegistry.CreateSubKey("EmployerDetails")
    Try
    txtEmployerName.Text = CStr(RegKey.GetValue("EmployerName", ""))
    frmMain.myProject.EPCData.GENERAL.C_EMP_TRAD_NAME = txtEmployerName.Text
    txtEmployerAddress.Text = CStr(RegKey.GetValue("EmployerAddress", ""))
    frmMain.myProject.EPCData.GENERAL.C_EMP_TRAD_ADDRESS = txtEmployerAddress.Text
    txtInsurer.Text = CStr(RegKey.GetValue("Insurer", ""))
    frmMain.myProject.EPCData.GENERAL.C_INSURER = txtInsurer.Text
    txtInsurancePolicyNumber.Text = CStr(RegKey.GetValue("InsurancePolicyNumber", ""))
    frmMain.myProject.EPCData.GENERAL.C_INS_POL_NUMBER = txtInsurancePolicyNumber.Text
    ' The limit is saved as raw text. Blank or non-integer text loads into the model as 0, while
    ' the box shows the text as saved.
    txtInsurancePILimit.Text = CStr(RegKey.GetValue("InsurancePILimit", ""))
    Dim TempPILimit As Integer = 0
    Integer.TryParse(txtInsurancePILimit.Text, TempPILimit)
    frmMain.myProject.EPCData.GENERAL.C_INS_PI_LIMIT = TempPILimit
    ' Dates are saved with Date.ToString and read back with Date.Parse, both in the current
    ' culture, so they round-trip while the culture stays the same. A missing value falls back to
    ' the fixed default string, and a saved string that does not parse throws from Date.Parse.
    Dim TempDateString As String = CStr(RegKey.GetValue("InsuranceStartDate", "01/01/2000 00:00:00"))
    dtpInsuranceStartDate.Value = Date.Parse(TempDateString)
    ' Assigning Value raises dtpInsuranceStartDate_ValueChanged only when the date differs; this
    ' line also covers an unchanged date.
    frmMain.myProject.EPCData.GENERAL.C_INS_EFF_DATE = dtpInsuranceStartDate.Value
    TempDateString = CStr(RegKey.GetValue("InsuranceExpiryDate", "01/01/2000 00:00:00"))
    dtpInsuranceExpiryDate.Value = Date.Parse(TempDateString)
    frmMain.myProject.EPCData.GENERAL.C_INS_EXP_DATE = dtpInsuranceExpiryDate.Value
    Finally
      RegKey.Close()
    End Try
  End Sub

  ''' <summary>
  ''' Writes the employer fields without the confirmation prompt that the certifier save asks for.
  ''' </summary>
  Private Sub btnSaveEmployerDetails_Click(sender As Object, e As EventArgs) Handles btnSaveEmployerDetails.Click
    Dim RegKey As Microsoft.Win32.RegistryKey = System.Windows.Forms.Application.UserAppDataRegistry.CreateSubKey("EmployerDetails")
    RegKey.SetValue("EmployerName", txtEmployerName.Text)
    RegKey.SetValue("EmployerAddress", txtEmployerAddress.Text)
    RegKey.SetValue("Insurer", txtInsurer.Text)
    RegKey.SetValue("InsurancePolicyNumber", txtInsurancePolicyNumber.Text)
    ' Stored as the box's text rather than the parsed C_INS_PI_LIMIT.
    RegKey.SetValue("InsurancePILimit", txtInsurancePILimit.Text)
    RegKey.SetValue("InsuranceStartDate", dtpInsuranceStartDate.Value.ToString)
    RegKey.SetValue("InsuranceExpiryDate", dtpInsuranceExpiryDate.Value.ToString)
    RegKey.Close()
  End Sub

  ''' <summary>
  ''' Opens frmEditRecommendation and, on OK, copies the listed fields from its RecommendationToEdit
  ''' into a fresh EPC_RECOMMENDATION, which is added to RECOMMENDATIONCol.
  ''' </summary>
  Private Sub btnAddRec_Click(sender As Object, e As EventArgs) Handles btnAddRec.Click
    Dim NewRec As UKBRData2021.EPC_RECOMMENDATION
    Dim Frm As New frmEditRecommendation

    If Frm.ShowDialog() = DialogResult.OK Then
      NewRec = New UKBRData2021.EPC_RECOMMENDATION
      With NewRec
        .CATEGORY = Frm.RecommendationToEdit.CATEGORY
        .CODE = Frm.RecommendationToEdit.CODE
        .REC_SOURCE = Frm.RecommendationToEdit.REC_SOURCE
        .REC_TEXT = Frm.RecommendationToEdit.REC_TEXT
        .REC_COMMENT = Frm.RecommendationToEdit.REC_COMMENT
        .ENERGY_IMPACT = Frm.RecommendationToEdit.ENERGY_IMPACT
        .ENERGY_IMPACT_SC = Frm.RecommendationToEdit.ENERGY_IMPACT_SC
        .CO2_IMPACT = Frm.RecommendationToEdit.CO2_IMPACT
        .CO2_IMPACT_SC = Frm.RecommendationToEdit.CO2_IMPACT_SC
        .PAY_BACK = Frm.RecommendationToEdit.PAY_BACK
        .PAY_BACK_NUM = Frm.RecommendationToEdit.PAY_BACK_NUM
        .PAY_BACK_SC = Frm.RecommendationToEdit.PAY_BACK_SC
        .CO2_SAVE_POUND = Frm.RecommendationToEdit.CO2_SAVE_POUND
        .CO2_SAVE_POUND_SC = Frm.RecommendationToEdit.CO2_SAVE_POUND_SC
        .REF_OBJECT_TYPE = Frm.RecommendationToEdit.REF_OBJECT_TYPE
        .REF_OBJECT = Frm.RecommendationToEdit.REF_OBJECT
        .REF_OBJECT_ISBEM_ID = Frm.RecommendationToEdit.REF_OBJECT_ISBEM_ID


      End With
      frmMain.myProject.EPCData.RECOMMENDATIONCol.Add(NewRec)
    End If
    ' The list is rebuilt whatever the dialog result, and the dialog is disposed only after its
    ' RecommendationToEdit has been read.
    PopulateRecommendationsList()
    Frm.Dispose()
  End Sub

  Private Sub btnEditRec_Click(sender As Object, e As EventArgs) Handles btnEditRec.Click
    EditRecommendation()
  End Sub
  ''' <summary>
  ''' Only the first selected item is edited. The dialog receives the object held in that item's
  ''' Tag, and the list is rebuilt after the dialog closes whether or not OK was pressed.
  ''' </summary>
  Private Sub EditRecommendation()
    If lvwRecommendations.SelectedItems.Count = 0 Then
      Exit Sub
    Else
      Dim Frm As New frmEditRecommendation
      Frm.RecommendationToEdit = CType(lvwRecommendations.SelectedItems(0).Tag, EPC_RECOMMENDATION)
      Frm.ShowDialog()
      PopulateRecommendationsList()
      Frm.Dispose()
    End If
  End Sub

  Private Sub btnRemoveRec_Click(sender As Object, e As EventArgs) Handles btnRemoveRec.Click
    DeleteRecommendation()
  End Sub
  ''' <summary>
  ''' Removes the object held in the first selected item's Tag from RECOMMENDATIONCol, then rebuilds
  ''' the list so the view matches the collection.
  ''' </summary>
  Private Sub DeleteRecommendation()
    If lvwRecommendations.SelectedItems.Count = 0 Then
      Exit Sub
    Else
      frmMain.myProject.EPCData.RECOMMENDATIONCol.Remove(CType(lvwRecommendations.SelectedItems(0).Tag, EPC_RECOMMENDATION))
      PopulateRecommendationsList()
    End If
  End Sub

  Private Sub lvwRecommendations_DoubleClick(sender As Object, e As EventArgs) Handles lvwRecommendations.DoubleClick
    EditRecommendation()
  End Sub

  ''' <summary>
  ''' sortColumn remembers the last sorted column. Clicking it again flips the order, while clicking
  ''' another column starts ascending. For example, clicking column 2, then column 2 again, then
  ''' column 0 sorts column 2 ascending, column 2 descending, then column 0 ascending.
  ''' </summary>
  Private Sub lvwRecommendations_ColumnClick(sender As Object, e As ColumnClickEventArgs) Handles lvwRecommendations.ColumnClick
    If e.Column <> sortColumn Then
      ' Set the sort column to the new column.
      sortColumn = e.Column
      ' Set the sort order to ascending by default.
      lvwRecommendations.Sorting = SortOrder.Ascending
    Else
      ' Determine what the last sort order was and change it.
      If (lvwRecommendations.Sorting = SortOrder.Ascending) Then
        lvwRecommendations.Sorting = SortOrder.Descending
      Else
        lvwRecommendations.Sorting = SortOrder.Ascending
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
  ''' Enter edits and Delete removes; both act on the first selected item and do nothing when
  ''' nothing is selected.
  ''' </summary>
  Private Sub lvwRecommendations_KeyUp(sender As Object, e As KeyEventArgs) Handles lvwRecommendations.KeyUp
    Select Case e.KeyValue
      Case Keys.Enter
        EditRecommendation()
      Case Keys.Delete
        DeleteRecommendation()
    End Select

  End Sub

  ''' <summary>
  ''' Each alt checkbox stores 1 when ticked and 0 when not, which InitializeBRUKLForm reads back as
  ''' non-zero and zero.
  ''' </summary>
  Private Sub chkAlt1_CheckedChanged(sender As Object, e As EventArgs) Handles chkAlt1.CheckedChanged
    Dim ThisBRUKL As BRUKL = frmMain.myProject.BRUKLData
    If chkAlt1.Checked Then
      ThisBRUKL.Compliance.alt1 = 1
    Else
      ThisBRUKL.Compliance.alt1 = 0
    End If

  End Sub

  Private Sub chkAlt2_CheckedChanged(sender As Object, e As EventArgs) Handles chkAlt2.CheckedChanged
    Dim ThisBRUKL As BRUKL = frmMain.myProject.BRUKLData
    If chkAlt2.Checked Then
      ThisBRUKL.Compliance.alt2 = 1
    Else
      ThisBRUKL.Compliance.alt2 = 0
    End If

  End Sub

  Private Sub chkAlt3_CheckedChanged(sender As Object, e As EventArgs) Handles chkAlt3.CheckedChanged
    Dim ThisBRUKL As BRUKL = frmMain.myProject.BRUKLData
    If chkAlt3.Checked Then
      ThisBRUKL.Compliance.alt3 = 1
    Else
      ThisBRUKL.Compliance.alt3 = 0
    End If

  End Sub

  Private Sub chkAlt4_CheckedChanged(sender As Object, e As EventArgs) Handles chkAlt4.CheckedChanged
    Dim ThisBRUKL As BRUKL = frmMain.myProject.BRUKLData
    If chkAlt4.Checked Then
      ThisBRUKL.Compliance.alt4 = 1
    Else
      ThisBRUKL.Compliance.alt4 = 0
    End If

  End Sub

  Private Sub chkAlt5_CheckedChanged(sender As Object, e As EventArgs) Handles chkAlt5.CheckedChanged
    Dim ThisBRUKL As BRUKL = frmMain.myProject.BRUKLData
    If chkAlt5.Checked Then
      ThisBRUKL.Compliance.alt5 = 1
    Else
      ThisBRUKL.Compliance.alt5 = 0
    End If

  End Sub

  Private Sub chkAlt6_CheckedChanged(sender As Object, e As EventArgs) Handles chkAlt6.CheckedChanged
    Dim ThisBRUKL As BRUKL = frmMain.myProject.BRUKLData
    If chkAlt6.Checked Then
      ThisBRUKL.Compliance.alt6 = 1
    Else
      ThisBRUKL.Compliance.alt6 = 0
    End If

  End Sub


End Class

''' <summary>
''' Edits one EPC recommendation in a dialog. The caller may set RecommendationToEdit before showing
''' the form. Load fills each combo with fixed entries and selects the item whose EnumValue matches
''' the stored field. OK copies the selections back into that object, creating one if none was set,
''' and closes with DialogResult.OK. The category combo drives the recommendation-text list:
''' changing it rebuilds cmbText, whose own change handler then opens or collapses the custom-text
''' row and refreshes the code box. The CO2-impact and payback handlers hide dependent inputs for
''' Unknown, and OK mirrors this by storing fixed values for those hidden fields, while Cancel
''' closes without touching the object.
''' </summary>
Public Class frmEditRecommendation
    ''' <summary>
    ''' Serves as both input and output of the dialog. Load reads it to preselect the controls, and
    ''' btnOK_Click writes into it in place. When it is left as Nothing, OK assigns a new instance
    ''' here, so the caller reads the result from this field after DialogResult.OK.
    ''' </summary>
    Public RecommendationToEdit As UKBRData2021.EPC_RECOMMENDATION = Nothing

    ''' <summary>
    ''' Runs on every cmbText selection change, including the selections made from Load and from
    ''' cmbCategory_SelectedIndexChanged. This keeps the custom-text row and the code box in step
    ''' with the current entry.
    ''' </summary>
    Private Sub cmbText_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbText.SelectedIndexChanged
        Dim sText As UKBRData2021.epcRecommendationCode = CType(CType(cmbText.SelectedItem, ComboItem).EnumValue, UKBRData2021.epcRecommendationCode)
        If (sText = UKBRData2021.epcRecommendationCode.User) Then
            ' Row 2 of tlpRecommendation holds the free-text box. A height of 50 opens the row for
            ' the User code, and a height of 0 collapses the row instead of only hiding the box.
            tlpRecommendation.RowStyles.Item(2).Height = 50.0
            txtCustomText.Visible = True
        Else
            tlpRecommendation.RowStyles.Item(2).Height = 0.0
            txtCustomText.Visible = False
        End If

        ' Refreshed on each selection, so picking a different text entry also changes the code
        ' string shown in txtRecCode.
        txtRecCode.Text = UKBRData2021.Functions.RecommendationCodeToCodeString(sText)
    End Sub

    Private Sub cmbPayback_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbPayback.SelectedIndexChanged
        Dim sPayback As UKBRData2021.epcPayBack = CType(CType(cmbPayback.SelectedItem, ComboItem).EnumValue, UKBRData2021.epcPayBack)
        ' An Unknown payback has no year count, so the years label and box are hidden. btnOK_Click
        ' stores 0 for it whatever the hidden box still holds.
        If (sPayback = UKBRData2021.epcPayBack.UNKNOWN) Then
            lblPaybackYears.Visible = False
            txtPaybackYears.Visible = False
        Else
            lblPaybackYears.Visible = True
            txtPaybackYears.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Sets the DialogResult to 'Cancel' and closes the form
    ''' </summary>
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        ' Creating the object here lets the same dialog serve both adding and editing. In both
        ' cases the caller finds the result in RecommendationToEdit.
        If (IsNothing(RecommendationToEdit)) Then RecommendationToEdit = New UKBRData2021.EPC_RECOMMENDATION
        'do the mapping stuff
        RecommendationToEdit.CATEGORY = CType(CType(Me.cmbCategory.SelectedItem, ComboItem).EnumValue, UKBRData2021.epcRecommendationType)
        ' CODE is written before the User test below, so the check uses the newly selected code
        ' rather than the one the object held before.
        RecommendationToEdit.CODE = CType(CType(Me.cmbText.SelectedItem, ComboItem).EnumValue, UKBRData2021.epcRecommendationCode)
        If (RecommendationToEdit.CODE = UKBRData2021.epcRecommendationCode.User) Then
            ' Line breaks are turned into spaces and written back to the box, so the stored text
            ' is a single line. For example, "Fit" CRLF "LED" becomes "Fit LED". Only CRLF pairs
            ' are replaced. For a listed code REC_TEXT is not assigned at all, so an edited object
            ' keeps its previous text.
            txtCustomText.Text = txtCustomText.Text.Replace(vbCrLf, " ")
            RecommendationToEdit.REC_TEXT = txtCustomText.Text
        End If
        ' Every save marks the record as user-entered, and each *_SC field below is set to USER
        ' whatever values were chosen.
        RecommendationToEdit.REC_SOURCE = UKBRData2021.epcRecSource.USER_IN
        ' The same flattening as the custom text: each CRLF becomes a space before the comment is
        ' stored.
        txtComment.Text = txtComment.Text.Replace(vbCrLf, " ")
        RecommendationToEdit.REC_COMMENT = txtComment.Text

        RecommendationToEdit.ENERGY_IMPACT = CType(CType(Me.cmbEnergyImpact.SelectedItem, ComboItem).EnumValue, UKBRData2021.epcImpact)
        RecommendationToEdit.ENERGY_IMPACT_SC = UKBRData2021.epcSC.USER
        RecommendationToEdit.CO2_IMPACT = CType(CType(Me.cmbCO2Impact.SelectedItem, ComboItem).EnumValue, UKBRData2021.epcImpact)
        RecommendationToEdit.CO2_IMPACT_SC = UKBRData2021.epcSC.USER
        ' This mirrors cmbCO2Impact_SelectedIndexChanged, which hides the save combo for Unknown
        ' impact. The hidden combo's selection is ignored, and epcSave.Unknown is stored instead.
        If (RecommendationToEdit.CO2_IMPACT = UKBRData2021.epcImpact.Unknown) Then
            RecommendationToEdit.CO2_SAVE_POUND = UKBRData2021.epcSave.Unknown
        Else
            RecommendationToEdit.CO2_SAVE_POUND = CType(CType(Me.cmbCO2SavePound.SelectedItem, ComboItem).EnumValue, UKBRData2021.epcSave)
        End If

        RecommendationToEdit.CO2_SAVE_POUND_SC = UKBRData2021.epcSC.USER
        RecommendationToEdit.PAY_BACK = CType(CType(Me.cmbPayback.SelectedItem, ComboItem).EnumValue, UKBRData2021.epcPayBack)
        RecommendationToEdit.PAY_BACK_SC = UKBRData2021.epcSC.USER
        ' PAY_BACK_NUM is 0 for Unknown payback, whatever the hidden years box contains.
        If (RecommendationToEdit.PAY_BACK = UKBRData2021.epcPayBack.UNKNOWN) Then
            RecommendationToEdit.PAY_BACK_NUM = 0
        Else
            Dim PayBackNum As Integer
            ' Integer.TryParse uses the default integer style, so "7" gives 7 and "-3" gives -3.
            ' By contrast, "7.5", "" or "seven" fail to parse and give 0 instead of raising an
            ' error.
            If (Not Integer.TryParse(Me.txtPaybackYears.Text, PayBackNum)) Then
                RecommendationToEdit.PAY_BACK_NUM = 0
            Else
                RecommendationToEdit.PAY_BACK_NUM = PayBackNum
            End If
        End If

        ' Every recommendation saved from this dialog is tied to the whole building; no other
        ' reference object type can be chosen here.
        RecommendationToEdit.REF_OBJECT_TYPE = UKBRData2021.epcRefObjectType.WHOLE_BUILDING
        ' DialogResult is set before Close, so the caller's ShowDialog returns OK and it knows
        ' RecommendationToEdit holds the new values.
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub frmEditRecommendation_Load(sender As Object, e As EventArgs) Handles Me.Load
        PopulateCategoryCombo()
        ' This is the starting category for a new recommendation; for an existing one, the stored
        ' CATEGORY replaces it on the next line.
        Dim _category As UKBRData2021.epcRecommendationType = 9
        If (Not IsNothing(RecommendationToEdit)) Then _category = RecommendationToEdit.CATEGORY
        For idx As Integer = 0 To cmbCategory.Items.Count - 1
            If (CType(cmbCategory.Items(idx), ComboItem).EnumValue = CType(_category, Integer)) Then
                ' Setting SelectedIndex raises cmbCategory_SelectedIndexChanged. That handler
                ' builds cmbText and selects the stored code, which in turn runs
                ' cmbText_SelectedIndexChanged.
                cmbCategory.SelectedIndex = idx
                Exit For
            End If
        Next
        ' The text list is rebuilt and re-selected here anyway. As in the category handler, a
        ' code missing from the list falls back to the user-defined entry.
        PopulateTextCombo()
        Dim _code As UKBRData2021.epcRecommendationCode = 0
        If (Not IsNothing(RecommendationToEdit)) Then _code = RecommendationToEdit.CODE
        For idx As Integer = 0 To cmbText.Items.Count - 1
            If (CType(cmbText.Items(idx), ComboItem).EnumValue = CType(_code, Integer)) Then
                cmbText.SelectedIndex = idx
                Exit For
            End If
        Next
        If (cmbText.SelectedIndex = -1) Then cmbText.SelectedIndex = cmbText.Items.Count - 1

        ' This runs after the selection handlers, so the code box shows the stored code's string
        ' even when cmbText fell back to the User entry. For example, a stored code that is absent
        ' from the category's list shows <User-defined> in the combo but the stored code in
        ' txtRecCode.
        txtRecCode.Text = UKBRData2021.Functions.RecommendationCodeToCodeString(_code)
        ' Custom text is loaded only for User codes. For listed codes, REC_TEXT is not shown and
        ' the box starts empty.
        If (Not IsNothing(RecommendationToEdit) AndAlso RecommendationToEdit.CODE = UKBRData2021.epcRecommendationCode.User) Then
            txtCustomText.Text = RecommendationToEdit.REC_TEXT
        Else
            txtCustomText.Text = ""
        End If


        ' The impact, save and payback combos each follow one pattern: fill with fixed entries,
        ' then select by EnumValue rather than by position. Reordering the entries in a Populate
        ' method therefore does not break preselection.
        PopulateEnergyImpactCombo()
        Dim _egyImp As UKBRData2021.epcImpact = UKBRData2021.epcImpact.Unknown
        If (Not IsNothing(RecommendationToEdit)) Then _egyImp = RecommendationToEdit.ENERGY_IMPACT
        For idx As Integer = 0 To cmbEnergyImpact.Items.Count - 1
            If (CType(cmbEnergyImpact.Items(idx), ComboItem).EnumValue = CType(_egyImp, Integer)) Then
                cmbEnergyImpact.SelectedIndex = idx
                Exit For
            End If
        Next

        PopulateCO2ImpactCombo()
        Dim _co2Imp As UKBRData2021.epcImpact = UKBRData2021.epcImpact.Unknown
        If (Not IsNothing(RecommendationToEdit)) Then _co2Imp = RecommendationToEdit.CO2_IMPACT
        For idx As Integer = 0 To cmbCO2Impact.Items.Count - 1
            If (CType(cmbCO2Impact.Items(idx), ComboItem).EnumValue = CType(_co2Imp, Integer)) Then
                ' Selecting here runs cmbCO2Impact_SelectedIndexChanged, which shows or hides the
                ' CO2 save combo to suit this value.
                cmbCO2Impact.SelectedIndex = idx
                Exit For
            End If
        Next

        PopulateCO2SavePoundCombo()
        ' The save combo is preselected even when it is about to be hidden. If the user later
        ' moves CO2 impact away from Unknown, the combo reappears with the stored value already
        ' chosen.
        Dim _co2SP As UKBRData2021.epcSave = UKBRData2021.epcSave.Unknown
        If (Not IsNothing(RecommendationToEdit)) Then _co2SP = RecommendationToEdit.CO2_SAVE_POUND
        For idx As Integer = 0 To cmbCO2SavePound.Items.Count - 1
            If (CType(cmbCO2SavePound.Items(idx), ComboItem).EnumValue = CType(_co2SP, Integer)) Then
                cmbCO2SavePound.SelectedIndex = idx
                Exit For
            End If
        Next

        PopulatePaybackCombo()
        Dim _Payback As UKBRData2021.epcPayBack = UKBRData2021.epcPayBack.UNKNOWN
        If (Not IsNothing(RecommendationToEdit)) Then _Payback = RecommendationToEdit.PAY_BACK
        For idx As Integer = 0 To cmbPayback.Items.Count - 1
            If (CType(cmbPayback.Items(idx), ComboItem).EnumValue = CType(_Payback, Integer)) Then
                ' Selecting here runs cmbPayback_SelectedIndexChanged, so the years box is hidden
                ' or shown before its text is set below.
                cmbPayback.SelectedIndex = idx
                Exit For
            End If
        Next

        ' A stored year count is shown only for a known payback. Otherwise the box is seeded with
        ' "0", which matches what OK writes for Unknown.
        If (Not IsNothing(RecommendationToEdit) AndAlso RecommendationToEdit.PAY_BACK <> UKBRData2021.epcPayBack.UNKNOWN) Then
            txtPaybackYears.Text = RecommendationToEdit.PAY_BACK_NUM.ToString
        Else
            txtPaybackYears.Text = "0"
        End If

        If (Not IsNothing(RecommendationToEdit)) Then
            ' The comment is copied as stored. btnOK_Click flattens its line breaks again on save.
            txtComment.Text = RecommendationToEdit.REC_COMMENT
        Else
            txtComment.Text = ""
        End If


    End Sub

    ''' <summary>
    ''' The order of entries is display order only; Load and btnOK_Click work with EnumValue, never
    ''' with the index.
    ''' </summary>
    Private Sub PopulateCategoryCombo()
        cmbCategory.Items.Clear()
        cmbCategory.Items.Add(New ComboItem(UKBRData2021.epcRecommendationType.Heating, "Heating"))
        cmbCategory.Items.Add(New ComboItem(UKBRData2021.epcRecommendationType.Cooling, "Cooling"))
        cmbCategory.Items.Add(New ComboItem(UKBRData2021.epcRecommendationType.HotWater, "Hot Water"))
        cmbCategory.Items.Add(New ComboItem(UKBRData2021.epcRecommendationType.Lighting, "Lighting"))
        cmbCategory.Items.Add(New ComboItem(UKBRData2021.epcRecommendationType.Renewables, "Renewables"))
        cmbCategory.Items.Add(New ComboItem(UKBRData2021.epcRecommendationType.Overheating, "Overheating"))
        cmbCategory.Items.Add(New ComboItem(UKBRData2021.epcRecommendationType.Envelope, "Envelope"))
        cmbCategory.Items.Add(New ComboItem(UKBRData2021.epcRecommendationType.FuelSwitching, "Fuel Switching"))
        cmbCategory.Items.Add(New ComboItem(UKBRData2021.epcRecommendationType.Auxiliary, "Auxiliary"))
        cmbCategory.Items.Add(New ComboItem(UKBRData2021.epcRecommendationType.Other, "Other"))
    End Sub

    ''' <summary>
    ''' Precondition: cmbCategory must have a selected item, since its EnumValue picks the case. The
    ''' list is cleared and rebuilt on every call, so any earlier cmbText selection is lost and each
    ''' caller reselects afterwards.
    ''' </summary>
    Private Sub PopulateTextCombo()
        cmbText.Items.Clear()
        Dim category As UKBRData2021.epcRecommendationType = CType(CType(cmbCategory.SelectedItem, ComboItem).EnumValue, UKBRData2021.epcRecommendationType)
        Select Case category
            ' Each case adds the codes of its category, with display text from
            ' RecommendationCodeToString. For example, Heating yields eight entries plus the User
            ' entry, nine in all.
            Case UKBRData2021.epcRecommendationType.Heating
                cmbText.Items.Add(New ComboItem(UKBRData2021.epcRecommendationCode.EPC_H1, UKBRData2021.Functions.RecommendationCodeToString(UKBRData2021.epcRecommendationCode.EPC_H1)))
                cmbText.Items.Add(New ComboItem(UKBRData2021.epcRecommendationCode.EPC_H2, UKBRData2021.Functions.RecommendationCodeToString(UKBRData2021.epcRecommendationCode.EPC_H2)))
                cmbText.Items.Add(New ComboItem(UKBRData2021.epcRecommendationCode.EPC_H3, UKBRData2021.Functions.RecommendationCodeToString(UKBRData2021.epcRecommendationCode.EPC_H3)))
                cmbText.Items.Add(New ComboItem(UKBRData2021.epcRecommendationCode.EPC_H4, UKBRData2021.Functions.RecommendationCodeToString(UKBRData2021.epcRecommendationCode.EPC_H4)))
                cmbText.Items.Add(New ComboItem(UKBRData2021.epcRecommendationCode.EPC_H5, UKBRData2021.Functions.RecommendationCodeToString(UKBRData2021.epcRecommendationCode.EPC_H5)))
                cmbText.Items.Add(New ComboItem(UKBRData2021.epcRecommendationCode.EPC_H6, UKBRData2021.Functions.RecommendationCodeToString(UKBRData2021.epcRecommendationCode.EPC_H6)))
                cmbText.Items.Add(New ComboItem(UKBRData2021.epcRecommendationCode.EPC_H7, UKBRData2021.Functions.RecommendationCodeToString(UKBRData2021.epcRecommendationCode.EPC_H7)))
                cmbText.Items.Add(New ComboItem(UKBRData2021.epcRecommendationCode.EPC_H8, UKBRData2021.Functions.RecommendationCodeToString(UKBRData2021.epcRecommendationCode.EPC_H8)))
            Case UKBRData2021.epcRecommendationType.Cooling
                cmbText.Items.Add(New ComboItem(UKBRData2021.epcRecommendationCode.EPC_C1, UKBRData2021.Functions.RecommendationCodeToString(UKBRData2021.epcRecommendationCode.EPC_C1)))
                cmbText.Items.Add(New ComboItem(UKBRData2021.epcRecommendationCode.EPC_C2, UKBRData2021.Functions.RecommendationCodeToString(UKBRData2021.epcRecommendationCode.EPC_C2)))
                cmbText.Items.Add(New ComboItem(UKBRData2021.epcRecommendationCode.EPC_C3, UKBRData2021.Functions.RecommendationCodeToString(UKBRData2021.epcRecommendationCode.EPC_C3)))
            Case UKBRData2021.epcRecommendationType.HotWater
                cmbText.Items.Add(New ComboItem(UKBRData2021.epcRecommendationCode.EPC_W1, UKBRData2021.Functions.RecommendationCodeToString(UKBRData2021.epcRecommendationCode.EPC_W1)))
                cmbText.Items.Add(New ComboItem(UKBRData2021.epcRecommendationCode.EPC_W2, UKBRData2021.Functions.RecommendationCodeToString(UKBRData2021.epcRecommendationCode.EPC_W2)))
                cmbText.Items.Add(New ComboItem(UKBRData2021.epcRecommendationCode.EPC_W3, UKBRData2021.Functions.RecommendationCodeToString(UKBRData2021.epcRecommendationCode.EPC_W3)))
                cmbText.Items.Add(New ComboItem(UKBRData2021.epcRecommendationCode.EPC_W4, UKBRData2021.Functions.RecommendationCodeToString(UKBRData2021.epcRecommendationCode.EPC_W4)))
            Case UKBRData2021.epcRecommendationType.Lighting
                cmbText.Items.Add(New ComboItem(UKBRData2021.epcRecommendationCode.EPC_L1, UKBRData2021.Functions.RecommendationCodeToString(UKBRData2021.epcRecommendationCode.EPC_L1)))
                cmbText.Items.Add(New ComboItem(UKBRData2021.epcRecommendationCode.EPC_L2, UKBRData2021.Functions.RecommendationCodeToString(UKBRData2021.epcRecommendationCode.EPC_L2)))
                cmbText.Items.Add(New ComboItem(UKBRData2021.epcRecommendationCode.EPC_L3, UKBRData2021.Functions.RecommendationCodeToString(UKBRData2021.epcRecommendationCode.EPC_L3)))
                cmbText.Items.Add(New ComboItem(UKBRData2021.epcRecommendationCode.EPC_L4, UKBRData2021.Functions.RecommendationCodeToString(UKBRData2021.epcRecommendationCode.EPC_L4)))
                cmbText.Items.Add(New ComboItem(UKBRData2021.epcRecommendationCode.EPC_L5, UKBRData2021.Functions.RecommendationCodeToString(UKBRData2021.epcRecommendationCode.EPC_L5)))
                cmbText.Items.Add(New ComboItem(UKBRData2021.epcRecommendationCode.EPC_L6, UKBRData2021.Functions.RecommendationCodeToString(UKBRData2021.epcRecommendationCode.EPC_L6)))
                cmbText.Items.Add(New ComboItem(UKBRData2021.epcRecommendationCode.EPC_L7, UKBRData2021.Functions.RecommendationCodeToString(UKBRData2021.epcRecommendationCode.EPC_L7)))
            Case UKBRData2021.epcRecommendationType.Renewables
                cmbText.Items.Add(New ComboItem(UKBRData2021.epcRecommendationCode.EPC_R1, UKBRData2021.Functions.RecommendationCodeToString(UKBRData2021.epcRecommendationCode.EPC_R1)))
                cmbText.Items.Add(New ComboItem(UKBRData2021.epcRecommendationCode.EPC_R2, UKBRData2021.Functions.RecommendationCodeToString(UKBRData2021.epcRecommendationCode.EPC_R2)))
                cmbText.Items.Add(New ComboItem(UKBRData2021.epcRecommendationCode.EPC_R3, UKBRData2021.Functions.RecommendationCodeToString(UKBRData2021.epcRecommendationCode.EPC_R3)))
                cmbText.Items.Add(New ComboItem(UKBRData2021.epcRecommendationCode.EPC_R4, UKBRData2021.Functions.RecommendationCodeToString(UKBRData2021.epcRecommendationCode.EPC_R4)))
                cmbText.Items.Add(New ComboItem(UKBRData2021.epcRecommendationCode.EPC_R5, UKBRData2021.Functions.RecommendationCodeToString(UKBRData2021.epcRecommendationCode.EPC_R5)))
            ' Overheating has a single code, so its list is EPC_V1 followed by the User entry.
            Case UKBRData2021.epcRecommendationType.Overheating
                cmbText.Items.Add(New ComboItem(UKBRData2021.epcRecommendationCode.EPC_V1, UKBRData2021.Functions.RecommendationCodeToString(UKBRData2021.epcRecommendationCode.EPC_V1)))
            Case UKBRData2021.epcRecommendationType.Envelope
                cmbText.Items.Add(New ComboItem(UKBRData2021.epcRecommendationCode.EPC_E1, UKBRData2021.Functions.RecommendationCodeToString(UKBRData2021.epcRecommendationCode.EPC_E1)))
                cmbText.Items.Add(New ComboItem(UKBRData2021.epcRecommendationCode.EPC_E2, UKBRData2021.Functions.RecommendationCodeToString(UKBRData2021.epcRecommendationCode.EPC_E2)))
                cmbText.Items.Add(New ComboItem(UKBRData2021.epcRecommendationCode.EPC_E3, UKBRData2021.Functions.RecommendationCodeToString(UKBRData2021.epcRecommendationCode.EPC_E3)))
                cmbText.Items.Add(New ComboItem(UKBRData2021.epcRecommendationCode.EPC_E4, UKBRData2021.Functions.RecommendationCodeToString(UKBRData2021.epcRecommendationCode.EPC_E4)))
                cmbText.Items.Add(New ComboItem(UKBRData2021.epcRecommendationCode.EPC_E5, UKBRData2021.Functions.RecommendationCodeToString(UKBRData2021.epcRecommendationCode.EPC_E5)))
                cmbText.Items.Add(New ComboItem(UKBRData2021.epcRecommendationCode.EPC_E6, UKBRData2021.Functions.RecommendationCodeToString(UKBRData2021.epcRecommendationCode.EPC_E6)))
                cmbText.Items.Add(New ComboItem(UKBRData2021.epcRecommendationCode.EPC_E7, UKBRData2021.Functions.RecommendationCodeToString(UKBRData2021.epcRecommendationCode.EPC_E7)))
                cmbText.Items.Add(New ComboItem(UKBRData2021.epcRecommendationCode.EPC_E8, UKBRData2021.Functions.RecommendationCodeToString(UKBRData2021.epcRecommendationCode.EPC_E8)))
            Case UKBRData2021.epcRecommendationType.FuelSwitching
                cmbText.Items.Add(New ComboItem(UKBRData2021.epcRecommendationCode.EPC_F1, UKBRData2021.Functions.RecommendationCodeToString(UKBRData2021.epcRecommendationCode.EPC_F1)))
                cmbText.Items.Add(New ComboItem(UKBRData2021.epcRecommendationCode.EPC_F2, UKBRData2021.Functions.RecommendationCodeToString(UKBRData2021.epcRecommendationCode.EPC_F2)))
                cmbText.Items.Add(New ComboItem(UKBRData2021.epcRecommendationCode.EPC_F3, UKBRData2021.Functions.RecommendationCodeToString(UKBRData2021.epcRecommendationCode.EPC_F3)))
                cmbText.Items.Add(New ComboItem(UKBRData2021.epcRecommendationCode.EPC_F4, UKBRData2021.Functions.RecommendationCodeToString(UKBRData2021.epcRecommendationCode.EPC_F4)))
                cmbText.Items.Add(New ComboItem(UKBRData2021.epcRecommendationCode.EPC_F5, UKBRData2021.Functions.RecommendationCodeToString(UKBRData2021.epcRecommendationCode.EPC_F5)))
                cmbText.Items.Add(New ComboItem(UKBRData2021.epcRecommendationCode.EPC_F6, UKBRData2021.Functions.RecommendationCodeToString(UKBRData2021.epcRecommendationCode.EPC_F6)))
            ' Auxiliary and Other add no codes, which leaves only the User entry. Recommendations
            ' in these categories can therefore be saved only with the User code and custom text.
            Case UKBRData2021.epcRecommendationType.Auxiliary
                'NA
            Case UKBRData2021.epcRecommendationType.Other
                'NA
        End Select
        ' The User entry is appended after the Select for every category, so the list always ends
        ' with it and is never empty. The fallback selections rely on this by using Items.Count -
        ' 1.
        cmbText.Items.Add(New ComboItem(UKBRData2021.epcRecommendationCode.User, "<User-defined>"))
    End Sub

    ''' <summary>
    ''' Public and shared in layout with PopulateCO2ImpactCombo: both lists hold the same four
    ''' epcImpact values, with Unknown last.
    ''' </summary>
    Public Sub PopulateEnergyImpactCombo()
        cmbEnergyImpact.Items.Clear()
        cmbEnergyImpact.Items.Add(New ComboItem(UKBRData2021.epcImpact.high, "High"))
        cmbEnergyImpact.Items.Add(New ComboItem(UKBRData2021.epcImpact.medium, "Medium"))
        cmbEnergyImpact.Items.Add(New ComboItem(UKBRData2021.epcImpact.low, "Low"))
        cmbEnergyImpact.Items.Add(New ComboItem(UKBRData2021.epcImpact.Unknown, "Unknown"))
    End Sub

    Public Sub PopulateCO2ImpactCombo()
        cmbCO2Impact.Items.Clear()
        cmbCO2Impact.Items.Add(New ComboItem(UKBRData2021.epcImpact.high, "High"))
        cmbCO2Impact.Items.Add(New ComboItem(UKBRData2021.epcImpact.medium, "Medium"))
        cmbCO2Impact.Items.Add(New ComboItem(UKBRData2021.epcImpact.low, "Low"))
        cmbCO2Impact.Items.Add(New ComboItem(UKBRData2021.epcImpact.Unknown, "Unknown"))
    End Sub

    ''' <summary>
    ''' Unknown here is also the value btnOK_Click stores when the CO2 impact is Unknown and this
    ''' combo is hidden.
    ''' </summary>
    Public Sub PopulateCO2SavePoundCombo()
        cmbCO2SavePound.Items.Clear()
        cmbCO2SavePound.Items.Add(New ComboItem(UKBRData2021.epcSave.good, "Good"))
        cmbCO2SavePound.Items.Add(New ComboItem(UKBRData2021.epcSave.fair, "Fair"))
        cmbCO2SavePound.Items.Add(New ComboItem(UKBRData2021.epcSave.poor, "Poor"))
        cmbCO2SavePound.Items.Add(New ComboItem(UKBRData2021.epcSave.Unknown, "Unknown"))
    End Sub

    ''' <summary>
    ''' Unknown is the entry that hides the years box and forces PAY_BACK_NUM to 0 on save.
    ''' </summary>
    Public Sub PopulatePaybackCombo()
        cmbPayback.Items.Clear()
        cmbPayback.Items.Add(New ComboItem(UKBRData2021.epcPayBack.epcLONG, "Long"))
        cmbPayback.Items.Add(New ComboItem(UKBRData2021.epcPayBack.MEDIUM, "Medium"))
        cmbPayback.Items.Add(New ComboItem(UKBRData2021.epcPayBack.epcSHORT, "Short"))
        cmbPayback.Items.Add(New ComboItem(UKBRData2021.epcPayBack.UNKNOWN, "Unknown"))
    End Sub

    ''' <summary>
    ''' Fires both from Load's category selection and when the user picks another category.
    ''' </summary>
    Private Sub cmbCategory_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbCategory.SelectedIndexChanged
        PopulateTextCombo()
        ' With no recommendation loaded the search uses 0. Whatever that value is, an unmatched
        ' code ends at the User entry below.
        Dim _code As UKBRData2021.epcRecommendationCode = 0
        ' The stored CODE stays the target even after the user changes category. Switching back to
        ' the original category therefore reselects the original text.
        If (Not IsNothing(RecommendationToEdit)) Then _code = RecommendationToEdit.CODE
        For idx As Integer = 0 To cmbText.Items.Count - 1
            If (CType(cmbText.Items(idx), ComboItem).EnumValue = CType(_code, Integer)) Then
                cmbText.SelectedIndex = idx
                ' Exit Sub returns as soon as a match is found, so the User fallback below is
                ' skipped.
                Exit Sub
            End If
        Next
        ' Reached only when no entry matches, for example when the stored code belongs to a
        ' different category than the one now chosen.
        cmbText.SelectedIndex = cmbText.Items.Count - 1
    End Sub

    ''' <summary>
    ''' Hides the CO2 save inputs for Unknown impact. btnOK_Click then writes epcSave.Unknown
    ''' regardless of that combo's selection, so the hidden value never reaches the record.
    ''' </summary>
    Private Sub cmbCO2Impact_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbCO2Impact.SelectedIndexChanged
        Dim co2Impact As UKBRData2021.epcImpact = CType(CType(Me.cmbCO2Impact.SelectedItem, ComboItem).EnumValue, UKBRData2021.epcImpact)
        If (co2Impact = UKBRData2021.epcImpact.Unknown) Then
            Me.lblCO2SavePound.Visible = False
            Me.cmbCO2SavePound.Visible = False
        Else
            Me.lblCO2SavePound.Visible = True
            Me.cmbCO2SavePound.Visible = True
        End If
    End Sub
End Class

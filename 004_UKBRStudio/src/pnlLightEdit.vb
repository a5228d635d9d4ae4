' Edits the lighting settings of one or more selected Zone objects at once. SetSelection blanks
' the form, and then InitializeForm merges every zone's values into the controls. A value all
' zones share is shown as is, while differing values become "<Multi>" text, a "<Multi>" combo
' entry or an indeterminate check box. While merging, flags record which power, daylight-control
' and daylight-factor options occur, and the Update methods use them to choose which controls are
' shown or enabled. bInit stops the change handlers from firing during this fill; afterwards user
' edits set bChanged. ApplyChanges writes the form back into every zone between BeginChange and
' EndChange on frmMain.myProject.os, leaving mixed fields untouched, and then refreshes the
' parent's tree and undo/redo buttons.
Imports System.Collections.ObjectModel
Imports UKBRData

Public Class pnlLightEdit

    ''' <summary>
    ''' Late bound: ApplyChanges calls tvaLighting.Refresh, btnUndo and btnRedo on it, so the object
    ''' passed to New must expose those members or the calls fail at run time.
    ''' </summary>
    Public myParent As Object

    Sub New(par As Object)
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        myParent = par
        ' The panel starts hidden and disabled until SetSelection is given at least one zone.
        SetVisible(False)
    End Sub

    ''' <summary>
    ''' True while SetSelection fills the form. Every event handler exits early when it is set, so
    ''' values written by code do not count as user edits. The Update methods also branch on it:
    ''' during the fill they read the aggregated flags, and afterwards they read the current control
    ''' state.
    ''' </summary>
    Private bInit As Boolean = False
    ''' <summary>
    ''' Holds the caller's collection reference, so ApplyChanges writes straight into the same Zone
    ''' objects that were passed to SetSelection.
    ''' </summary>
    Private selZones As Collection(Of Zone)
    ''' <summary>
    ''' Set by any handler after a user edit. It is cleared by ClearForm and only after ApplyChanges
    ''' has finished its loop over every zone.
    ''' </summary>
    Private bChanged As Boolean = False


    ''' <summary>
    ''' Lets callers check for edits not yet applied, or force the flag either way.
    ''' </summary>
    Property Changed As Boolean
        Get
            Return bChanged
        End Get
        Set(value As Boolean)
            bChanged = value
        End Set
    End Property

    ''' <summary>
    ''' These flags are only ever set to True inside InitializeForm, once any zone uses that option.
    ''' Both flags of a pair being True therefore means the selection is mixed.
    ''' </summary>
    Private bEfficacy As Boolean = False, bEfficiency As Boolean = False     'Method of inputing power
    Private bDLCNone As Boolean = False, bDLCMan As Boolean = False,
            bDLCPhotoDim As Boolean = False, bDLCPhotoSwitch As Boolean = False 'Daylight control options
    Private bBackSensor As Boolean = False  'Back space sensor
    ''' <summary>
    ''' Set when any selected zone has a display lighting efficacy above zero.
    ''' </summary>
    Private bDispLight As Boolean = False
    Private bDLFUser As Boolean = False, bDLFBRE As Boolean = False 'Daylight factor method

    ''' <summary>
    ''' Call this whenever the selection changes. A collection of Nothing fails at the Count check,
    ''' and an empty one leaves the panel hidden.
    ''' </summary>
    Public Sub SetSelection(zones As Collection(Of Zone))

        selZones = zones

        ' Set before ClearForm because clearing and refilling the combos raises
        ' SelectedIndexChanged, which must not run the handlers' side effects.
        bInit = True
        ' The CheckSet helpers merge into whatever the controls already show, so the form must be
        ' blank before the first zone is read.
        ClearForm()
        If selZones.Count = 0 Then
            SetVisible(False)
            Exit Sub
        End If

        SetVisible(True)
        InitializeForm()

        bInit = False

    End Sub

    ''' <summary>
    ''' Shows or hides all five layout panels together and enables the apply button to match.
    ''' </summary>
    Private Sub SetVisible(val As Boolean)

        tlpControl.Enabled = val
        tlpDF.Enabled = val
        tlpDL.Enabled = val
        tlpPar.Enabled = val
        tlpPower.Enabled = val

        tlpControl.Visible = val
        tlpDF.Visible = val
        tlpDL.Visible = val
        tlpPar.Visible = val
        tlpPower.Visible = val

        cmdChanges.Enabled = val

    End Sub
    ''' <summary>
    ''' Rebuilding the combo lists also drops any "&lt;Multi&gt;" string entries that CheckSetCombo
    ''' added for an earlier selection.
    ''' </summary>
    Private Sub ClearForm()

        bChanged = False

        'Set up the comboboxes
        cmbAPD.Items.Clear()
        ' Each ComboItem pairs an enum value with its display text. CheckSetCombo and ApplyChanges
        ' work with EnumValue, so the list order only affects what the user sees.
        cmbAPD.Items.Add(New ComboItem(APDType.None, APDToString(APDType.None)))
        cmbAPD.Items.Add(New ComboItem(APDType.AutoOn_AutoOff, APDToString(APDType.AutoOn_AutoOff)))
        cmbAPD.Items.Add(New ComboItem(APDType.walkthrough, APDToString(APDType.walkthrough)))
        cmbAPD.Items.Add(New ComboItem(APDType.doorentry, APDToString(APDType.doorentry)))
        cmbAPD.Items.Add(New ComboItem(APDType.entryexit, APDToString(APDType.entryexit)))

        cmbDaylightControl.Items.Clear()
        cmbDaylightControl.Items.Add(New ComboItem(DaylightControlType.none, DaylightControlToString(DaylightControlType.none)))
        cmbDaylightControl.Items.Add(New ComboItem(DaylightControlType.manual, DaylightControlToString(DaylightControlType.manual)))
        cmbDaylightControl.Items.Add(New ComboItem(DaylightControlType.PhotocellOnOff, DaylightControlToString(DaylightControlType.PhotocellOnOff)))
        cmbDaylightControl.Items.Add(New ComboItem(DaylightControlType.PhotocellDimming, DaylightControlToString(DaylightControlType.PhotocellDimming)))

        cmbLampType.Items.Clear()
        cmbLampType.Items.Add(New ComboItem(ZoneLampType.userdefined, ZoneLampTypeToString(ZoneLampType.userdefined)))
        cmbLampType.Items.Add(New ComboItem(ZoneLampType.fli, ZoneLampTypeToString(ZoneLampType.fli)))
        cmbLampType.Items.Add(New ComboItem(ZoneLampType.led, ZoneLampTypeToString(ZoneLampType.led)))
        cmbLampType.Items.Add(New ComboItem(ZoneLampType.MetalHalide, ZoneLampTypeToString(ZoneLampType.MetalHalide)))
        cmbLampType.Items.Add(New ComboItem(ZoneLampType.tfhf, ZoneLampTypeToString(ZoneLampType.tfhf)))
        cmbLampType.Items.Add(New ComboItem(ZoneLampType.tfhf26, ZoneLampTypeToString(ZoneLampType.tfhf26)))
        cmbLampType.Items.Add(New ComboItem(ZoneLampType.tfhfled, ZoneLampTypeToString(ZoneLampType.tfhfled)))
        cmbLampType.Items.Add(New ComboItem(ZoneLampType.tfhfscot, ZoneLampTypeToString(ZoneLampType.tfhfscot)))
        cmbLampType.Items.Add(New ComboItem(ZoneLampType.tfhfwhite, ZoneLampTypeToString(ZoneLampType.tfhfwhite)))
        cmbLampType.Items.Add(New ComboItem(ZoneLampType.tfhfwarm, ZoneLampTypeToString(ZoneLampType.tfhfwarm)))
        cmbLampType.Items.Add(New ComboItem(ZoneLampType.tfoled, ZoneLampTypeToString(ZoneLampType.tfoled)))
        cmbLampType.Items.Add(New ComboItem(ZoneLampType.tfot, ZoneLampTypeToString(ZoneLampType.tfot)))
        cmbLampType.Items.Add(New ComboItem(ZoneLampType.tft8hf, ZoneLampTypeToString(ZoneLampType.tft8hf)))

        'Set up the textboxes to be blank
        CheckSetTextBox(txtTargetIlluminance, "")
        ' A value of -1 clears the selection, and reset=True clears the Tag marker, so the first
        ' zone merged into each control sets it outright.
        CheckSetCombo(cmbAPD, -1)
        CheckSetCombo(cmbDaylightControl, -1)
        CheckSetCheckBox(ckbBackSpaceSensor, True, True)
        CheckSetCombo(cmbLampType, -1)
        CheckSetTextBox(txtCutOff, "")
        CheckSetTextBox(txtMinPercent, "")
        CheckSetTextBox(txtUserDF, "")
        CheckSetTextBox(txtParasiticPower, "")
        CheckSetCheckBox(ckbPhotocell, True, True)
        CheckSetRadioBtn(btnLightingEfficacyFunc, True, True)
        CheckSetRadioBtn(btnLightingEfficiencyPer100LuxFunc, True, True)
        CheckSetTextBox(txtLampEfficiencyPer100Lux, "")
        CheckSetRadioBtn(btnUserMethod, True, True)
        CheckSetTextBox(txtDesignDF, "")
        CheckSetTextBox(txtUserDF, "")
        CheckSetTextBox(txtLightingEfficacy, "")
        CheckSetTextBox(txtDisplayLightingEfficacy, "")
        CheckSetCheckBox(ckbATS, True, True)
        CheckSetRadioBtn(btnUserMethod, True, True)
        CheckSetRadioBtn(btnBREMethod, True, True)

        'Reset variables
        bEfficacy = False
        bEfficiency = False
        bDLCNone = False
        bDLCMan = False
        bDLCPhotoDim = False
        bDLCPhotoSwitch = False
        bBackSensor = False
        bDispLight = False
        bDLFUser = False
        bDLFBRE = False

    End Sub

    Public Sub InitializeForm()

        ' Each zone both ORs its options into the flags and merges its values into the controls.
        ' For example, if target illuminances are 300 then 500, the box shows "300" after the
        ' first zone and "<Multi>" after the second.
        For Each z In selZones

            'Power
            If z.bEfficacyLightingFunc Then bEfficacy = True
            ' Each zone sets exactly one of this pair, so after the loop at least one of them is
            ' True.
            If Not z.bEfficacyLightingFunc Then bEfficiency = True

            'Daylight control
            Select Case z.DaylightControl
                Case DaylightControlType.none
                    bDLCNone = True
                Case DaylightControlType.manual
                    bDLCMan = True
                Case DaylightControlType.PhotocellDimming
                    bDLCPhotoDim = True
                Case DaylightControlType.PhotocellOnOff
                    bDLCPhotoSwitch = True
            End Select

            'Back space sensor
            If z.bBackSpaceSensor Then bBackSensor = True

            'Display Lighting
            If z.DisplayLightingLampEfficacy > 0 Then bDispLight = True

            'Daylight factor
            If z.bUserDaylightFactor Then bDLFUser = True
            If Not z.bUserDaylightFactor Then bDLFBRE = True

            'Add all details to the form
            CheckSetTextBox(txtTargetIlluminance, z.TargetIlluminance)
            CheckSetCombo(cmbAPD, z.APD)
            CheckSetCombo(cmbDaylightControl, z.DaylightControl)
            CheckSetCheckBox(ckbBackSpaceSensor, z.bBackSpaceSensor, False)
            CheckSetCombo(cmbLampType, z.LampType)
            CheckSetTextBox(txtCutOff, z.AreaCutOff)
            CheckSetTextBox(txtMinPercent, z.MinimumPercentage)
            CheckSetTextBox(txtUserDF, z.UserDaylightFactor)
            CheckSetTextBox(txtParasiticPower, z.ParasiticPower)
            CheckSetCheckBox(ckbPhotocell, z.PhotocellOnTimerClock, False)
            CheckSetTextBox(txtLampEfficiencyPer100Lux, z.LampEfficiencyPer100Lux)
            ' The value is formatted before merging, so zones that differ only past two decimals
            ' count as equal. For example, 2.004 and 2.001 both give "2.00".
            CheckSetTextBox(txtDesignDF, Format(z.DesignDaylightFactor, "0.00"))
            CheckSetTextBox(txtUserDF, z.UserDaylightFactor)
            ' A user-defined lamp shows its stored efficacy. Any other type shows the looked-up
            ' no/side lit and top lit efficacies in a read-only box, so zones with different lamp
            ' types produce "<Multi>".
            If z.LampType = ZoneLampType.userdefined Then
                CheckSetTextBox(txtLightingEfficacy, z.LampEfficacy)
            Else
                txtLightingEfficacy.ReadOnly = True
                Dim efficacyNOLit As String = LampTypeEfficacyLookup(z.LampType, LitType.No_Lit)
                Dim efficacyTOPLit As String = LampTypeEfficacyLookup(z.LampType, LitType.Roof_Lit)
                Dim text As String = efficacyNOLit & " No/Side lit, " & efficacyTOPLit & " Top lit"
                CheckSetTextBox(txtLightingEfficacy, text)
            End If
            ' An efficacy of zero means the zone has no display lighting, shown as "-". Mixing "-"
            ' with a number gives "<Multi>", and the ATS box is merged only from zones that do
            ' have display lighting.
            If z.DisplayLightingLampEfficacy = 0 Then
                CheckSetTextBox(txtDisplayLightingEfficacy, "-")
            Else
                CheckSetTextBox(txtDisplayLightingEfficacy, z.DisplayLightingLampEfficacy)
                CheckSetCheckBox(ckbATS, z.DisplayLightingATS, False)
            End If

        Next

        ' These run after the loop while bInit is still True, so they work from the aggregated
        ' flags. UpdateBackSpace must run before UpdateDaylightControl, because the latter hides
        ' the multiplier label again for the none and manual modes.
        UpdatePowerDefMethod()
        UpdateBackSpace()
        UpdateDaylightControl()
        UpdateDaylightFactor()
        UpdateDisplayLighting()

    End Sub

    ''' <summary>
    ''' Merges one value into a text box. An empty value blanks the box, a blank box takes the
    ''' value, and a different value turns the box into "&lt;Multi&gt;", which then stays. A blank
    ''' box also counts as not yet set, so after a zone with an empty value the next zone's value is
    ''' taken as if it were the first.
    ''' </summary>
    Private Sub CheckSetTextBox(txtbox As TextBox, txt As String)

        If txt = "" Then
            txtbox.Text = ""
        Else
            If txtbox.Text = "" Then
                txtbox.Text = txt
            Else
                If txtbox.Text <> "<Multi>" Then
                    If txtbox.Text <> txt Then
                        txtbox.Text = "<Multi>"
                    End If
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Merges one enum value into a combo. With nothing selected, it picks the entry whose
    ''' EnumValue matches, or stays at -1 if none does. When an entry is already selected and the
    ''' value differs, it adds a "&lt;Multi&gt;" entry. Once that string is selected, later values
    ''' are ignored.
    ''' </summary>
    Private Sub CheckSetCombo(cmb As ComboBox, enumVal As Integer)

        If enumVal = -1 Then cmb.SelectedIndex = -1
        If cmb.SelectedIndex = -1 Then
            For i = 0 To cmb.Items.Count - 1
                If CType(cmb.Items.Item(i), ComboItem).EnumValue = enumVal Then
                    cmb.SelectedIndex = i
                    Exit For
                End If
            Next
        Else
            If cmb.SelectedItem.GetType IsNot GetType(String) Then
                ' Late bound on the selected Object. The GetType check above ensures it is not the
                ' "<Multi>" string.
                If cmb.SelectedItem.EnumValue <> enumVal Then 'cannot use ComboItem as do not have this end type at this point
                    Dim onText As String = "<Multi>"
                    ' The placeholder is a plain String rather than a ComboItem. The handlers and
                    ' ApplyChanges use its type to tell the mixed state apart from a real choice.
                    cmb.Items.Add(onText)
                    cmb.SelectedItem = onText
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' The Tag marks whether a zone has already been merged. The first zone sets Checked, and any
    ''' later disagreement switches the box to Indeterminate, which then stays. For example, the
    ''' values True then False give Indeterminate. With reset, val is ignored and the box is
    ''' cleared.
    ''' </summary>
    Private Sub CheckSetCheckBox(chk As CheckBox, val As Boolean, Optional reset As Boolean = False)

        If reset Then
            chk.Tag = Nothing
            chk.Checked = False
        Else
            If chk.Tag Is Nothing Then
                chk.Tag = 1
                chk.Checked = val
            Else
                If chk.CheckState <> CheckState.Indeterminate Then
                    If chk.Checked <> val Then
                        chk.CheckState = CheckState.Indeterminate
                    End If
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' A radio button cannot show an indeterminate state. A disagreement is recorded as Tag = -1,
    ''' and Checked keeps the first zone's value.
    ''' </summary>
    Private Sub CheckSetRadioBtn(rad As RadioButton, val As Boolean, Optional reset As Boolean = False)

        If reset Then
            rad.Tag = Nothing
            rad.Checked = False
        Else
            If rad.Tag Is Nothing Then
                rad.Tag = 1
                rad.Checked = val
            Else
                If rad.Checked <> val Then
                    rad.Tag = -1
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' When the user picks an entry, this removes the first String item (the "&lt;Multi&gt;"
    ''' placeholder) from the list and marks the form changed.
    ''' </summary>
    Private Sub cmbAPD_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbAPD.SelectedIndexChanged

        If bInit Then Exit Sub

        If cmbAPD.SelectedText <> "<Multi>" Then
            Dim inttext As Object = Nothing
            For Each item In cmbAPD.Items
                If item.GetType Is GetType(String) Then
                    inttext = item
                    Exit For
                End If
            Next
            If inttext IsNot Nothing Then cmbAPD.Items.Remove(inttext)
            bChanged = True
        End If

    End Sub

    ''' <summary>
    ''' Handles both power-method buttons. Outside of initialisation, UpdatePowerDefMethod reads
    ''' btnLightingEfficacyFunc to choose mode 1 or 2.
    ''' </summary>
    Private Sub btnLightingEfficacyFunc_CheckedChanged(sender As Object, e As EventArgs) Handles btnLightingEfficacyFunc.CheckedChanged, btnLightingEfficiencyPer100LuxFunc.CheckedChanged

        If bInit Then Exit Sub

        UpdatePowerDefMethod()
        bChanged = True

    End Sub

    ''' <summary>
    ''' Removes the placeholder and rebuilds the efficacy text for the newly chosen lamp type.
    ''' </summary>
    Private Sub cmbLampType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbLampType.SelectedIndexChanged

        If bInit Then Exit Sub

        If cmbLampType.SelectedText <> "<Multi>" Then

            Dim inttext As Object = Nothing
            For Each item In cmbLampType.Items
                If item.GetType Is GetType(String) Then
                    inttext = item
                    Exit For
                End If
            Next
            If inttext IsNot Nothing Then cmbLampType.Items.Remove(inttext)

            'Add the efficacy
            txtLightingEfficacy.Text = ""
            Dim item1 As ComboItem = cmbLampType.SelectedItem
            ' Only a user-defined lamp has an editable efficacy. Every other type shows the fixed
            ' looked-up figures as read-only text.
            If item1.EnumValue = ZoneLampType.userdefined Then
                For Each z In selZones
                    CheckSetTextBox(txtLightingEfficacy, z.LampEfficacy)
                Next
                txtLightingEfficacy.ReadOnly = False
            Else
                Dim efficacyNOLit As String = LampTypeEfficacyLookup(item1.EnumValue, LitType.No_Lit)
                Dim efficacyTOPLit As String = LampTypeEfficacyLookup(item1.EnumValue, LitType.Roof_Lit)
                Dim text As String = efficacyNOLit & " No/Side lit, " & efficacyTOPLit & " Top lit"
                txtLightingEfficacy.Text = text
                txtLightingEfficacy.ReadOnly = True
            End If
            bChanged = True
        End If

    End Sub

    ''' <summary>
    ''' Removes the placeholder, then resets the minimum percentage default and the visible controls
    ''' for the newly chosen control type.
    ''' </summary>
    Private Sub cmbDaylightControl_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbDaylightControl.SelectedIndexChanged

        If bInit Then Exit Sub

        If cmbDaylightControl.SelectedText <> "<Multi>" Then
            Dim inttext As Object = Nothing
            For Each item In cmbDaylightControl.Items
                If item.GetType Is GetType(String) Then
                    inttext = item
                    Exit For
                End If
            Next
            If inttext IsNot Nothing Then cmbDaylightControl.Items.Remove(inttext)
            UpdateBackSpace()
            UpdateDaylightControl()
            bChanged = True
        End If

    End Sub

    ''' <summary>
    ''' Toggling the sensor changes both the 1.75 multiplier notice and the minimum percentage
    ''' default in UpdateBackSpace.
    ''' </summary>
    Private Sub ckbBackSpaceSensor_CheckedChanged(sender As Object, e As EventArgs) Handles ckbBackSpaceSensor.CheckedChanged

        If bInit Then Exit Sub

        UpdateBackSpace()

        bChanged = True

    End Sub

    ''' <summary>
    ''' Mode 1 is efficacy, mode 2 is efficiency per 100 lux, and mode 3 is a mixed selection.
    ''' During initialisation the mode comes from the flags and the radio buttons are set to match.
    ''' Afterwards the buttons themselves decide, and they are left as the user set them.
    ''' </summary>
    Private Sub UpdatePowerDefMethod()

        Dim mode As Integer = -1

        If bInit Then
            If bEfficacy And Not bEfficiency Then                   'efficacy, no efficiency
                mode = 1
            ElseIf Not bEfficacy And bEfficiency Then               'no efficacy, efficiency
                mode = 2
            ElseIf bEfficacy And bEfficiency Then                   'multiple efficacy and efficiency
                mode = 3
            End If
        Else
            If btnLightingEfficacyFunc.Checked Then
                mode = 1
            Else
                mode = 2
            End If
        End If

        Select Case mode
            Case 1
                If bInit Then
                    btnLightingEfficacyFunc.Checked = True
                    btnLightingEfficiencyPer100LuxFunc.Checked = False
                End If
                cmbLampType.Enabled = True
                txtLightingEfficacy.ReadOnly = True
                ' In mode 1, the efficacy box becomes editable only when a real user-defined entry
                ' is selected. The "<Multi>" string keeps it read-only.
                If cmbLampType.SelectedItem.GetType IsNot GetType(String) Then
                    If cmbLampType.SelectedItem.EnumValue = ZoneLampType.userdefined Then
                        txtLightingEfficacy.ReadOnly = False
                    End If
                End If
                txtLampEfficiencyPer100Lux.ReadOnly = True
                cmbLampType.Visible = True
                lblLampType.Visible = True
            Case 2
                If bInit Then
                    btnLightingEfficacyFunc.Checked = False
                    btnLightingEfficiencyPer100LuxFunc.Checked = True
                End If
                cmbLampType.Enabled = True
                txtLightingEfficacy.ReadOnly = True
                txtLampEfficiencyPer100Lux.ReadOnly = False
                ' In mode 2, efficiency is entered directly, so the lamp type choice is hidden.
                cmbLampType.Visible = False
                lblLampType.Visible = False
            ' In mode 3 neither radio button is checked, so ApplyChanges writes neither the method
            ' nor either power value.
            Case 3 'disable as the value at this stage may not be for either and no good to user
                If bInit Then
                    btnLightingEfficacyFunc.Checked = False
                    btnLightingEfficiencyPer100LuxFunc.Checked = False
                End If
                cmbLampType.Enabled = False
                cmbLampType.Visible = True
                lblLampType.Visible = True
                txtLightingEfficacy.ReadOnly = True
                txtLampEfficiencyPer100Lux.ReadOnly = True
        End Select

    End Sub
    ''' <summary>
    ''' Mode 1 is none, 2 is manual, 3 is photocell and 4 is manual mixed with photocell. onlyOne
    ''' becomes False when the zones use more than one control type, including none, and that
    ''' disables the shared fields. For example, zones with none and manual give mode 2 with
    ''' ctrlOptions = 2, so the manual fields are shown but disabled.
    ''' </summary>
    Private Sub UpdateDaylightControl()

        Dim mode As Integer = -1
        Dim onlyOne As Boolean = True

        If bInit Then

            'Daylight Control
            If True = (bDLCMan And Not bDLCPhotoDim And Not bDLCPhotoSwitch) Then                                               'Manual
                mode = 2
            ElseIf True = (Not bDLCMan And (bDLCPhotoDim Or bDLCPhotoSwitch)) Then                                          'photocell
                mode = 3
            ElseIf True = (bDLCMan And (bDLCPhotoDim Or bDLCPhotoSwitch)) Then                                             'both
                mode = 4
            Else                                                                                                                'none or other combinations
                mode = 1
            End If

            Dim ctrlOptions As Integer = 0
            If bDLCNone Then ctrlOptions += 1
            If bDLCMan Then ctrlOptions += 1
            If bDLCPhotoDim Then ctrlOptions += 1
            If bDLCPhotoSwitch Then ctrlOptions += 1
            If ctrlOptions > 1 Then onlyOne = False

        Else

            ' Outside of initialisation the mode comes from the selected combo entry, and onlyOne
            ' stays True, so choosing one type re-enables the fields.
            Select Case CType(cmbDaylightControl.SelectedItem, ComboItem).EnumValue
                Case DaylightControlType.manual
                    mode = 2
                Case DaylightControlType.PhotocellDimming,
                        DaylightControlType.PhotocellOnOff
                    mode = 3
                Case Else
                    mode = 1
            End Select

        End If

        'Clear controls both when not initialised
        txtMinPercent.Enabled = onlyOne
        ckbBackSpaceSensor.Enabled = onlyOne
        txtTargetIlluminance.Enabled = onlyOne
        txtParasiticPower.Enabled = onlyOne
        ckbPhotocell.Enabled = onlyOne
        txtCutOff.Enabled = onlyOne

        lblCutOff.Visible = False
        txtCutOff.Visible = False
        txtMinPercent.Visible = False
        lblMinPercent.Visible = False
        ' Only manual mode makes the minimum percentage editable. In the photocell modes,
        ' UpdateBackSpace fills in a fixed value instead.
        txtMinPercent.ReadOnly = True
        btnBREMethod.Visible = False
        btnUserMethod.Visible = False
        txtDesignDF.Visible = False
        txtUserDF.Visible = False
        txtParasiticPower.Visible = False
        lblParasiticPower.Visible = False
        ckbPhotocell.Visible = False
        ckbBackSpaceSensor.Visible = False

        Select Case mode
            Case 1 'none
                ' For none and manual the multiplier notice is hidden. Modes 3 and 4 leave it as
                ' UpdateBackSpace set it.
                lblDaylightFactorMultiplier.Visible = False
            Case 2 'manual
                lblCutOff.Visible = True
                txtCutOff.Visible = True
                txtMinPercent.Visible = True
                lblMinPercent.Visible = True
                txtMinPercent.ReadOnly = False
                btnBREMethod.Visible = True
                btnUserMethod.Visible = True
                txtDesignDF.Visible = True
                txtUserDF.Visible = True
                lblDaylightFactorMultiplier.Visible = False
            Case 3 'photocell
                txtMinPercent.Visible = True
                lblMinPercent.Visible = True
                btnBREMethod.Visible = True
                btnUserMethod.Visible = True
                txtDesignDF.Visible = True
                txtUserDF.Visible = True
                txtParasiticPower.Visible = True
                lblParasiticPower.Visible = True
                ckbPhotocell.Visible = True
                ckbBackSpaceSensor.Visible = True
            Case 4 'both
                lblCutOff.Visible = True
                txtCutOff.Visible = True
                txtMinPercent.Visible = True
                lblMinPercent.Visible = True
                btnBREMethod.Visible = True
                btnUserMethod.Visible = True
                txtDesignDF.Visible = True
                txtUserDF.Visible = True
                txtParasiticPower.Visible = True
                lblParasiticPower.Visible = True
                ckbPhotocell.Visible = True
                ckbBackSpaceSensor.Visible = True

        End Select

    End Sub

    ''' <summary>
    ''' Select Case True takes the first case that holds. With mixed methods both buttons are
    ''' unchecked, so ApplyChanges leaves each zone's method alone. With neither flag set, no case
    ''' matches and the buttons stay as ClearForm left them.
    ''' </summary>
    Private Sub UpdateDaylightFactor()

        Select Case True

            Case bDLFBRE And Not bDLFUser ' BRE
                btnBREMethod.Checked = True
                btnUserMethod.Checked = False

            Case Not bDLFBRE And bDLFUser 'user
                btnBREMethod.Checked = False
                btnUserMethod.Checked = True

            Case bDLFBRE And bDLFUser 'both
                btnBREMethod.Checked = False
                btnUserMethod.Checked = False

        End Select


    End Sub

    Private Sub UpdateBackSpace()

        lblDaylightFactorMultiplier.Visible = False
        ' An unchecked box means every zone lacks the back space sensor, and an indeterminate box
        ' means only some do. A checked box hides the notice.
        Select Case ckbBackSpaceSensor.CheckState
            Case CheckState.Indeterminate
                lblDaylightFactorMultiplier.Text = "Daylight Factor will be multiplied by 1.75 for some selected zones"
                lblDaylightFactorMultiplier.Visible = True
            Case CheckState.Unchecked
                lblDaylightFactorMultiplier.Text = "Daylight Factor will be multiplied by 1.75 for all selected zones"
                lblDaylightFactorMultiplier.Visible = True
        End Select

        ' During initialisation this stops here, so the minimum percentages read from the zones
        ' are not overwritten by defaults.
        If bInit Then Exit Sub

        ' The rest runs only after a user choice, and casts the selected daylight-control item to
        ' ComboItem.
        Select Case CType(cmbDaylightControl.SelectedItem, ComboItem).EnumValue
            Case DaylightControlType.manual
                ' Manual resets to "0" but leaves ReadOnly alone. UpdateDaylightControl, which
                ' runs next in the combo handler, makes the box editable for manual.
                txtMinPercent.Text = "0"
            Case DaylightControlType.PhotocellDimming
                ' A CheckBox reports Checked for Indeterminate as well, so a mixed sensor state
                ' also gives 0. Without the sensor, the default is 50.
                If ckbBackSpaceSensor.Checked Then
                    txtMinPercent.Text = 0
                    txtMinPercent.ReadOnly = True
                Else
                    txtMinPercent.Text = 50
                    txtMinPercent.ReadOnly = True
                End If
            Case DaylightControlType.PhotocellOnOff
                If ckbBackSpaceSensor.Checked Then
                    txtMinPercent.Text = "0"
                    txtMinPercent.ReadOnly = True
                Else
                    txtMinPercent.Text = 50
                    txtMinPercent.ReadOnly = True
                End If

        End Select

    End Sub

    ''' <summary>
    ''' The box shows "-" only when every selected zone had zero display efficacy, because a mix
    ''' gives "&lt;Multi&gt;". In that case the display lighting panel is hidden even though
    ''' SetSelection made it visible.
    ''' </summary>
    Private Sub UpdateDisplayLighting()

        If txtDisplayLightingEfficacy.Text <> "-" Then
            tlpDL.Visible = True
            txtDisplayLightingEfficacy.ReadOnly = False
            ckbATS.Enabled = True
        Else
            tlpDL.Visible = False
            txtDisplayLightingEfficacy.ReadOnly = True
            ckbATS.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Reloads the same zones, which discards unapplied edits and re-reads each zone's stored
    ''' values.
    ''' </summary>
    Private Sub btnRefresh_Click(sender As Object, e As EventArgs) Handles btnRefresh.Click

        SetSelection(selZones)

    End Sub

    Private Sub cmdChanges_Click(sender As Object, e As EventArgs) Handles cmdChanges.Click

        ApplyChanges()

    End Sub

    ''' <summary>
    ''' Validates and writes every field into each zone in turn. At the first invalid value it shows
    ''' a message, selects the field and exits. Zones already processed, and the fields of the
    ''' current zone written before the failure, keep their new values. The Finally block still
    ''' refreshes the parent and ends the change.
    ''' </summary>
    Public Sub ApplyChanges()

        'Start the changes
        Try
            ' Starts a change covering all selected zones, paired with EndChange in the Finally
            ' block. Any failure here is swallowed and the edits still go ahead.
            frmMain.myProject.os.BeginChange("Lighting changes", selZones.ToArray)
        Catch ex As Exception

        End Try

        Try
        For Each z In selZones

            'Common
            If cmbAPD.SelectedItem.GetType IsNot GetType(String) Then z.APD = cmbAPD.SelectedItem.EnumValue
            If cmbDaylightControl.SelectedItem.GetType IsNot GetType(String) Then z.DaylightControl = cmbDaylightControl.SelectedItem.EnumValue
            If cmbLampType.SelectedItem.GetType IsNot GetType(String) Then z.LampType = cmbLampType.SelectedItem.EnumValue

            'Power
            Dim val As Double = 0
            If btnLightingEfficacyFunc.Checked Then
                z.bEfficacyLightingFunc = True
                ' The efficacy is parsed only for user-defined lamps. For the other types the box
                ' holds lookup text, which is never read back.
                If z.LampType = ZoneLampType.userdefined Then
                    ' "<Multi>" means the user did not type a common value, so each zone keeps its
                    ' own efficacy. The same rule applies to every text field below.
                    If txtLightingEfficacy.Text <> "<Multi>" Then
                        If Double.TryParse(txtLightingEfficacy.Text, val) Then
                            If val > 0 Then
                                z.LampEfficacy = val
                            Else
                                MsgBox("Lighting efficacy must be greater than 0")
                                txtLightingEfficacy.Focus()
                                txtLightingEfficacy.SelectAll()
                                Exit Sub
                            End If
                        Else
                            MsgBox("Lighting efficacy must be a number")
                            txtLightingEfficacy.Focus()
                            txtLightingEfficacy.SelectAll()
                            Exit Sub
                        End If
                    End If
                End If
            End If

            If btnLightingEfficiencyPer100LuxFunc.Checked Then
                z.bEfficacyLightingFunc = False
                If txtLampEfficiencyPer100Lux.Text <> "<Multi>" Then
                    If Double.TryParse(txtLampEfficiencyPer100Lux.Text, val) Then
                        If val > 0 Then
                            z.LampEfficiencyPer100Lux = val
                        Else
                            MsgBox("Lighting efficiency must be greater than 0")
                            txtLampEfficiencyPer100Lux.Focus()
                            txtLampEfficiencyPer100Lux.SelectAll()
                            Exit Sub
                        End If
                    Else
                        MsgBox("Lighting efficiency must be a number")
                        txtLampEfficiencyPer100Lux.Focus()
                        txtLampEfficiencyPer100Lux.SelectAll()
                        Exit Sub
                    End If
                End If
            End If

            'Display Lighting
            If z.DisplayLightingLampEfficacy <> 0 And txtDisplayLightingEfficacy.ReadOnly = False Then
                If txtDisplayLightingEfficacy.Text <> "<Multi>" Then
                    If Double.TryParse(txtDisplayLightingEfficacy.Text, val) Then
                        If val > 0 Then
                            z.DisplayLightingLampEfficacy = val
                        Else
                            MsgBox("Display lighting efficacy must be greater than 0")
                            txtDisplayLightingEfficacy.Focus()
                            txtDisplayLightingEfficacy.SelectAll()
                            Exit Sub
                        End If
                    Else
                        MsgBox("Display lighting efficacy must be a number")
                        txtDisplayLightingEfficacy.Focus()
                        txtDisplayLightingEfficacy.SelectAll()
                        Exit Sub
                    End If
                End If
                If ckbATS.CheckState <> CheckState.Indeterminate Then
                    z.DisplayLightingATS = ckbATS.Checked
                End If
            End If

            'Daylight Control
            Select Case z.DaylightControl
                Case DaylightControlType.manual
                    If txtCutOff.Text <> "<Multi>" Then
                        If Double.TryParse(txtCutOff.Text, val) Then
                            ' A cut off of zero is accepted. Only negative values are rejected.
                            If val >= 0 Then
                                z.AreaCutOff = val
                            Else
                                MsgBox("Area cut off must not be less than 0")
                                txtCutOff.Focus()
                                txtCutOff.SelectAll()
                                Exit Sub
                            End If
                        Else
                            MsgBox("Area cut off must be a number")
                            txtCutOff.Focus()
                            txtCutOff.SelectAll()
                            Exit Sub
                        End If
                    End If
                    If txtMinPercent.Text <> "<Multi>" Then
                        If Double.TryParse(txtMinPercent.Text, val) Then
                            ' The range is inclusive, so 0 and 100 are both accepted.
                            If val >= 0 And val <= 100 Then
                                z.MinimumPercentage = val
                            Else
                                MsgBox("Minimum percentage must be between 0 and 100")
                                txtMinPercent.Focus()
                                txtMinPercent.SelectAll()
                                Exit Sub
                            End If
                        Else
                            MsgBox("Minimum percentage must be a number")
                            txtMinPercent.Focus()
                            txtMinPercent.SelectAll()
                            Exit Sub
                        End If
                    End If
                Case DaylightControlType.PhotocellOnOff, DaylightControlType.PhotocellDimming


                    ' Dimming always gets 0. On/off takes the zone's stored TargetIlluminance, not
                    ' the text box, so a zone with a target of 300 gets a MinIlluminance of 300.
                    If z.DaylightControl = DaylightControlType.PhotocellDimming Then
                        z.MinIlluminance = 0
                    ElseIf z.DaylightControl = DaylightControlType.PhotocellOnOff Then
                        z.MinIlluminance = z.TargetIlluminance
                    End If


                    If txtParasiticPower.Text <> "<Multi>" Then
                        If Double.TryParse(txtParasiticPower.Text, val) Then
                            If val >= 0 Then
                                z.ParasiticPower = val
                            Else
                                MsgBox("Parasitic power must not be less than 0")
                                txtParasiticPower.Focus()
                                txtParasiticPower.SelectAll()
                                Exit Sub
                            End If
                        Else
                            MsgBox("Parasitic power must be a number")
                            txtParasiticPower.Focus()
                            txtParasiticPower.SelectAll()
                            Exit Sub
                        End If
                    End If
                    ' Indeterminate check boxes mean mixed values, so each zone keeps its own
                    ' setting.
                    If ckbPhotocell.CheckState <> CheckState.Indeterminate Then
                        z.PhotocellOnTimerClock = ckbPhotocell.Checked
                    End If

                    If ckbBackSpaceSensor.CheckState <> CheckState.Indeterminate Then
                        z.bBackSpaceSensor = ckbBackSpaceSensor.Checked
                    End If

                    If txtMinPercent.Text <> "<Multi>" Then
                        If Double.TryParse(txtMinPercent.Text, val) Then
                            If val >= 0 And val <= 100 Then
                                z.MinimumPercentage = val
                            Else
                                MsgBox("Minimum percentage must be between 0 and 100")
                                txtMinPercent.Focus()
                                txtMinPercent.SelectAll()
                                Exit Sub
                            End If
                        Else
                            MsgBox("Minimum percentage must be a number")
                            txtMinPercent.Focus()
                            txtMinPercent.SelectAll()
                            Exit Sub
                        End If
                    End If
                Case Else

            End Select

            'DayLightFactor
            If btnUserMethod.Checked Or btnBREMethod.Checked Then
                z.bUserDaylightFactor = btnUserMethod.Checked
            End If

        Next

        ' Reached only when every zone has passed validation. An early Exit Sub skips this line
        ' but still runs the Finally block, so bChanged stays set.
        bChanged = False

        Finally
        'Refresh content of the variable linked to myparent - fudge to simplyfy changes
        myParent.tvaLighting.Refresh()

        'End the changes
        Try
            ' Undo and redo availability is read only after the change has been closed. Any
            ' failure here is swallowed.
            frmMain.myProject.os.EndChange()
            myParent.btnUndo.Enabled = frmMain.myProject.os.CanUndo
            myParent.btnRedo.Enabled = frmMain.myProject.os.CanRedo
        Catch ex As Exception

        End Try
        End Try


    End Sub

    ''' <summary>
    ''' Text and check edits only mark the form changed; ApplyChanges reads the values back later.
    ''' </summary>
    Private Sub txtLightingEfficacy_TextChanged(sender As Object, e As EventArgs) Handles txtLightingEfficacy.TextChanged

        If bInit Then Exit Sub

        bChanged = True

    End Sub

    Private Sub txtLampEfficiencyPer100Lux_TextChanged(sender As Object, e As EventArgs) Handles txtLampEfficiencyPer100Lux.TextChanged

        If bInit Then Exit Sub

        bChanged = True

    End Sub

    Private Sub btnBREMethod_CheckedChanged(sender As Object, e As EventArgs) Handles btnBREMethod.CheckedChanged

        If bInit Then Exit Sub

        bChanged = True

    End Sub

    Private Sub btnUserMethod_CheckedChanged(sender As Object, e As EventArgs) Handles btnUserMethod.CheckedChanged

        If bInit Then Exit Sub

        bChanged = True

    End Sub

    Private Sub txtDesignDF_TextChanged(sender As Object, e As EventArgs) Handles txtDesignDF.TextChanged

        If bInit Then Exit Sub

        bChanged = True

    End Sub

    Private Sub txtUserDF_TextChanged(sender As Object, e As EventArgs) Handles txtUserDF.TextChanged

        If bInit Then Exit Sub

        bChanged = True

    End Sub

    Private Sub txtMinPercent_TextChanged(sender As Object, e As EventArgs) Handles txtMinPercent.TextChanged

        If bInit Then Exit Sub

        bChanged = True

    End Sub

    Private Sub txtTargetIlluminance_TextChanged(sender As Object, e As EventArgs) Handles txtTargetIlluminance.TextChanged

        If bInit Then Exit Sub

        bChanged = True

    End Sub

    Private Sub txtMinIlluminance_TextChanged(sender As Object, e As EventArgs) Handles txtMinIlluminance.TextChanged

        If bInit Then Exit Sub

        bChanged = True

    End Sub

    Private Sub txtParasiticPower_TextChanged(sender As Object, e As EventArgs) Handles txtParasiticPower.TextChanged

        If bInit Then Exit Sub

        bChanged = True

    End Sub

    Private Sub ckbPhotocell_CheckedChanged(sender As Object, e As EventArgs) Handles ckbPhotocell.CheckedChanged

        If bInit Then Exit Sub

        bChanged = True

    End Sub

    Private Sub txtCutOff_TextChanged(sender As Object, e As EventArgs) Handles txtCutOff.TextChanged

        If bInit Then Exit Sub

        bChanged = True

    End Sub

    Private Sub txtDisplayLightingEfficacy_TextChanged(sender As Object, e As EventArgs) Handles txtDisplayLightingEfficacy.TextChanged

        If bInit Then Exit Sub

        bChanged = True

    End Sub

    Private Sub ckbATS_CheckedChanged(sender As Object, e As EventArgs) Handles ckbATS.CheckedChanged

        If bInit Then Exit Sub

        bChanged = True

    End Sub
End Class

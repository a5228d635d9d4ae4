' Edits the lighting settings of the zones selected in the parent wizard's lighting tree. Each
' selected node whose Tag is a LightingZoneNode carries a Zone in that object's own Tag.
' InitializeForm fills the three combo boxes with enum-backed items, then loads the controls from
' the first zone node in the selection. The change handlers for daylight control, back-space
' sensor and lighting function then show, hide or lock dependent fields and fill in derived
' values. cmdOK validates every field and writes it to every selected zone, while cmdChanges
' compares the form with the first zone and writes only the fields that differ; both hide the form
' on success and stay open at the first invalid value.
Imports UKBRData
Imports UKBRData.Functions

Public Class frmLightEdit
    ''' <summary>
    ''' Must be assigned before the form loads, since InitializeForm and both save handlers walk
    ''' myParent.tvaLighting.SelectedNodes to find the zones they read and write.
    ''' </summary>
    Public myParent As frmTBDWizard
    ''' <summary>
    ''' Zone shown when the form was filled: the first lighting-zone node in the selection. The
    ''' lamp-type handler reads it to restore the user-entered efficacy when User Defined is picked
    ''' again, so it must be set before cmbLampType gets a selection.
    ''' </summary>
    Dim selZone As Zone
    ''' <summary>
    ''' Load fires only on the first showing of an instance. Because the OK and Cancel buttons hide
    ''' rather than close, a reused instance has to call InitializeForm again to reflect a new tree
    ''' selection.
    ''' </summary>
    Private Sub frmLightEdit_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Call Me.InitializeForm()
    End Sub
    ''' <summary>
    ''' Rebuilds all combo lists, then copies the first zone's values into the controls. Setting
    ''' combo and check selections here raises their change handlers. Those handlers rewrite
    ''' dependent fields, so the order of the assignments below decides which value finally shows.
    ''' </summary>
    Public Sub InitializeForm()
        Dim i As Integer
        ' cmbAPD
        cmbAPD.Items.Clear()
        Dim itm As ComboItem
        ' Each ComboItem pairs an enum value with its display text. Later code finds and reads
        ' items through EnumValue only, never through their list position.
        itm = New ComboItem(APDType.Basic, APDToString(APDType.Basic))
        Dim itmHighFrequencyWindow As ComboItem = New ComboItem(APDType.HighFrequencyWindow, APDToString(APDType.HighFrequencyWindow))
        Dim itmArchPub As ComboItem = New ComboItem(APDType.ArchetypePublic, APDToString(APDType.ArchetypePublic))
        Dim itmArchPubEnh As ComboItem = New ComboItem(APDType.ArchetypePublicEnhanced, APDToString(APDType.ArchetypePublicEnhanced))
        Dim itmArchPriv As ComboItem = New ComboItem(APDType.ArchetypePrivate, APDToString(APDType.ArchetypePrivate))
        cmbAPD.Items.Add(itm)
        cmbAPD.Items.Add(itmHighFrequencyWindow)
        cmbAPD.Items.Add(itmArchPub)
        cmbAPD.Items.Add(itmArchPubEnh)
        cmbAPD.Items.Add(itmArchPriv)

        ' cmbDaylightControl
        cmbDaylightControl.Items.Clear()
        itm = New ComboItem(DaylightControlType.None, DaylightControlToString(DaylightControlType.None))
        Dim itmDaylight As ComboItem = New ComboItem(DaylightControlType.Daylight, DaylightControlToString(DaylightControlType.Daylight))
        Dim itmAbsence As ComboItem = New ComboItem(DaylightControlType.Absence, DaylightControlToString(DaylightControlType.Absence))
        Dim itmAbsenceDaylight = New ComboItem(DaylightControlType.AbsenceDaylight, DaylightControlToString(DaylightControlType.AbsenceDaylight))
        ' The list order here (None, Daylight, AbsenceDaylight, Absence) differs from the order of
        ' declaration. Because selection is matched by EnumValue, the order only affects what the
        ' user sees.
        cmbDaylightControl.Items.Add(itm)
        cmbDaylightControl.Items.Add(itmDaylight)
        cmbDaylightControl.Items.Add(itmAbsenceDaylight)
        cmbDaylightControl.Items.Add(itmAbsence)

        ' cmbLampType
        cmbLampType.Items.Clear()
        Dim itmUser As ComboItem = New ComboItem(ZoneLampType.UserDefined, ZoneLampTypeToString(ZoneLampType.UserDefined))
        Dim itmFluorescent As ComboItem = New ComboItem(ZoneLampType.Fluorescent, ZoneLampTypeToString(ZoneLampType.Fluorescent))
        Dim itmCompactFLT As ComboItem = New ComboItem(ZoneLampType.FluorCompact, ZoneLampTypeToString(ZoneLampType.FluorCompact))
        Dim itmTungstenFLV As ComboItem = New ComboItem(ZoneLampType.TungstenFLV, ZoneLampTypeToString(ZoneLampType.TungstenFLV))
        Dim itmTungstenGLS As ComboItem = New ComboItem(ZoneLampType.TungstenGLS, ZoneLampTypeToString(ZoneLampType.TungstenGLS))
        Dim itmTungstenHalogen As ComboItem = New ComboItem(ZoneLampType.TungstenHalogen, ZoneLampTypeToString(ZoneLampType.TungstenHalogen))
        Dim itmMetalHalide As ComboItem = New ComboItem(ZoneLampType.MetalHalide, ZoneLampTypeToString(ZoneLampType.MetalHalide))
        Dim itmHPS As ComboItem = New ComboItem(ZoneLampType.HPSodium, ZoneLampTypeToString(ZoneLampType.HPSodium))
        Dim itmHPL As ComboItem = New ComboItem(ZoneLampType.HPMercury, ZoneLampTypeToString(ZoneLampType.HPMercury))
        Dim itmInductionLamps As ComboItem = New ComboItem(ZoneLampType.InductionLampsLT, ZoneLampTypeToString(ZoneLampType.InductionLampsLT))
        Dim itmLPS As ComboItem = New ComboItem(ZoneLampType.LP, ZoneLampTypeToString(ZoneLampType.LP))
        Dim itmOLED As ComboItem = New ComboItem(ZoneLampType.OLED, ZoneLampTypeToString(ZoneLampType.OLED))
        Dim itmLEDGeneral As ComboItem = New ComboItem(ZoneLampType.LED, ZoneLampTypeToString(ZoneLampType.LED))
        cmbLampType.Items.Add(itmUser)
        cmbLampType.Items.Add(itmFluorescent)
        cmbLampType.Items.Add(itmCompactFLT)
        cmbLampType.Items.Add(itmTungstenFLV)
        cmbLampType.Items.Add(itmTungstenGLS)
        cmbLampType.Items.Add(itmTungstenHalogen)
        cmbLampType.Items.Add(itmMetalHalide)
        cmbLampType.Items.Add(itmHPS)
        cmbLampType.Items.Add(itmHPL)
        cmbLampType.Items.Add(itmInductionLamps)
        cmbLampType.Items.Add(itmLPS)
        cmbLampType.Items.Add(itmOLED)
        cmbLampType.Items.Add(itmLEDGeneral)


        ' Untyped, so o.Tag and o.GetType are late-bound calls. Only nodes whose Tag is a
        ' LightingZoneNode are used; any other node type in the selection is skipped.
        Dim o
        For Each tn In Me.myParent.tvaLighting.SelectedNodes
            o = tn.Tag
            If o.GetType Is GetType(frmTBDWizard.LightingZoneNode) Then
                selZone = o.Tag
                Me.txtTargetIlluminance.Text = selZone.TargetIlluminance
                ' Linear search by enum value. If no item matches, SelectedIndex stays unchanged
                ' and the combo keeps any earlier selection.
                For i = 0 To cmbAPD.Items.Count - 1
                    Dim cmbItm As ComboItem = cmbAPD.Items.Item(i)
                    If cmbItm.EnumValue = selZone.APD Then
                        cmbAPD.SelectedIndex = i
                        Exit For
                    End If
                Next
                For i = 0 To cmbDaylightControl.Items.Count - 1
                    Dim cmbItm As ComboItem = cmbDaylightControl.Items.Item(i)
                    If cmbItm.EnumValue = selZone.DaylightControl Then
                        cmbDaylightControl.SelectedIndex = i
                        Exit For
                    End If
                Next
                ' If this changes the check state, UpdateBackSensor runs again with the new sensor
                ' state, after the daylight combo has already been set.
                ckbBackSpaceSensor.Checked = selZone.bBackSpaceSensor
                For i = 0 To cmbLampType.Items.Count - 1
                    Dim cmbItm As ComboItem = cmbLampType.Items.Item(i)
                    If cmbItm.EnumValue = selZone.LampType Then
                        cmbLampType.SelectedIndex = i
                        Exit For
                    End If
                Next
                ' A User Defined lamp shows the zone's own efficacy as an editable number. Any
                ' other type shows two looked-up values as text, which the save handlers cannot
                ' parse as a number and so never write back.
                If selZone.LampType = ZoneLampType.UserDefined Then
                    txtLightingEfficacy.Text = selZone.LampEfficacy
                    txtLightingEfficacy.ReadOnly = False
                Else
                    Dim EffacyNo As String = LampTypeEfficacyLookup(selZone.LampType, LitType.Side_Lit)
                    Dim EffacyTop As String = LampTypeEfficacyLookup(selZone.LampType, LitType.Roof_Lit)
                    ' If the side-lit lookup gives 60 and the roof-lit lookup gives 55, the box
                    ' reads "60 No/Side lit, 55 Top lit".
                    Dim TextStr As String = EffacyNo & " No/Side lit, " & EffacyTop & " Top lit"
                    txtLightingEfficacy.Text = TextStr
                    txtLightingEfficacy.ReadOnly = True
                End If

                ' display light
                If selZone.DisplayLightingLampEfficacy = 0 Then
                    txtDisplayLightingEfficacy.Text = "-"
                    txtDisplayLightingEfficacy.ReadOnly = True
                    ckbATS.Enabled = False
                Else
                    txtDisplayLightingEfficacy.Text = selZone.DisplayLightingLampEfficacy
                    ckbATS.Checked = selZone.DisplayLightingATS
                    txtDisplayLightingEfficacy.ReadOnly = False
                    ckbATS.Enabled = True
                End If

                ' daylight factor
                If selZone.bUserDaylightFactor = True Then
                    btnUserMethod.Checked = True
                    btnBREMethod.Checked = False
                Else
                    btnUserMethod.Checked = False
                    btnBREMethod.Checked = True
                End If

                ' Filled even when the current daylight control hides these boxes, so switching
                ' the combo later reveals the zone's stored values.
                Me.txtCutOff.Text = selZone.AreaCutOff
                Me.txtMinPercent.Text = selZone.MinimumPercentage
                Me.txtUserDF.Text = selZone.UserDaylightFactor
                Me.txtParasiticPower.Text = selZone.ParasiticPower
                Me.ckbPhotocell.Checked = selZone.PhotocellOnTimerClock

                ' lighting function
                Me.btnLightingEfficacyFunc.Checked = selZone.bEfficacyLightingFunc
                ' The two radio buttons are always set to opposite states. Their CheckedChanged
                ' handlers call UpdateLightingFuncType, which locks the field that does not belong
                ' to the chosen method.
                Me.btnLightingEfficiencyPer100LuxFunc.Checked = Not selZone.bEfficacyLightingFunc
                Me.txtLampEfficiencyPer100Lux.Text = selZone.LampEfficiencyPer100Lux
                btnUserMethod.Checked = selZone.bUserDaylightFactor
                ' For display only, with two decimals (2.5 shows as "2.50"). No save path reads
                ' txtDesignDF back.
                txtDesignDF.Text = Format(selZone.DesignDaylightFactor, "0.00")
                txtUserDF.Text = selZone.UserDaylightFactor
                ' Only the first lighting-zone node is loaded. With several zones selected, the
                ' form shows that zone's values.
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Writes every form field to every selected lighting zone, whether or not it changed. A
    ''' validation failure shows a message, focuses and selects the bad box, and leaves the loop.
    ''' Zones handled earlier in the loop keep the values already written, and the form stays open.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Dim o
        For Each tn In Me.myParent.tvaLighting.SelectedNodes
            o = tn.Tag
            If o.GetType Is GetType(frmTBDWizard.LightingZoneNode) Then
                Dim z As Zone = o.Tag
                Dim cmbItm As ComboItem
                Dim dNum As Double = 0

                ' Automatic Presence Detection
                cmbItm = cmbAPD.SelectedItem
                ' SelectedItem is cast to ComboItem, so each of the three combos must have a
                ' selection, which InitializeForm's matching provides.
                z.APD = cmbItm.EnumValue

                'Light control
                cmbItm = cmbDaylightControl.SelectedItem
                z.DaylightControl = cmbItm.EnumValue

                'Lamp Type
                cmbItm = cmbLampType.SelectedItem
                z.LampType = cmbItm.EnumValue

                ' a dNum must be 0 when the user leaves it blank
                dNum = 0

                z.bEfficacyLightingFunc = btnLightingEfficacyFunc.Checked
                If btnLightingEfficacyFunc.Checked = True Then
                    z.bEfficacyLightingFunc = True
                    If z.LampType = ZoneLampType.UserDefined Then
                        If Double.TryParse(txtLightingEfficacy.Text, dNum) Then
                            ' Zero counts as invalid: efficacy must be strictly positive, e.g. 0
                            ' is rejected while 0.1 is accepted.
                            If dNum > 0 Then
                                z.LampEfficacy = dNum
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
                Else
                    ' The per-100-lux value is validated and stored only in this mode. In efficacy
                    ' mode it is left unchanged.
                    z.bEfficacyLightingFunc = False
                    If Double.TryParse(txtLampEfficiencyPer100Lux.Text, dNum) Then
                        If dNum > 0 Then
                            z.LampEfficiencyPer100Lux = dNum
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

                ' display lighting
                If z.DisplayLightingLampEfficacy <> 0 And txtDisplayLightingEfficacy.ReadOnly = False Then
                    If Double.TryParse(txtDisplayLightingEfficacy.Text, dNum) Then
                        If dNum > 0 Then
                            z.DisplayLightingLampEfficacy = dNum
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
                    ' The check state is stored only after the efficacy passes validation, and
                    ' only for zones that have display lighting.
                    z.DisplayLightingATS = ckbATS.Checked
                End If

                'Minimum Illuminance
                Select Case z.DaylightControl
                    Case DaylightControlType.None
                    Case DaylightControlType.Daylight
                        ' Plain daylight control stores zero minimum illuminance and takes an
                        ' editable cut-off of zero or more plus a percentage from 0 to 100.
                        z.MinIlluminance = 0
                        'cut off area
                        If Double.TryParse(Me.txtCutOff.Text, dNum) Then
                            If dNum >= 0 Then
                                z.AreaCutOff = dNum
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
                        If Double.TryParse(Me.txtMinPercent.Text, dNum) Then
                            If dNum >= 0 And dNum <= 100 Then
                                z.MinimumPercentage = dNum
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
                    ' Absence stores zero minimum illuminance. Absence with daylight stores the
                    ' zone's target illuminance, which this form displays but never writes back.
                    Case DaylightControlType.Absence, DaylightControlType.AbsenceDaylight
                        If z.DaylightControl = DaylightControlType.Absence Then
                            z.MinIlluminance = 0
                        Else
                            z.MinIlluminance = z.TargetIlluminance
                        End If
                        If Double.TryParse(txtParasiticPower.Text, dNum) Then
                            If dNum >= 0 Then
                                z.ParasiticPower = dNum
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
                        ' Photocell and back-space sensor flags are saved only for the two absence
                        ' types, even though InitializeForm shows them for every zone.
                        z.PhotocellOnTimerClock = ckbPhotocell.Checked
                        z.bBackSpaceSensor = ckbBackSpaceSensor.Checked
                        ' In the absence modes txtMinPercent is read-only and was filled by
                        ' UpdateBackSensor (0 with a back-space sensor, 50 without), so this range
                        ' check normally passes.
                        If Double.TryParse(txtMinPercent.Text, dNum) Then
                            If dNum >= 0 And dNum <= 100 Then
                                z.MinimumPercentage = dNum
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
                End Select
                ' Saved for every control type, including None, where the radio buttons are
                ' hidden.
                z.bUserDaylightFactor = btnUserMethod.Checked
            End If
        Next
        ' Hidden rather than closed, so the instance and its controls survive for the next
        ' showing.
        Me.Hide()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Swaps the efficacy box between an editable user value and the read-only looked-up text.
    ''' Picking User Defined again restores selZone's stored efficacy, not whatever was typed
    ''' before.
    ''' </summary>
    Private Sub cmbLampType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLampType.SelectedIndexChanged
        Dim cmbItm As ComboItem
        cmbItm = cmbLampType.SelectedItem
        If cmbItm.EnumValue = ZoneLampType.UserDefined Then
            txtLightingEfficacy.Text = selZone.LampEfficacy
            txtLightingEfficacy.ReadOnly = False
            Exit Sub
        End If
        Dim EffacyNo As String = LampTypeEfficacyLookup(cmbItm.EnumValue, LitType.Side_Lit)
        Dim EffacyTop As String = LampTypeEfficacyLookup(cmbItm.EnumValue, LitType.Roof_Lit)
        Dim TextStr As String = EffacyNo & " No/Side lit, " & EffacyTop & " Top lit"
        txtLightingEfficacy.Text = TextStr
        txtLightingEfficacy.ReadOnly = True
    End Sub

    ''' <summary>
    ''' Visibility is updated first, and then the derived minimum values for the newly chosen
    ''' control type are filled in.
    ''' </summary>
    Private Sub cmbDaylightControl_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbDaylightControl.SelectedIndexChanged
        UpdateForm()
        Me.UpdateBackSensor()
    End Sub

    ''' <summary>
    ''' Sets visibility and read-only state per daylight control type. Absence and AbsenceDaylight
    ''' share one layout. txtMinPercent is editable only under Daylight, where the user enters the
    ''' percentage directly.
    ''' </summary>
    Public Sub UpdateForm()
        Dim cmbItm As ComboItem
        cmbItm = cmbDaylightControl.SelectedItem
        Select Case cmbItm.EnumValue
            Case DaylightControlType.None
                lblCutOff.Visible = False
                txtCutOff.Visible = False
                txtMinPercent.Visible = False
                lblMinPercent.Visible = False
                groupDF.Visible = False
                btnBREMethod.Visible = False
                btnUserMethod.Visible = False
                txtDesignDF.Visible = False
                txtUserDF.Visible = False
                txtParasiticPower.Visible = False
                lblParasiticPower.Visible = False
                ckbPhotocell.Visible = False
                ckbBackSpaceSensor.Visible = False
                txtMinIlluminance.Visible = False
                lblMinIlluminance.Visible = False
            Case DaylightControlType.Daylight
                lblCutOff.Visible = True
                txtCutOff.Visible = True
                txtMinPercent.Visible = True
                lblMinPercent.Visible = True
                txtMinPercent.ReadOnly = False
                groupDF.Visible = True
                btnBREMethod.Visible = True
                btnUserMethod.Visible = True
                txtDesignDF.Visible = True
                txtUserDF.Visible = True
                txtParasiticPower.Visible = False
                lblParasiticPower.Visible = False
                ckbPhotocell.Visible = False
                ckbBackSpaceSensor.Visible = False
                txtMinIlluminance.Visible = False
                lblMinIlluminance.Visible = False
            Case DaylightControlType.AbsenceDaylight
                lblCutOff.Visible = False
                txtCutOff.Visible = False
                txtMinPercent.Visible = True
                txtMinPercent.ReadOnly = True
                lblMinPercent.Visible = True
                groupDF.Visible = True
                btnBREMethod.Visible = True
                btnUserMethod.Visible = True
                txtDesignDF.Visible = True
                txtUserDF.Visible = True
                txtParasiticPower.Visible = True
                lblParasiticPower.Visible = True
                ckbPhotocell.Visible = True
                ckbBackSpaceSensor.Visible = True
                txtMinIlluminance.Visible = True
                lblMinIlluminance.Visible = True

            Case DaylightControlType.Absence
                lblCutOff.Visible = False
                txtCutOff.Visible = False
                txtMinPercent.Visible = True
                txtMinPercent.ReadOnly = True
                lblMinPercent.Visible = True
                groupDF.Visible = True
                btnBREMethod.Visible = True
                btnUserMethod.Visible = True
                txtDesignDF.Visible = True
                txtUserDF.Visible = True
                txtParasiticPower.Visible = True
                lblParasiticPower.Visible = True
                ckbPhotocell.Visible = True
                ckbBackSpaceSensor.Visible = True
                txtMinIlluminance.Visible = True
                lblMinIlluminance.Visible = True
        End Select
    End Sub

    Private Sub ckbBackSpaceSensor_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ckbBackSpaceSensor.CheckedChanged
        Me.UpdateBackSensor()
    End Sub

    ''' <summary>
    ''' Fills the derived minimum illuminance and minimum percentage from the control type and the
    ''' back-space sensor check. Both boxes are made read-only in the absence modes, and the
    ''' multiplier label appears only when the sensor is off.
    ''' </summary>
    Public Sub UpdateBackSensor()
        Dim cmbItm As ComboItem
        cmbItm = cmbDaylightControl.SelectedItem
        Select Case cmbItm.EnumValue
            Case DaylightControlType.None
                lblDaylightFactorMultiplier.Visible = False
            Case DaylightControlType.Daylight
                ' Daylight resets the percentage box to 0. During InitializeForm the zone's stored
                ' percentage is written afterwards, so this reset only sticks for a change the
                ' user makes.
                txtMinPercent.Text = "0"
                lblDaylightFactorMultiplier.Visible = False
            Case DaylightControlType.AbsenceDaylight  'Daylight & Absence Control
                If ckbBackSpaceSensor.Checked = True Then
                    ' With daylight and absence together, the minimum illuminance equals the
                    ' target, e.g. a target of 500 shows 500, matching what the save handlers
                    ' store.
                    txtMinIlluminance.Text = txtTargetIlluminance.Text
                    txtMinIlluminance.ReadOnly = True
                    txtMinPercent.Text = 0
                    txtMinPercent.ReadOnly = True
                    lblDaylightFactorMultiplier.Visible = False
                Else
                    txtMinIlluminance.Text = txtTargetIlluminance.Text
                    txtMinIlluminance.ReadOnly = True
                    ' Without a back-space sensor the percentage is fixed at 50. With one it is
                    ' fixed at 0.
                    txtMinPercent.Text = 50
                    txtMinPercent.ReadOnly = True
                    lblDaylightFactorMultiplier.Visible = True
                End If

            Case DaylightControlType.Absence
                If ckbBackSpaceSensor.Checked = True Then
                    txtMinIlluminance.Text = 0
                    txtMinIlluminance.ReadOnly = True
                    txtMinPercent.Text = 0
                    txtMinPercent.ReadOnly = True
                    lblDaylightFactorMultiplier.Visible = False
                Else
                    ' CDbl needs txtTargetIlluminance to hold numeric text, as filled from the
                    ' zone. A target of 500 gives a displayed minimum of 250, though the save
                    ' handlers store 0 for Absence.
                    txtMinIlluminance.Text = CDbl(txtTargetIlluminance.Text) / 2
                    txtMinIlluminance.ReadOnly = True
                    txtMinPercent.Text = 50
                    txtMinPercent.ReadOnly = True
                    lblDaylightFactorMultiplier.Visible = True
                End If

        End Select
    End Sub

    Private Sub btnLightingEfficacyFunc_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLightingEfficacyFunc.CheckedChanged
        Me.UpdateLightingFuncType()
    End Sub

    Private Sub btnLightingEfficiencyPer100LuxFunc_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLightingEfficiencyPer100LuxFunc.CheckedChanged
        Me.UpdateLightingFuncType()
    End Sub

    ''' <summary>
    ''' Keeps the two lighting methods exclusive. The per-100-lux box is editable only in its own
    ''' mode, the lamp-type combo is visible only in efficacy mode, and the efficacy box is editable
    ''' only for efficacy mode with a User Defined lamp.
    ''' </summary>
    Public Sub UpdateLightingFuncType()
        If btnLightingEfficacyFunc.Checked Then
            txtLampEfficiencyPer100Lux.ReadOnly = True
            cmbLampType.Visible = True
            lblLampType.Visible = True
        Else
            txtLampEfficiencyPer100Lux.ReadOnly = False
            cmbLampType.Visible = False
            lblLampType.Visible = False
        End If
        Dim cmbItm As ComboItem
        cmbItm = cmbLampType.SelectedItem
        If btnLightingEfficacyFunc.Checked And cmbItm.EnumValue = ZoneLampType.UserDefined Then
            txtLightingEfficacy.ReadOnly = False
        Else
            txtLightingEfficacy.ReadOnly = True
        End If
    End Sub

    ''' <summary>
    ''' Writes to all selected zones only the fields the user changed. A first pass compares the
    ''' form with the first zone and records a flag for each field that differs. A second pass
    ''' writes flagged fields to every zone and leaves the others with each zone's own value.
    ''' </summary>
    Private Sub cmdChanges_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdChanges.Click
        Dim bAPD, bDaylightControl, bLampType, bDLasLampEffacay, bLampEfficacy, bDLasLampEffiPer100, bDisplayEffacy, bDisplayATS As Boolean
        Dim bCutOff, bMinPercent, bParasitic, bPhotocell, bBackSensorSensor, bSourceTBD As Boolean
        bAPD = False
        bDaylightControl = False
        bLampType = False
        bDLasLampEffacay = False
        bLampEfficacy = False
        bDLasLampEffiPer100 = False
        bDisplayEffacy = False
        bDisplayATS = False
        bCutOff = False
        bMinPercent = False
        bParasitic = False
        bPhotocell = False
        bBackSensorSensor = False
        bSourceTBD = False

        ' With three zones set to Basic, Basic and ArchetypePrivate, leaving the combo on Basic
        ' (the first zone's value) sets no flag, so the third zone keeps ArchetypePrivate. Picking
        ' ArchetypePublic sets bAPD, and all three zones receive it.
        For Each tn In Me.myParent.tvaLighting.SelectedNodes
            Dim o = tn.Tag
            If o.GetType Is GetType(frmTBDWizard.LightingZoneNode) Then
                Dim z As Zone = o.Tag
                Dim cmbItm As ComboItem
                Dim dNum As Double = 0

                ' Automatic Presence Detection
                cmbItm = cmbAPD.SelectedItem
                If z.APD <> cmbItm.EnumValue Then
                    bAPD = True
                End If

                'Light control
                cmbItm = cmbDaylightControl.SelectedItem
                If z.DaylightControl <> cmbItm.EnumValue Then
                    bDaylightControl = True
                End If

                'Lamp Type
                cmbItm = cmbLampType.SelectedItem
                If z.LampType <> cmbItm.EnumValue Then
                    bLampType = True
                End If

                ' lighting function start
                If z.bEfficacyLightingFunc <> Me.btnLightingEfficacyFunc.Checked Then
                    bDLasLampEffacay = True
                End If

                dNum = 0
                ' When the box holds looked-up text for a non-user lamp type, TryParse fails, so
                ' the flag stays False and no zone's efficacy is overwritten.
                If Double.TryParse(txtLightingEfficacy.Text, dNum) Then
                    If z.LampEfficacy <> dNum Then
                        bLampEfficacy = True
                    End If
                End If

                dNum = 0
                If Double.TryParse(txtLampEfficiencyPer100Lux.Text, dNum) Then
                    If z.LampEfficiencyPer100Lux <> dNum Then
                        bDLasLampEffiPer100 = True
                    End If
                End If

                ' display lighting
                If z.DisplayLightingLampEfficacy <> 0 And txtDisplayLightingEfficacy.ReadOnly = False Then
                    dNum = 0
                    If Double.TryParse(txtDisplayLightingEfficacy.Text, dNum) Then
                        If z.DisplayLightingLampEfficacy <> dNum Then
                            bDisplayEffacy = True
                        End If
                    End If
                    If z.DisplayLightingATS <> ckbATS.Checked Then
                        bDisplayATS = True
                    End If
                End If


                'Minimum Illuminance
                'cut off area
                dNum = 0
                ' Cut-off, percentage and parasitic power are compared whether or not their boxes
                ' are visible, so only a real edit, or a derived value that UpdateBackSensor
                ' changed, sets these flags.
                If Double.TryParse(Me.txtCutOff.Text, dNum) Then
                    If z.AreaCutOff <> dNum Then
                        bCutOff = True
                    End If
                End If

                dNum = 0
                If Double.TryParse(Me.txtMinPercent.Text, dNum) Then
                    If z.MinimumPercentage <> dNum Then
                        bMinPercent = True
                    End If
                End If

                'Parasitic Power
                dNum = 0
                If Double.TryParse(txtParasiticPower.Text, dNum) Then
                    If z.ParasiticPower <> dNum Then
                        bParasitic = True
                    End If
                End If

                If z.PhotocellOnTimerClock <> ckbPhotocell.Checked Then
                    bPhotocell = True
                End If

                If z.bBackSpaceSensor <> ckbBackSpaceSensor.Checked Then
                    bBackSensorSensor = True
                End If

                If z.bUserDaylightFactor <> Me.btnUserMethod.Checked Then
                    bSourceTBD = True
                End If

                ' Only the first lighting-zone node is compared, matching the zone InitializeForm
                ' displayed.
                Exit For
            End If
        Next

        ' Every visible value is still validated for each zone, even when its flag is off. An
        ' invalid unchanged field therefore blocks the save, and zones earlier in the loop keep
        ' the changes already written.
        For Each tn In Me.myParent.tvaLighting.SelectedNodes
            Dim o = tn.Tag
            If o.GetType Is GetType(frmTBDWizard.LightingZoneNode) Then
                Dim z As Zone = o.Tag
                Dim cmbItm As ComboItem
                Dim dNum As Double = 0

                ' Automatic Presence Detection
                cmbItm = cmbAPD.SelectedItem
                If bAPD Then
                    z.APD = cmbItm.EnumValue
                End If

                'Light control
                cmbItm = cmbDaylightControl.SelectedItem
                If bDaylightControl Then
                    z.DaylightControl = cmbItm.EnumValue
                End If

                'Lamp Type
                cmbItm = cmbLampType.SelectedItem
                If bLampType Then
                    z.LampType = cmbItm.EnumValue
                End If

                ' lighting function start
                ' a dNum must be 0 when the user leaves it blank
                dNum = 0
                If bDLasLampEffacay Then
                    z.bEfficacyLightingFunc = Me.btnLightingEfficacyFunc.Checked
                End If

                ' The efficacy-or-per-100-lux branch follows the form's radio state, not the
                ' zone's stored flag, even when bDLasLampEffacay is False.
                If btnLightingEfficacyFunc.Checked = True Then
                    ' Only a User zone while the form shows User checks the efficacy: for another
                    ' lamp type the box holds the looked-up text.
                    If z.LampType = ZoneLampType.UserDefined And cmbItm.EnumValue = ZoneLampType.UserDefined Then
                        If Double.TryParse(txtLightingEfficacy.Text, dNum) Then
                            If dNum > 0 Then
                                If bLampEfficacy Then
                                    z.LampEfficacy = dNum
                                End If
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
                Else
                    If Double.TryParse(txtLampEfficiencyPer100Lux.Text, dNum) Then
                        If dNum > 0 Then
                            If bDLasLampEffiPer100 Then
                                z.LampEfficiencyPer100Lux = dNum
                            End If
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

                ' display lighting
                If z.DisplayLightingLampEfficacy <> 0 And txtDisplayLightingEfficacy.ReadOnly = False Then
                    If Double.TryParse(txtDisplayLightingEfficacy.Text, dNum) Then
                        If dNum > 0 Then
                            If bDisplayEffacy Then
                                z.DisplayLightingLampEfficacy = dNum
                            End If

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
                    If bDisplayATS Then
                        z.DisplayLightingATS = ckbATS.Checked
                    End If
                End If

                'Minimum Illuminance
                Select Case z.DaylightControl
                    Case DaylightControlType.None
                    Case DaylightControlType.Daylight
                        ' Minimum illuminance is recomputed for every zone, whatever its flags,
                        ' because it follows only from the control type and the zone's target.
                        z.MinIlluminance = 0
                        'cut off area
                        If Double.TryParse(Me.txtCutOff.Text, dNum) Then
                            If dNum >= 0 Then
                                If bCutOff Then
                                    z.AreaCutOff = dNum
                                End If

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
                        If Double.TryParse(Me.txtMinPercent.Text, dNum) Then
                            If dNum >= 0 And dNum <= 100 Then
                                If bMinPercent Then
                                    z.MinimumPercentage = dNum
                                End If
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

                    Case DaylightControlType.Absence, DaylightControlType.AbsenceDaylight
                        If z.DaylightControl = DaylightControlType.Absence Then
                            z.MinIlluminance = 0
                        Else
                            z.MinIlluminance = z.TargetIlluminance
                        End If


                        If Double.TryParse(txtParasiticPower.Text, dNum) Then
                            If dNum >= 0 Then
                                If bParasitic Then
                                    z.ParasiticPower = dNum
                                End If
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

                        If bPhotocell Then
                            z.PhotocellOnTimerClock = Me.ckbPhotocell.Checked
                        End If

                        If bBackSensorSensor Then
                            z.bBackSpaceSensor = Me.ckbBackSpaceSensor.Checked
                        End If


                        If Double.TryParse(txtMinPercent.Text, dNum) Then
                            If dNum >= 0 And dNum <= 100 Then
                                If bMinPercent Then
                                    ' The same bMinPercent flag covers both branches. The
                                    ' percentage written is the read-only derived value when the
                                    ' form is in an absence mode.
                                    z.MinimumPercentage = dNum
                                End If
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
                End Select
                ' Written regardless of the zone's control type, just as in cmdOK, but only when
                ' the radio choice differed from the first zone.
                If bSourceTBD Then
                    z.bUserDaylightFactor = btnUserMethod.Checked
                End If

            End If
        Next
        ' Reached only when every selected zone passed validation.
        Me.Hide()
    End Sub
End Class

' Edits the lighting settings of one or many selected zones in a single panel. SetSelection resets
' every control, then InitializeForm walks the zones and feeds each value through the CheckSet
' helpers. A field on which all zones agree shows that value; a field where they differ shows
' "<Multi>" in text boxes and combos, or an indeterminate check box. Boolean flags record which
' variants occur across the selection. The Update methods then show, hide, enable or lock
' controls, reading those flags while bInit is set and the live control choices afterwards.
' ApplyChanges validates the fields, writes every non-"<Multi>" value into each zone's
' CurrentLights, and then refreshes the parent's lighting tree.
Imports System.Collections.ObjectModel
Imports UKBRData2021

''' <summary>
''' The panel holds no copy of the zone data. It reads from and writes to the Zone objects in
''' selZones directly, and bChanged tracks whether the controls differ from what was last loaded or
''' applied.
''' </summary>
Public Class pnlLightEdit
    ''' <summary>
    ''' Untyped, so it is late-bound. ApplyChanges calls myParent.tvaLighting.Refresh(), so whatever
    ''' object the constructor receives must expose a tvaLighting member with a Refresh method.
    ''' </summary>
    Public myParent

    ''' <summary>
    ''' True while the controls are being filled from the zones. During that time the change
    ''' handlers ignore events, and the Update methods read the aggregate flags instead of the
    ''' current control choices.
    ''' </summary>
    Private bInit As Boolean = False
    ''' <summary>
    ''' The zones being edited together. The same collection is reused by btnRefresh and walked
    ''' again by ApplyChanges.
    ''' </summary>
    Dim selZones As Collection(Of Zone)
    Dim bChanged As Boolean = False

    ''' <summary>
    ''' Each flag below records whether at least one selected zone has that property value.
    ''' ClearForm resets the flags and InitializeForm sets them. bEfficacy and bEfficiency can both
    ''' be True when the selection mixes the two power definition methods.
    ''' </summary>
    Dim bEfficacy, bEfficiency As Boolean
    ''' <summary>
    ''' Exactly one of these is set per zone, by the zone's DaylightControl, so several set at once
    ''' means the selection mixes control types.
    ''' </summary>
    Dim bDLCNone, bDLCMan, bDLCPhotoDim, bDLCPhotoSwitch As Boolean
    ''' <summary>
    ''' bDLFUser and bDLFBRE work like bEfficacy and bEfficiency, one per zone depending on
    ''' bUserDaylightFactor. bBackSensor, bDispLight and bCIC are collected here, but no other
    ''' method in this class reads them.
    ''' </summary>
    Dim bBackSensor, bDispLight, bDLFUser, bDLFBRE, bCIC As Boolean

    ''' <summary>
    ''' The panel starts hidden and disabled until SetSelection is given a non-empty collection.
    ''' </summary>
    Sub New(par)

        ' This call is required by the designer.
        InitializeComponent()
        Me.DoubleBuffered = True

        ' Add any initialization after the InitializeComponent() call.
        myParent = par

        SetVisible(False)
    End Sub

    ''' <summary>
    ''' Reports bChanged. The edit handlers set it, while ClearForm and an ApplyChanges that
    ''' finishes every zone clear it.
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
    ''' bInit is raised before ClearForm, so the programmatic clearing and repopulating of controls
    ''' does not trip the change handlers or mark the panel changed. It drops only after
    ''' InitializeForm has run the Update methods.
    ''' </summary>
    Public Sub SetSelection(zones As Collection(Of Zone))
        selZones = zones
        bInit = True
        ClearForm()
        'clear form first
        If selZones.Count = 0 Then
            ' With no zones there is nothing to display, so the panels and the apply button are
            ' hidden and disabled and InitializeForm is skipped.
            SetVisible(False)
            Exit Sub
        End If

        SetVisible(True)

        InitializeForm()
        bInit = False
    End Sub

    ''' <summary>
    ''' Shows and enables the five layout panels and the apply button together.
    ''' UpdateDisplayLighting may later hide tlpDL again when no zone has display lighting.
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
    ''' Rebuilding each combo's item list also discards any "&lt;Multi&gt;" string left over from a
    ''' previous selection. The order of the daylight items fixes the SelectedIndex values that
    ''' UpdateParasiticPower switches on: 0 None, 1 Manual, 2 PhotocellOnOff, 3 PhotocellDimming.
    ''' </summary>
    Private Sub ClearForm()
        bChanged = False
        cmbAPD.Items.Clear()
        cmbAPD.Items.Add(New ComboItem(CInt(APDType.None), APDTypeHelperMethods.ToFullString(APDType.None)))
        cmbAPD.Items.Add(New ComboItem(CInt(APDType.OnOccupancy), APDTypeHelperMethods.ToFullString(APDType.OnOccupancy)))
        cmbAPD.Items.Add(New ComboItem(CInt(APDType.At50pc), APDTypeHelperMethods.ToFullString(APDType.At50pc)))
        cmbAPD.Items.Add(New ComboItem(CInt(APDType.At20pc), APDTypeHelperMethods.ToFullString(APDType.At20pc)))
        cmbAPD.Items.Add(New ComboItem(CInt(APDType.At10pc), APDTypeHelperMethods.ToFullString(APDType.At10pc)))
        cmbAPD.Items.Add(New ComboItem(CInt(APDType.At5pc), APDTypeHelperMethods.ToFullString(APDType.At5pc)))

        cmbDaylightControl.Items.Clear()
        cmbDaylightControl.Items.Add(New ComboItem(CInt(DaylightControlType.None), DaylightControlTypeHelperMethods.ToFullString(DaylightControlType.None)))
        cmbDaylightControl.Items.Add(New ComboItem(CInt(DaylightControlType.Manual), DaylightControlTypeHelperMethods.ToFullString(DaylightControlType.Manual)))
        cmbDaylightControl.Items.Add(New ComboItem(CInt(DaylightControlType.PhotocellOnOff), DaylightControlTypeHelperMethods.ToFullString(DaylightControlType.PhotocellOnOff)))
        cmbDaylightControl.Items.Add(New ComboItem(CInt(DaylightControlType.PhotocellDimming), DaylightControlTypeHelperMethods.ToFullString(DaylightControlType.PhotocellDimming)))

        cmbLampType.Items.Clear()
        cmbLampType.Items.Add(New ComboItem(CInt(ZoneLampType.Other), ZoneLampTypeToString(ZoneLampType.Other)))
        cmbLampType.Items.Add(New ComboItem(CInt(ZoneLampType.TF26TriP), ZoneLampTypeToString(ZoneLampType.TF26TriP)))
        cmbLampType.Items.Add(New ComboItem(CInt(ZoneLampType.CFL4Pin10W42), ZoneLampTypeToString(ZoneLampType.CFL4Pin10W42)))
        cmbLampType.Items.Add(New ComboItem(CInt(ZoneLampType.CFL4Pin13W42), ZoneLampTypeToString(ZoneLampType.CFL4Pin13W42)))
        cmbLampType.Items.Add(New ComboItem(CInt(ZoneLampType.CFL2Pin10W42), ZoneLampTypeToString(ZoneLampType.CFL2Pin10W42)))
        cmbLampType.Items.Add(New ComboItem(CInt(ZoneLampType.CFL2Pin13W42), ZoneLampTypeToString(ZoneLampType.CFL2Pin13W42)))
        cmbLampType.Items.Add(New ComboItem(CInt(ZoneLampType.CFLBiA19), ZoneLampTypeToString(ZoneLampType.CFLBiA19)))
        cmbLampType.Items.Add(New ComboItem(CInt(ZoneLampType.CFLBiA21), ZoneLampTypeToString(ZoneLampType.CFLBiA21)))
        cmbLampType.Items.Add(New ComboItem(CInt(ZoneLampType.CFLStraightInline), ZoneLampTypeToString(ZoneLampType.CFLStraightInline)))
        cmbLampType.Items.Add(New ComboItem(CInt(ZoneLampType.GLS), ZoneLampTypeToString(ZoneLampType.GLS)))
        cmbLampType.Items.Add(New ComboItem(CInt(ZoneLampType.IncandescentReflector), ZoneLampTypeToString(ZoneLampType.IncandescentReflector)))
        cmbLampType.Items.Add(New ComboItem(CInt(ZoneLampType.InductionLamp), ZoneLampTypeToString(ZoneLampType.InductionLamp)))
        cmbLampType.Items.Add(New ComboItem(CInt(ZoneLampType.LED), ZoneLampTypeToString(ZoneLampType.LED)))

        ' Each reset below empties a text box, deselects a combo, or clears a check box's or radio
        ' button's Tag. The next CheckSet call then treats the control as empty and takes the
        ' first zone's value instead of comparing against it.
        CheckSetTextBox(txtTargetIlluminance, "")
        CheckSetTextBox(txtMaxIll, "")
        CheckSetTextBox(txtMinIll, "")
        CheckSetTextBox(txtDesignIlluminance, "")
        CheckSetTextBox(txtMF, "")
        CheckSetCombo(cmbAPD, -1)
        CheckSetCombo(cmbDaylightControl, -1)
        CheckSetCheckBox(ckbBackSpaceSensor, True, True)
        CheckSetCombo(cmbLampType, -1)
        CheckSetCheckBox(ckbConstantIlluminanceControl, True, True)
        CheckSetTextBox(txtCutOff, "")
        CheckSetTextBox(txtMinPercent, "")
        CheckSetTextBox(txtUserDF, "")
        CheckSetTextBox(txtParasiticPower, "")
        CheckSetCheckBox(ckbPhotocell, True, True)
        CheckSetRadioBtn(btnLightingEfficacyFunc, True, True)
        CheckSetRadioBtn(btnLightingGainFunc, True, True)
        CheckSetTextBox(txtLampGeneralPowerDensity, "")
        CheckSetRadioBtn(btnUserMethod, True, True)
        CheckSetTextBox(txtDesignDF, "")
        CheckSetTextBox(txtUserDF, "")
        CheckSetTextBox(txtLightingEfficacy, "")
        CheckSetTextBox(txtDisplayLightingEfficacy, "")
        CheckSetCheckBox(ckbATS, True, True)
        CheckSetRadioBtn(btnUserMethod, True, True)
        CheckSetRadioBtn(btnBREMethod, True, True)

        ' The flags must start False because InitializeForm only ever sets them to True.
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
        bCIC = False
    End Sub

    ''' <summary>
    ''' Relies on ClearForm having emptied the controls and flags first. For each zone it sets the
    ''' flags for that zone's variants and passes each property to a CheckSet helper, which merges
    ''' it with the values of the zones before it. Once every zone is seen, the Update methods
    ''' configure the controls, reading the flags because SetSelection still has bInit set.
    ''' </summary>
    Public Sub InitializeForm()

        For Each z As Zone In selZones
            If z.CurrentLights.bEfficacyLightingFunc Then
                bEfficacy = True
            End If
            If z.CurrentLights.bEfficacyLightingFunc = False Then
                bEfficiency = True
            End If
            Select Case z.CurrentLights.DaylightControl
                Case DaylightControlType.None
                    bDLCNone = True
                Case DaylightControlType.Manual
                    bDLCMan = True
                Case DaylightControlType.PhotocellDimming
                    bDLCPhotoDim = True
                Case DaylightControlType.PhotocellOnOff
                    bDLCPhotoSwitch = True
            End Select
            If z.CurrentLights.bBackSpaceSensor Then
                bBackSensor = True
            End If
            If z.CurrentLights.DisplayLightingLampEfficacy > 0 Then
                bDispLight = True
            End If
            If z.CurrentLights.bUserDaylightFactor Then
                bDLFUser = True
            End If
            If Not z.CurrentLights.bUserDaylightFactor Then
                bDLFBRE = True
            End If
            If z.CurrentLights.bConstantIlluminanceControl Then
                bCIC = True
            End If
            ' Example: two zones with maintenance factors 0.8 and 0.9. The first call puts "0.8"
            ' into the empty box, and the second call finds a different value and replaces it with
            ' "<Multi>".
            CheckSetTextBox(txtMF, CStr(z.CurrentLights.MaintenanceFactor))
            CheckSetCheckBox(ckbConstantIlluminanceControl, z.CurrentLights.bConstantIlluminanceControl, False)
            CheckSetTextBox(txtDesignIlluminance, CStr(z.CurrentLights.DesignIlluminance))

            CheckSetTextBox(txtTargetIlluminance, CStr(z.CurrentLights.NCMTargetIlluminance))
            CheckSetTextBox(txtMinIll, CStr(z.CurrentLights.NCMMinIlluminance))
            CheckSetTextBox(txtMaxIll, CStr(z.CurrentLights.NCMMaxIlluminance))

            CheckSetCombo(cmbAPD, CInt(z.CurrentLights.APD))
            CheckSetCombo(cmbDaylightControl, CInt(z.CurrentLights.DaylightControl))
            CheckSetCheckBox(ckbBackSpaceSensor, z.CurrentLights.bBackSpaceSensor, False)
            CheckSetCombo(cmbLampType, CInt(z.CurrentLights.LampType))
            CheckSetTextBox(txtCutOff, CStr(z.CurrentLights.AreaCutOff))
            CheckSetTextBox(txtMinPercent, CStr(z.CurrentLights.MinimumPercentage))
            CheckSetTextBox(txtUserDF, CStr(z.CurrentLights.UserDaylightFactor))

            CheckSetTextBox(txtParasiticPower, CStr(z.CurrentLights.ParasiticPower))
            CheckSetCheckBox(ckbPhotocell, z.CurrentLights.PhotocellOnTimerClock, False)

            CheckSetTextBox(txtLampGeneralPowerDensity, CStr(z.CurrentLights.LampGeneralPowerDensity))

            CheckSetTextBox(txtDesignDF, Format(z.CurrentLights.DesignDaylightFactor, "0.00"))
            CheckSetTextBox(txtUserDF, CStr(z.CurrentLights.UserDaylightFactor))
            ' For any lamp type other than Other, the box shows looked-up efficacies for
            ' no/side-lit and top-lit cases instead of the zone's stored LampEfficacy. The whole
            ' combined string is compared, so zones sharing a lamp type agree, while different
            ' types turn the box into "<Multi>".
            If z.CurrentLights.LampType = ZoneLampType.Other Then
                CheckSetTextBox(txtLightingEfficacy, CStr(z.CurrentLights.LampEfficacy))
            Else
                ' The box is locked because the displayed figures come from the lookup on the lamp
                ' type, project modularity and country, not from the zone.
                txtLightingEfficacy.ReadOnly = True
                Dim lampnosideW As String
                lampnosideW = CStr(LampTypeEfficacyLookup(z.CurrentLights.LampType, LitType.No_Lit, Project.bModular, Project.Country))

                Dim lamptopW As String
                lamptopW = CStr(LampTypeEfficacyLookup(z.CurrentLights.LampType, LitType.Roof_Lit, Project.bModular, Project.Country))
                Dim strval As String
                strval = lampnosideW + " No/Side lit" + ", " + lamptopW + " Top lit"
                CheckSetTextBox(txtLightingEfficacy, strval)

            End If
            ' A display lighting efficacy of 0 is shown as "-". A selection mixing zero and
            ' non-zero zones becomes "<Multi>", so UpdateDisplayLighting still shows the display
            ' lighting panel. ATS is merged only over the zones that have display lighting.
            If z.CurrentLights.DisplayLightingLampEfficacy = 0 Then
                CheckSetTextBox(txtDisplayLightingEfficacy, "-")

            Else : CheckSetTextBox(txtDisplayLightingEfficacy, CStr(z.CurrentLights.DisplayLightingLampEfficacy))
                CheckSetCheckBox(ckbATS, z.CurrentLights.DisplayLightingATS, False)

            End If
        Next
        ' The order matters here. UpdateDaylightControl hides lblDaylightFactorMultiplier in its
        ' none and manual cases after UpdateBackSpace has set it. UpdateDisplayLighting reads the
        ' text that the loop left in txtDisplayLightingEfficacy.
        UpdatePowerDefMethod()
        UpdateBackSpace()
        UpdateDaylightControl()
        UpdateParasiticPower()
        UpdateDaylightFactor()
        UpdateDisplayLighting()
    End Sub

    ''' <summary>
    ''' Merges one zone's text value into a box shared by the selection. An empty value clears the
    ''' box; an empty box takes the value; a box already holding a different value switches to
    ''' "&lt;Multi&gt;" and keeps it for all later zones.
    ''' </summary>
    Private Sub CheckSetTextBox(txtbox As TextBox, txt As String)
        If txt = "" Then
            txtbox.Text = ""

            Exit Sub
        End If
        If txtbox.Text = "" Then
            txtbox.Text = txt
            Exit Sub
        End If
        If txtbox.Text <> "<Multi>" Then
            If txtbox.Text <> txt Then
                txtbox.Text = "<Multi>"
            End If
        End If
    End Sub

    ''' <summary>
    ''' Merges one zone's enum value into a combo of ComboItems. Passing -1 deselects the combo.
    ''' With no selection, the item whose EnumValue matches is selected, and an unmatched value
    ''' leaves the combo unselected.
    ''' </summary>
    Private Sub CheckSetCombo(cmb As ComboBox, enumVal As Integer)
        If enumVal = -1 Then
            cmb.SelectedIndex = -1
        End If
        If cmb.SelectedIndex = -1 Then
            For i As Integer = 0 To cmb.Items.Count - 1
                If DirectCast(cmb.Items.Item(i), ComboItem).EnumValue = enumVal Then
                    cmb.SelectedIndex = i
                    Exit For
                End If
            Next
        Else
            ' When the current selection is a ComboItem with a different value, a "<Multi>" string
            ' item is appended and selected. Because that item is a String, later calls skip it,
            ' so the combo stays on "<Multi>" for the rest of the loop.
            If cmb.SelectedItem.GetType IsNot GetType(String) Then
                If cmb.SelectedItem.EnumValue <> enumVal Then
                    Dim c As String = "<Multi>"
                    cmb.Items.Add(c)
                    cmb.SelectedItem = c
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Tag marks whether a zone has been merged yet. The first zone sets the checked state, and a
    ''' later disagreeing zone turns the box Indeterminate, which ApplyChanges treats as "leave each
    ''' zone as it is". On reset, val is ignored and the box is cleared to unchecked with no Tag.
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
    ''' Like CheckSetCheckBox, but a radio button cannot show a mixed state. A disagreement only
    ''' sets Tag to -1 and leaves Checked at the first zone's value. UpdatePowerDefMethod and
    ''' UpdateDaylightFactor set the final checked states from the flags.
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
    ''' Once the user picks a real entry, the "&lt;Multi&gt;" string item is removed, so the combo
    ''' cannot return to the mixed state without a reload. ApplyChanges then writes the chosen APD
    ''' to every zone.
    ''' </summary>
    Private Sub cmbAPD_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbAPD.SelectedIndexChanged
        If bInit Then
            Exit Sub
        End If

        If cmbAPD.SelectedText = "<Multi>" Then
            Exit Sub
        End If

        Dim sitem As Object = Nothing
        For Each o In cmbAPD.Items
            If o.GetType Is GetType(String) Then
                sitem = o
                Exit For
            End If
        Next
        If sitem IsNot Nothing Then
            cmbAPD.Items.Remove(sitem)
        End If
        bChanged = True
    End Sub

    ''' <summary>
    ''' Wired to both power-method radio buttons. With bInit cleared, UpdatePowerDefMethod follows
    ''' the efficacy button's state, and UpdateParasiticPower reads both buttons in its manual case.
    ''' </summary>
    Private Sub btnLightingEfficacyFunc_CheckedChanged(sender As Object, e As EventArgs) Handles btnLightingGainFunc.CheckedChanged, btnLightingEfficacyFunc.CheckedChanged
        If bInit Then
            Exit Sub
        End If

        UpdatePowerDefMethod()
        UpdateParasiticPower()

        bChanged = True
    End Sub

    ''' <summary>
    ''' Besides dropping the "&lt;Multi&gt;" item, this handler refills txtLightingEfficacy for the
    ''' new lamp type. The box is emptied first, so CheckSetTextBox takes the first zone's value,
    ''' not a comparison with the old text.
    ''' </summary>
    Private Sub cmbLampType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbLampType.SelectedIndexChanged

        If bInit Then
            Exit Sub
        End If

        If cmbLampType.SelectedText = "<Multi>" Then
            Exit Sub
        End If

        Dim sitem As Object = Nothing
        For Each o In cmbLampType.Items
            If o.GetType Is GetType(String) Then
                sitem = o
                Exit For
            End If
        Next
        If sitem IsNot Nothing Then
            cmbLampType.Items.Remove(sitem)
        End If

        Dim stxt As String

        txtLightingEfficacy.Text = ""
        Dim item As ComboItem = cmbLampType.SelectedItem
        ' An enum value of 0 shows each zone's own stored LampEfficacy, merged to "<Multi>" if
        ' they differ, and makes the box editable. Any other value shows the looked-up pair of
        ' efficacies in a read-only box.
        If item.EnumValue = 0 Then
            For Each z As Zone In selZones
                CheckSetTextBox(txtLightingEfficacy, CStr(z.CurrentLights.LampEfficacy))
            Next
            txtLightingEfficacy.ReadOnly = False
        Else
            Dim lampnosideW As String = CStr(LampTypeEfficacyLookup(item.EnumValue, LitType.No_Lit, Project.bModular, Project.Country))

            Dim lampTopW As String = CStr(LampTypeEfficacyLookup(item.EnumValue, LitType.Roof_Lit, Project.bModular, Project.Country))
            stxt = lampnosideW + " No/Side lit" + ", " + lampTopW + " Top lit"
            txtLightingEfficacy.Text = stxt
            txtLightingEfficacy.ReadOnly = True
        End If
        bChanged = True
    End Sub

    ''' <summary>
    ''' After removing "&lt;Multi&gt;", the controls are reconfigured for the chosen control type.
    ''' UpdateBackSpace runs first to set the minimum percentage for that type, before
    ''' UpdateDaylightControl decides what is visible.
    ''' </summary>
    Private Sub cmbDaylightControl_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbDaylightControl.SelectedIndexChanged
        If bInit Then
            Exit Sub
        End If

        If cmbDaylightControl.SelectedText = "<Multi>" Then
            Exit Sub
        End If

        Dim sitem As Object = Nothing
        For Each o In cmbDaylightControl.Items
            If o.GetType Is GetType(String) Then
                sitem = o
                Exit For
            End If
        Next
        If sitem IsNot Nothing Then
            cmbDaylightControl.Items.Remove(sitem)
        End If

        UpdateBackSpace()
        UpdateDaylightControl()
        UpdateParasiticPower()

        bChanged = True
    End Sub

    ''' <summary>
    ''' Toggling the sensor reruns UpdateBackSpace, which refreshes the daylight factor note and,
    ''' for photocell control, switches the minimum percentage between 0 and 50.
    ''' </summary>
    Private Sub ckbBackSpaceSensor_CheckedChanged(sender As Object, e As EventArgs) Handles ckbBackSpaceSensor.CheckedChanged
        If bInit Then
            Exit Sub
        End If

        UpdateBackSpace()

        bChanged = True
    End Sub

    ''' <summary>
    ''' Picks one of three layouts: 1 for efficacy, 2 for power density ("gain"), 3 for a mixed
    ''' selection. During loading the choice comes from bEfficacy and bEfficiency; afterwards it
    ''' comes only from the efficacy radio button, so 3 can only arise at load.
    ''' </summary>
    Private Sub UpdatePowerDefMethod()
        Dim mul As Integer = -1

        If bInit Then
            'look through selection for changes
            If bEfficacy And Not bEfficiency Then
                mul = 1
            ElseIf Not bEfficacy And bEfficiency Then
                mul = 2
            ElseIf bEfficacy And bEfficiency Then
                mul = 3
            End If
        Else
            If btnLightingEfficacyFunc.Checked Then
                mul = 1
            Else
                mul = 2
            End If
        End If

        Select Case mul
            Case 1
                'efficacy
                If bInit Then
                    ' The radio buttons are set only during loading. Outside loading the user has
                    ' just set them, and setting them here would raise their CheckedChanged events
                    ' again.
                    btnLightingEfficacyFunc.Checked = True
                    btnLightingGainFunc.Checked = False
                End If
                cmbLampType.Enabled = True
                txtLightingEfficacy.ReadOnly = True
                ' The efficacy box becomes editable only when a real lamp item of type Other is
                ' selected. A "<Multi>" string selection keeps it read-only.
                If cmbLampType.SelectedItem.GetType IsNot GetType(String) Then
                    If cmbLampType.SelectedItem.EnumValue = ZoneLampType.Other Then
                        txtLightingEfficacy.ReadOnly = False
                    End If
                End If
                txtLampGeneralPowerDensity.ReadOnly = True
                cmbLampType.Visible = True
                lblLampType.Visible = True
                txtMF.Visible = True
                lblMF.Visible = True
            Case 2
                'gain
                If bInit Then
                    btnLightingEfficacyFunc.Checked = False
                    btnLightingGainFunc.Checked = True
                End If
                cmbLampType.Enabled = True
                txtLightingEfficacy.ReadOnly = True
                txtLampGeneralPowerDensity.ReadOnly = False
                cmbLampType.Visible = False
                lblLampType.Visible = False
                txtMF.Visible = False
                lblMF.Visible = False
            Case 3
                'mixture
                If bInit Then
                    ' Unchecking both radio buttons marks the mixture. Because ApplyChanges writes
                    ' the power-method fields only under a checked button, each zone keeps its own
                    ' method on apply.
                    btnLightingEfficacyFunc.Checked = False
                    btnLightingGainFunc.Checked = False
                End If
                cmbLampType.Enabled = False
                cmbLampType.Visible = True
                lblLampType.Visible = True
                txtLightingEfficacy.ReadOnly = True
                txtLampGeneralPowerDensity.ReadOnly = True
                txtMF.Visible = True
                lblMF.Visible = True
        End Select
    End Sub

    ''' <summary>
    ''' Picks one of four layouts: 1 none, 2 manual, 3 photocell, 4 manual plus photocell. At load,
    ''' Select Case True takes the first matching case from the flags, and mul stays 1 when only
    ''' None (or no flag) is present.
    ''' </summary>
    Private Sub UpdateDaylightControl()
        Dim mul As Integer = -1
        Dim iCnt As Integer
        Dim bEnable As Boolean = True
        If bInit Then
            'look through selection for changes
            mul = 1
            Select Case True
                ' Example: zones with Manual and PhotocellDimming set bDLCMan and bDLCPhotoDim, so
                ' the third case gives 4. None plus Manual matches the first case and gives 2.
                Case bDLCMan = True And bDLCPhotoDim = False And bDLCPhotoSwitch = False
                    mul = 2
                Case bDLCMan = False And (bDLCPhotoDim = True Or bDLCPhotoSwitch = True)
                    mul = 3
                Case bDLCMan = True And (bDLCPhotoDim = True Or bDLCPhotoSwitch = True)
                    mul = 4
            End Select
            ' Counting the distinct control types present: more than one, as in both examples,
            ' disables the daylight detail controls so a mixed selection cannot be edited through
            ' them.
            iCnt = 0
            If bDLCNone Then iCnt += 1
            If bDLCMan Then iCnt += 1
            If bDLCPhotoDim Then iCnt += 1
            If bDLCPhotoSwitch Then iCnt += 1
            If iCnt > 1 Then
                bEnable = False
            End If
        Else

            ' After loading, the layout follows the selected combo item, and both photocell types
            ' share layout 3.
            Select Case DirectCast(cmbDaylightControl.SelectedItem, ComboItem).EnumValue
                Case DaylightControlType.Manual
                    mul = 2
                Case DaylightControlType.PhotocellDimming, DaylightControlType.PhotocellOnOff
                    mul = 3
                Case Else
                    mul = 1
            End Select
        End If

        ' Everything is first hidden and reset to read-only, then each case shows only its own
        ' controls.
        txtMinPercent.Enabled = bEnable
        ckbBackSpaceSensor.Enabled = bEnable
        txtTargetIlluminance.Enabled = bEnable

        ckbPhotocell.Enabled = bEnable

        txtCutOff.Enabled = bEnable
        lblCutOff.Visible = False
        txtCutOff.Visible = False
        txtMinPercent.Visible = False
        lblMinPercent.Visible = False
        txtMinPercent.ReadOnly = True
        btnBREMethod.Visible = False
        btnUserMethod.Visible = False
        txtDesignDF.Visible = False
        txtUserDF.Visible = False
        ckbPhotocell.Visible = False
        ckbBackSpaceSensor.Visible = False

        Select Case mul
            Case 1
                'none
                lblDaylightFactorMultiplier.Visible = False
            Case 2
                'manual
                lblCutOff.Visible = True
                txtCutOff.Visible = True
                txtMinPercent.Visible = True
                ' In the manual layout the minimum percentage box and its label end up hidden.
                ' ApplyChanges still reads the box's text for manual zones, which UpdateBackSpace
                ' sets to "0" when Manual is chosen.
                lblMinPercent.Visible = False
                txtMinPercent.Visible = False

                btnBREMethod.Visible = True
                btnUserMethod.Visible = True
                txtDesignDF.Visible = True
                txtUserDF.Visible = True
                lblDaylightFactorMultiplier.Visible = False
            Case 3
                'photocell
                txtMinPercent.Visible = True
                lblMinPercent.Visible = True
                btnBREMethod.Visible = True
                btnUserMethod.Visible = True
                txtDesignDF.Visible = True
                txtUserDF.Visible = True
                ckbPhotocell.Visible = True
                ckbBackSpaceSensor.Visible = True
            Case 4
                'both
                lblCutOff.Visible = True
                txtCutOff.Visible = True
                txtMinPercent.Visible = True
                lblMinPercent.Visible = True
                btnBREMethod.Visible = True
                btnUserMethod.Visible = True
                txtDesignDF.Visible = True
                txtUserDF.Visible = True
                ckbPhotocell.Visible = True
                ckbBackSpaceSensor.Visible = True
        End Select
    End Sub

    ''' <summary>
    ''' Switches on the combo's index, not its enum value. Indices 0 to 3 are the items ClearForm
    ''' adds, and index 4 can only be the appended "&lt;Multi&gt;" string. The manual case falls
    ''' under Case Else, which also covers an unselected combo at -1.
    ''' </summary>
    Private Sub UpdateParasiticPower()
        Select Case cmbDaylightControl.SelectedIndex
            Case 0 'no daylight control
                txtParasiticPower.Visible = False
                lblParasiticPower.Visible = False
                txtParasiticPower.Enabled = False
                lblParasiticPower.Enabled = False
            Case 4
                ' For a mixed selection, the field is hidden when any zone has no daylight control
                ' and is otherwise shown. In both cases it is disabled, so it cannot be edited.
                If bInit AndAlso bDLCNone Then
                    txtParasiticPower.Visible = False
                    lblParasiticPower.Visible = False
                Else
                    txtParasiticPower.Visible = True
                    lblParasiticPower.Visible = True
                End If

                txtParasiticPower.Enabled = False
                lblParasiticPower.Enabled = False
            Case 2, 3 'photocell
                txtParasiticPower.Visible = True
                lblParasiticPower.Visible = True
                txtParasiticPower.Enabled = True
                lblParasiticPower.Enabled = True
            Case Else 'manual
                ' With manual control, the field is hidden under the power density method and is
                ' editable only under the efficacy method. At load with mixed methods, both
                ' buttons are unchecked, so it shows but stays disabled.
                If btnLightingGainFunc.Checked Then
                    txtParasiticPower.Visible = False
                    lblParasiticPower.Visible = False
                Else
                    txtParasiticPower.Visible = True
                    lblParasiticPower.Visible = True
                End If
                If btnLightingEfficacyFunc.Checked Then
                    txtParasiticPower.Enabled = True
                    lblParasiticPower.Enabled = True
                Else
                    txtParasiticPower.Enabled = False
                    lblParasiticPower.Enabled = False
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Sets the daylight factor method radio buttons from the load flags. A mixed selection leaves
    ''' both unchecked, so ApplyChanges keeps each zone's own choice. With neither flag set, as for
    ''' an empty selection, nothing changes.
    ''' </summary>
    Private Sub UpdateDaylightFactor()
        Select Case True
            Case bDLFBRE = True And bDLFUser = False
                btnBREMethod.Checked = True
                btnUserMethod.Checked = False
            Case bDLFBRE = False And bDLFUser = True
                btnBREMethod.Checked = False
                btnUserMethod.Checked = True
            Case bDLFBRE = True And bDLFUser = True
                btnBREMethod.Checked = False
                btnUserMethod.Checked = False
        End Select
    End Sub

    ''' <summary>
    ''' The note appears when the back space sensor is unchecked or mixed. Its wording states that
    ''' the daylight factor is multiplied by 1.75 for all or some of the selected zones.
    ''' </summary>
    Private Sub UpdateBackSpace()
        'txtMinPercent is 50%, set to 0%
        ' set this text read only
        lblDaylightFactorMultiplier.Visible = False
        Select Case ckbBackSpaceSensor.CheckState
            Case CheckState.Indeterminate
                lblDaylightFactorMultiplier.Text = "Daylight Factor will be multiplied by 1.75 for some selected zones"
                lblDaylightFactorMultiplier.Visible = True
            Case CheckState.Unchecked
                lblDaylightFactorMultiplier.Text = "Daylight Factor will be multiplied by 1.75 for all selected zones"
                lblDaylightFactorMultiplier.Visible = True
        End Select

        ' During loading the minimum percentage keeps the zones' stored values. Only a user change
        ' reaches the defaults below.
        If bInit Then
            Exit Sub
        End If

        Dim item As ComboItem = cmbDaylightControl.SelectedItem
        Select Case item.EnumValue
            Case DaylightControlType.None


            Case DaylightControlType.Manual
                txtMinPercent.Text = "0"
            Case DaylightControlType.PhotocellOnOff
                ' Checked is also True for an Indeterminate box, so a mixed sensor state gives 0
                ' here, not 50. Either way the box is locked to the default.
                If ckbBackSpaceSensor.Checked Then
                    txtMinPercent.Text = "0"
                    txtMinPercent.ReadOnly = True
                Else
                    txtMinPercent.Text = CStr(50)
                    txtMinPercent.ReadOnly = True
                End If
            Case DaylightControlType.PhotocellDimming
                If ckbBackSpaceSensor.Checked Then

                    txtMinPercent.Text = CStr(0)
                    txtMinPercent.ReadOnly = True
                Else
                    txtMinPercent.Text = CStr(50)

                    txtMinPercent.ReadOnly = True
                End If
        End Select
    End Sub

    ''' <summary>
    ''' The "-" placeholder from InitializeForm means no selected zone has display lighting, so the
    ''' panel is hidden and its controls are locked. Any number or "&lt;Multi&gt;" opens them for
    ''' editing.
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
    ''' Reloads the same zones, discarding any edits not yet applied.
    ''' </summary>
    Private Sub btnRefresh_Click(sender As Object, e As EventArgs) Handles btnRefresh.Click
        SetSelection(selZones)
    End Sub

    Private Sub cmdChanges_Click(sender As Object, e As EventArgs) Handles cmdChanges.Click
        ApplyChanges()
    End Sub

    ''' <summary>
    ''' Stage 1 writes the combos first, so the new daylight control type chooses which fields stage
    ''' 2 and the daylight section read for each zone. Each field is skipped when it shows
    ''' "&lt;Multi&gt;" or an indeterminate state, so those zones keep their own values.
    ''' </summary>
    Public Sub ApplyChanges()
        'apply changes
        Dim dtemp As Double


        ' A failed check shows a message, selects the offending box and exits mid-loop. Zones
        ' earlier in the loop, and fields already written on the current zone, keep the new
        ' values, bChanged stays set and the parent tree is not refreshed.
        For Each z As Zone In selZones
            'apply changes
            'first apply from "top-level" to "lower-level", in case prompt to user
            'Stage 1
            If cmbAPD.SelectedItem.GetType IsNot GetType(String) Then
                ' ComboItem.EnumValue is read late-bound through the Object-typed SelectedItem,
                ' and the result is converted back to the property's enum type.
                z.CurrentLights.APD = CType(cmbAPD.SelectedItem.EnumValue, APDType)
            End If

            If cmbDaylightControl.SelectedItem.GetType IsNot GetType(String) Then
                z.CurrentLights.DaylightControl = cmbDaylightControl.SelectedItem.EnumValue
            End If

            If cmbLampType.SelectedItem.GetType IsNot GetType(String) Then
                z.CurrentLights.LampType = cmbLampType.SelectedItem.EnumValue
            End If

            'Stage 2
            If btnLightingEfficacyFunc.Checked Then
                'values under func
                z.CurrentLights.bEfficacyLightingFunc = True
                ' A typed efficacy is stored only for zones whose lamp type, after stage 1, is
                ' Other. Otherwise the box holds the looked-up text, which is never parsed.
                If z.CurrentLights.LampType = ZoneLampType.Other Then
                    If txtLightingEfficacy.Text <> "<Multi>" Then
                        If Double.TryParse(txtLightingEfficacy.Text, dtemp) Then
                            If dtemp > 0 Then
                                z.CurrentLights.LampEfficacy = dtemp
                            Else
                                MsgBox("Lighting efficacy must be greater than 0",,)
                                txtLightingEfficacy.Focus()
                                txtLightingEfficacy.SelectAll()
                                Exit Sub
                            End If
                        Else
                            MsgBox("Lighting efficacy must be a number", ,)
                            txtLightingEfficacy.Focus()
                            txtLightingEfficacy.SelectAll()
                            Exit Sub
                        End If
                    End If
                End If
                If txtMF.Text <> "<Multi>" Then
                    If Double.TryParse(txtMF.Text, dtemp) Then
                        ' The maintenance factor must lie in the range (0, 1]: 1 is accepted,
                        ' while 0 and 1.2 are rejected.
                        If dtemp > 0 And dtemp <= 1 Then
                            z.CurrentLights.MaintenanceFactor = dtemp
                        Else
                            MsgBox("Maintenance Factor must be greater than 0 and less than or equal to 1",,)
                            txtMF.Focus()
                            txtMF.SelectAll()
                            Exit Sub
                        End If
                    Else
                        MsgBox("Maintenance Factor must be a number",,)
                        txtMF.Focus()
                        txtMF.SelectAll()
                        Exit Sub

                    End If
                End If
            End If
            ' Neither branch runs when both radio buttons are unchecked for a mixed selection, so
            ' each zone keeps its power method and the values that go with it.
            If btnLightingGainFunc.Checked Then
                z.CurrentLights.bEfficacyLightingFunc = False
                If txtLampGeneralPowerDensity.Text <> "<Multi>" Then
                    If Double.TryParse(txtLampGeneralPowerDensity.Text, dtemp) Then
                        If dtemp > 0 Then
                            z.CurrentLights.LampGeneralPowerDensity = dtemp
                        Else
                            MsgBox("General Lighting Power Density must be greater than 0",,)
                            txtLampGeneralPowerDensity.Focus()
                            txtLampGeneralPowerDensity.SelectAll()
                            Exit Sub
                        End If
                    Else
                        MsgBox("General Lighting Power Density must be a number",,)
                        txtLampGeneralPowerDensity.Focus()
                        txtLampGeneralPowerDensity.SelectAll()
                        Exit Sub
                    End If
                End If
            End If
            ' Display lighting is written only for zones that already have a non-zero efficacy,
            ' and only when UpdateDisplayLighting left the box editable. Zones without display
            ' lighting are never given it here.
            If Not z.CurrentLights.DisplayLightingLampEfficacy = 0 And txtDisplayLightingEfficacy.ReadOnly = False Then
                'changes to display lighting
                'lighting efficacy
                If txtDisplayLightingEfficacy.Text <> "<Multi>" Then
                    If Double.TryParse(txtDisplayLightingEfficacy.Text, dtemp) Then
                        If dtemp > 0 Then
                            z.CurrentLights.DisplayLightingLampEfficacy = dtemp
                        Else
                            MsgBox("Display lighting efficacy must be greater than 0",,)
                            txtDisplayLightingEfficacy.Focus()
                            txtDisplayLightingEfficacy.SelectAll()
                            Exit Sub
                        End If
                    Else
                        MsgBox("Display lighting efficacy must be a number",,)
                        txtDisplayLightingEfficacy.Focus()
                        txtDisplayLightingEfficacy.SelectAll()
                        Exit Sub
                    End If
                End If


                If Not ckbATS.CheckState = CheckState.Indeterminate Then
                    z.CurrentLights.DisplayLightingATS = ckbATS.Checked
                End If
            End If

            ' Uses the zone's control type after stage 1. With a mixed combo, each zone is
            ' validated against the fields of its own type.
            Select Case z.CurrentLights.DaylightControl

                Case DaylightControlType.Manual
                    If txtCutOff.Text <> "<Multi>" Then
                        If Double.TryParse(txtCutOff.Text, dtemp) Then
                            If dtemp >= 0 Then
                                z.CurrentLights.AreaCutOff = dtemp
                            Else
                                MsgBox("Area cut off must not be less than 0",,)
                                txtCutOff.Focus()
                                txtCutOff.SelectAll()
                                Exit Sub
                            End If
                        Else
                            MsgBox("Area cut off must be a number",,)
                            txtCutOff.Focus()
                            txtCutOff.SelectAll()
                            Exit Sub
                        End If
                    End If
                    If txtMinPercent.Text <> "<Multi>" Then
                        If Double.TryParse(txtMinPercent.Text, dtemp) Then
                            ' The 0 to 100 range is inclusive, so the defaults 0 and 50 set by
                            ' UpdateBackSpace pass.
                            If dtemp >= 0 And dtemp <= 100 Then
                                z.CurrentLights.MinimumPercentage = dtemp
                            Else
                                MsgBox("Minimum percentage must be between 0 and 100",,)
                                txtMinPercent.Focus()
                                txtMinPercent.SelectAll()
                                Exit Sub
                            End If
                        Else
                            MsgBox("Minimum percentage must be a number",,)
                            txtMinPercent.Focus()
                            txtMinPercent.SelectAll()
                            Exit Sub
                        End If
                    End If
                    'options
                    If txtParasiticPower.Visible Then
                        If txtParasiticPower.Text <> "<Multi>" Then
                            If Double.TryParse(txtParasiticPower.Text, dtemp) Then
                                If dtemp >= 0 Then
                                    z.CurrentLights.ParasiticPower = dtemp
                                Else
                                    MsgBox("Parasitic power must not be less than 0",,)
                                    txtParasiticPower.Focus()
                                    txtParasiticPower.SelectAll()
                                    Exit Sub
                                End If
                            Else
                                MsgBox("Parasitic power must be a number",,)
                                txtParasiticPower.Focus()
                                txtParasiticPower.SelectAll()
                                Exit Sub
                            End If
                        End If
                    End If
                Case DaylightControlType.PhotocellDimming, DaylightControlType.PhotocellOnOff
                    If txtParasiticPower.Text <> "<Multi>" Then
                        If Double.TryParse(txtParasiticPower.Text, dtemp) Then
                            If dtemp >= 0 Then
                                z.CurrentLights.ParasiticPower = dtemp
                            Else
                                MsgBox("Parasitic power must not be less than 0",,)
                                txtParasiticPower.Focus()
                                txtParasiticPower.SelectAll()
                                Exit Sub
                            End If
                        Else
                            MsgBox("Parasitic power must be a number",,)
                            txtParasiticPower.Focus()
                            txtParasiticPower.SelectAll()
                            Exit Sub
                        End If
                    End If
                    If Not ckbPhotocell.CheckState = CheckState.Indeterminate Then
                        z.CurrentLights.PhotocellOnTimerClock = ckbPhotocell.Checked
                    End If

                    If Not ckbBackSpaceSensor.CheckState = CheckState.Indeterminate Then
                        z.CurrentLights.bBackSpaceSensor = ckbBackSpaceSensor.Checked
                    End If
                    If txtMinPercent.Text <> "<Multi>" Then
                        If Double.TryParse(txtMinPercent.Text, dtemp) Then
                            If dtemp >= 0 And dtemp <= 100 Then
                                z.CurrentLights.MinimumPercentage = dtemp
                            Else
                                MsgBox("Minimum percentage must be between 0 and 100",,)
                                txtMinPercent.Focus()
                                txtMinPercent.SelectAll()
                                Exit Sub
                            End If
                        Else
                            MsgBox("Minimum percentage must be a number",,)
                            txtMinPercent.Focus()
                            txtMinPercent.SelectAll()
                            Exit Sub
                        End If
                    End If
            End Select

            ' With both buttons unchecked for a mixed selection, the zones keep their daylight
            ' factor method.
            If btnUserMethod.Checked Or btnBREMethod.Checked Then
                z.CurrentLights.bUserDaylightFactor = btnUserMethod.Checked
            End If


            'NCM Values
            If Not ckbConstantIlluminanceControl.CheckState = CheckState.Indeterminate Then
                z.CurrentLights.bConstantIlluminanceControl = ckbConstantIlluminanceControl.Checked
            End If

            If txtDesignIlluminance.Text <> "<Multi>" Then
                If Double.TryParse(txtDesignIlluminance.Text, dtemp) Then
                    If dtemp >= 0 Then
                        z.CurrentLights.DesignIlluminance = dtemp
                    Else
                        MsgBox("Design Illuminance must not be less than 0")
                        txtDesignIlluminance.Focus()
                        txtDesignIlluminance.SelectAll()
                        Exit Sub
                    End If
                Else
                    MsgBox("Design Illuminance must be a number")
                    txtDesignIlluminance.Focus()
                    txtDesignIlluminance.SelectAll()
                    Exit Sub
                End If
            End If
        Next

        ' Reached only after every zone passes every check, so the panel then counts as up to
        ' date.
        bChanged = False

        myParent.tvaLighting.Refresh()
    End Sub

    ''' <summary>
    ''' Each handler below marks the panel changed on a user edit. bInit keeps the programmatic
    ''' filling in SetSelection from setting the flag.
    ''' </summary>
    Private Sub txtLightingEfficacy_TextChanged(sender As Object, e As EventArgs) Handles txtLightingEfficacy.TextChanged
        If bInit Then
            Exit Sub
        End If

        bChanged = True
    End Sub

    Private Sub txtLampGeneralPowerDensity_TextChanged(sender As Object, e As EventArgs) Handles txtLampGeneralPowerDensity.TextChanged
        If bInit Then
            Exit Sub
        End If
        bChanged = True
    End Sub

    Private Sub btnBREMethod_CheckedChanged(sender As Object, e As EventArgs) Handles btnBREMethod.CheckedChanged
        If bInit Then
            Exit Sub
        End If
        bChanged = True
    End Sub

    Private Sub btnUserMethod_CheckedChanged(sender As Object, e As EventArgs) Handles btnUserMethod.CheckedChanged
        If bInit Then
            Exit Sub
        End If
        bChanged = True
    End Sub

    Private Sub txtDesignDF_TextChanged(sender As Object, e As EventArgs) Handles txtDesignDF.TextChanged
        If bInit Then
            Exit Sub
        End If
        bChanged = True
    End Sub

    Private Sub txtUserDF_TextChanged(sender As Object, e As EventArgs) Handles txtUserDF.TextChanged
        If bInit Then
            Exit Sub
        End If
        bChanged = True
    End Sub

    Private Sub txtMinPercent_TextChanged(sender As Object, e As EventArgs) Handles txtMinPercent.TextChanged
        If bInit Then
            Exit Sub
        End If
        bChanged = True
    End Sub

    Private Sub txtTargetIlluminance_TextChanged(sender As Object, e As EventArgs) Handles txtTargetIlluminance.TextChanged
        If bInit Then
            Exit Sub
        End If
        bChanged = True
    End Sub

    Private Sub txtMinIlluminance_TextChanged(sender As Object, e As EventArgs) Handles txtMinIlluminance.TextChanged
        If bInit Then
            Exit Sub
        End If
        bChanged = True
    End Sub

    Private Sub txtParasiticPower_TextChanged(sender As Object, e As EventArgs) Handles txtParasiticPower.TextChanged
        If bInit Then
            Exit Sub
        End If
        bChanged = True
    End Sub

    Private Sub ckbPhotocell_CheckedChanged(sender As Object, e As EventArgs) Handles ckbPhotocell.CheckedChanged
        If bInit Then
            Exit Sub
        End If
        bChanged = True
    End Sub

    Private Sub txtCutOff_TextChanged(sender As Object, e As EventArgs) Handles txtCutOff.TextChanged
        If bInit Then
            Exit Sub
        End If
        bChanged = True
    End Sub

    Private Sub txtDisplayLightingEfficacy_TextChanged(sender As Object, e As EventArgs) Handles txtDisplayLightingEfficacy.TextChanged
        If bInit Then
            Exit Sub
        End If
        bChanged = True
    End Sub

    Private Sub ckbATS_CheckedChanged(sender As Object, e As EventArgs) Handles ckbATS.CheckedChanged
        If bInit Then
            Exit Sub
        End If
        bChanged = True
    End Sub

    Private Sub ckbConstantIlluminanceControl_CheckedChanged(sender As Object, e As EventArgs) Handles ckbConstantIlluminanceControl.CheckedChanged
        If bInit Then
            Exit Sub
        End If
        bChanged = True
    End Sub

    Private Sub txtDesignIlluminance_TextChanged(sender As Object, e As EventArgs) Handles txtDesignIlluminance.TextChanged
        If bInit Then
            Exit Sub
        End If
        bChanged = True
    End Sub

    Private Sub txtMF_TextChanged(sender As Object, e As EventArgs) Handles txtMF.TextChanged
        If bInit Then
            Exit Sub
        End If
        bChanged = True
    End Sub
End Class

' Builds and fills a fan coil unit, or a DX coil unit when the DX flag is set, in a TPD system
' zone from one fan, one heating coil and one cooling coil component, and writes those parts to
' XML. Export either adds a new unit to the zone or fills one passed in. It then sets fan flow
' sizing, efficiency, pressure and a part-load curve, then heating and cooling duties, then the
' zone position. Each component that was given gets the unit's GUID and object, so all three point
' at the same unit. The DX flag picks the unit type at every step, so the two branches must be
' kept in step when either changes.
Imports System.Resources
Public Class compFanCoilUnit
    Inherits compBase
    ''' <summary>
    ''' The fan, heating and cooling components may each be Nothing; Export then writes neutral
    ''' values (zero flow or zero duty) for that part instead of skipping it.
    ''' </summary>
    Private fanField As compFan = Nothing
    Private heatField As compHeatCoil = Nothing
    Private coolField As compCoolCoil = Nothing
    Private posField As ZoneCompPositionType = ZoneCompPositionType.InZone
    Private isDXField As Boolean = False
    ''' <summary>
    ''' Gives the localized labels used to name the part-load table and to tell a sized duty from a
    ''' fixed one.
    ''' </summary>
    Dim rm As System.Resources.ResourceManager = My.Resources.Resources.ResourceManager

    ''' <summary>
    ''' Leaves the parent unset, no fan or coils, the InZone position and the non-DX type, so Export
    ''' writes a plain fan coil unit with zero flow and zero duties.
    ''' </summary>
    Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Same as the six-argument constructor with the DX flag fixed to False, so it always yields a
    ''' plain fan coil unit.
    ''' </summary>
    Sub New(sys As HVACBase, fan As compFan, heat As compHeatCoil, cool As compCoolCoil, pos As ZoneCompPositionType)
        MyBase.New()
        ParentObject = sys
        fanField = fan
        heatField = heat
        coolField = cool
        posField = pos
        isDXField = False
    End Sub

    Sub New(sys As HVACBase, fan As compFan, heat As compHeatCoil, cool As compCoolCoil, pos As ZoneCompPositionType, isDX As Boolean)
        MyBase.New()
        ParentObject = sys
        fanField = fan
        heatField = heat
        coolField = cool
        posField = pos
        isDXField = isDX
    End Sub

    ''' <summary>
    ''' When bAdd is True, obj must be the SystemZone that receives a new unit; otherwise obj must
    ''' already be a unit of the type the DX flag selects, and a mismatched object fails the
    ''' implicit conversion. The filled unit is returned.
    ''' </summary>
    Public Overrides Function Export(obj As Object, bAdd As Boolean) As Object
        Dim aFanCoilUnit As TPD.FanCoilUnit = Nothing
        Dim aDXFanCoilUnit As TPD.DXCoilUnit = Nothing
        Dim aZone As TPD.SystemZone

        'Add or get existing fancoilunit/DXCoilUnit
        If bAdd Then
            aZone = obj
            If isDXField Then
                aDXFanCoilUnit = aZone.AddDXCoilUnit()
            Else
                aFanCoilUnit = aZone.AddFanCoilUnit()
            End If
        Else
            If isDXField Then
                aDXFanCoilUnit = obj
            Else
                aFanCoilUnit = obj
            End If
        End If

        'Add fan flow and efficiency data
        Dim lp As TPD.ProfileDataModifierTable
        If fanField IsNot Nothing Then
            ' NOTE hardwire to ASHRAE 
            If Not LaunchClient = LaunchClientType.UKBRStudio And ParentObject.IsAshrae Then
                If isDXField Then
                    aDXFanCoilUnit.DesignFlowType = TPD.tpdFlowRateType.tpdFlowRateSized
                    aDXFanCoilUnit.DesignFlowRate.Type = TPD.tpdSizedVariable.tpdSized
                    aDXFanCoilUnit.DesignFlowRate.Method = TPD.tpdSizeFlowMethod.tpdSizeFlowFraction
                    aDXFanCoilUnit.DesignFlowRate.SizeFraction = 0.5
                    aDXFanCoilUnit.DesignFlowRate.AddDesignCondition(Nothing)
                    aDXFanCoilUnit.MinimumFlowType = TPD.tpdFlowRateType.tpdFlowRateSized
                    aDXFanCoilUnit.MinimumFlowRate.Type = TPD.tpdSizedVariable.tpdSized
                    aDXFanCoilUnit.MinimumFlowRate.Method = TPD.tpdSizeFlowMethod.tpdSizeFlowFraction
                    aDXFanCoilUnit.MinimumFlowRate.SizeFraction = 0.3
                    aDXFanCoilUnit.MinimumFlowRate.AddDesignCondition(Nothing)
                Else
                    aFanCoilUnit.DesignFlowType = TPD.tpdFlowRateType.tpdFlowRateSized
                    aFanCoilUnit.DesignFlowRate.Type = TPD.tpdSizedVariable.tpdSized
                    aFanCoilUnit.DesignFlowRate.Method = TPD.tpdSizeFlowMethod.tpdSizeFlowFraction
                    aFanCoilUnit.DesignFlowRate.SizeFraction = 0.5
                    aFanCoilUnit.DesignFlowRate.AddDesignCondition(Nothing)
                    aFanCoilUnit.MinimumFlowType = TPD.tpdFlowRateType.tpdFlowRateSized
                    aFanCoilUnit.MinimumFlowRate.Type = TPD.tpdSizedVariable.tpdSized
                    aFanCoilUnit.MinimumFlowRate.Method = TPD.tpdSizeFlowMethod.tpdSizeFlowFraction
                    aFanCoilUnit.MinimumFlowRate.SizeFraction = 0.3
                    aFanCoilUnit.MinimumFlowRate.AddDesignCondition(Nothing)
                End If
            ElseIf Not LaunchClient = LaunchClientType.UKBRStudio And fanField.FanType = FanType.Sized Then
                If isDXField Then
                    aDXFanCoilUnit.DesignFlowType = TPD.tpdFlowRateType.tpdFlowRateSized
                    ' A TerminalFanSizeType other than DeltaT or MinFreshAir leaves the design
                    ' flow method at whatever the unit already held.
                    Select Case fanField.TerminalFanSizeType
                        Case FanSizeMethod.DeltaT
                            ' normal sizing for TU Fans
                            aDXFanCoilUnit.DesignFlowRate.Method = TPD.tpdSizeFlowMethod.tpdSizeFlowFraction
                            ' DeltaT sizing puts the same temperature difference into both size
                            ' values. For example, a SizingDeltaT of 8 gives SizeValue1 = 8 and
                            ' SizeValue2 = 8.
                            aDXFanCoilUnit.DesignFlowRate.SizeValue1 = fanField.SizingDeltaT
                            aDXFanCoilUnit.DesignFlowRate.SizeValue2 = fanField.SizingDeltaT
                        Case FanSizeMethod.MinFreshAir
                            ' min fresh air sizing for TU fans
                            aDXFanCoilUnit.DesignFlowRate.Method = TPD.tpdSizeFlowMethod.tpdSizeMinVentilation
                    End Select
                Else
                    aFanCoilUnit.DesignFlowType = TPD.tpdFlowRateType.tpdFlowRateSized
                    Select Case fanField.TerminalFanSizeType
                        Case FanSizeMethod.DeltaT
                            ' normal sizing for TU Fans
                            aFanCoilUnit.DesignFlowRate.Method = TPD.tpdSizeFlowMethod.tpdSizeFlowFraction
                            aFanCoilUnit.DesignFlowRate.SizeValue1 = fanField.SizingDeltaT
                            aFanCoilUnit.DesignFlowRate.SizeValue2 = fanField.SizingDeltaT
                        Case FanSizeMethod.MinFreshAir
                            ' min fresh air sizing for TU fans
                            aFanCoilUnit.DesignFlowRate.Method = TPD.tpdSizeFlowMethod.tpdSizeMinVentilation
                    End Select
                End If
            ElseIf Not LaunchClient = LaunchClientType.UKBRStudio And fanField.FanType = FanType.AirChangesPerHour Then
                If isDXField Then
                    aDXFanCoilUnit.DesignFlowType = TPD.tpdFlowRateType.tpdFlowRateSized
                    aDXFanCoilUnit.DesignFlowRate.Type = TPD.tpdSizedVariable.tpdSized
                    aDXFanCoilUnit.DesignFlowRate.Method = TPD.tpdSizeFlowMethod.tpdSizeFromAirChanges
                    aDXFanCoilUnit.DesignFlowRate.SizeValue1 = fanField.FlowRateACH
                Else
                    aFanCoilUnit.DesignFlowType = TPD.tpdFlowRateType.tpdFlowRateSized
                    aFanCoilUnit.DesignFlowRate.Type = TPD.tpdSizedVariable.tpdSized
                    aFanCoilUnit.DesignFlowRate.Method = TPD.tpdSizeFlowMethod.tpdSizeFromAirChanges
                    aFanCoilUnit.DesignFlowRate.SizeValue1 = fanField.FlowRateACH
                End If
            ElseIf Not LaunchClient = LaunchClientType.UKBRStudio And fanField.FanType = FanType.LitrePerSecPerMetreSq Then
                If isDXField Then
                    aDXFanCoilUnit.DesignFlowType = TPD.tpdFlowRateType.tpdFlowRateSized
                    aDXFanCoilUnit.DesignFlowRate.Type = TPD.tpdSizedVariable.tpdSized
                    aDXFanCoilUnit.DesignFlowRate.Method = TPD.tpdSizeFlowMethod.tpdSizeLitresPerSecPerMetreSq
                    aDXFanCoilUnit.DesignFlowRate.SizeValue1 = fanField.FlowRatePerMetreSq
                Else
                    aFanCoilUnit.DesignFlowType = TPD.tpdFlowRateType.tpdFlowRateSized
                    aFanCoilUnit.DesignFlowRate.Type = TPD.tpdSizedVariable.tpdSized
                    aFanCoilUnit.DesignFlowRate.Method = TPD.tpdSizeFlowMethod.tpdSizeLitresPerSecPerMetreSq
                    aFanCoilUnit.DesignFlowRate.SizeValue1 = fanField.FlowRatePerMetreSq
                End If
            Else
                ' Reached for a fan of any other type and for every fan under UKBRStudio; the flow
                ' is taken as given rather than sized.
                If isDXField Then
                    aDXFanCoilUnit.DesignFlowType = TPD.tpdFlowRateType.tpdFlowRateFixed
                    aDXFanCoilUnit.DesignFlowRate.Value = fanField.FlowRate
                Else
                    aFanCoilUnit.DesignFlowType = TPD.tpdFlowRateType.tpdFlowRateFixed
                    aFanCoilUnit.DesignFlowRate.Value = fanField.FlowRate
                End If
            End If
            ' These settings apply to every fan, whichever flow branch ran above.
            If isDXField Then
                aDXFanCoilUnit.ControlMethod = TPD.tpdFancoilControlMethod.tpdFanCoilContinuous
                aDXFanCoilUnit.OverallEfficiency.Value = fanField.Efficiency
                If fanField.ElecGroup IsNot Nothing Then
                    aDXFanCoilUnit.SetElectricalGroup1(fanField.ElecGroup.TPDObject)
                End If
                ' An SFP of zero makes the unit use a pressure of 1000 and a heat gain factor of
                ' zero instead of the fan's own Pressure and HeatGainFactor.
                If fanField.SFP = 0 Then
                    aDXFanCoilUnit.Pressure = 1000
                    aDXFanCoilUnit.HeatGainFactor = 0
                Else
                    aDXFanCoilUnit.Pressure = fanField.Pressure
                    aDXFanCoilUnit.HeatGainFactor = fanField.HeatGainFactor
                End If
                ' Existing modifiers are cleared before a new table is added. When bAdd is False
                ' the unit may already hold a part-load table, and without this a second export
                ' would leave two of them.
                aDXFanCoilUnit.PartLoad.Value = 0
                aDXFanCoilUnit.PartLoad.ClearModifiers()
                lp = aDXFanCoilUnit.PartLoad.AddModifierTable()
            Else
                aFanCoilUnit.ControlMethod = TPD.tpdFancoilControlMethod.tpdFanCoilContinuous
                aFanCoilUnit.OverallEfficiency.Value = fanField.Efficiency
                If fanField.ElecGroup IsNot Nothing Then
                    aFanCoilUnit.SetElectricalGroup1(fanField.ElecGroup.TPDObject)
                End If
                ' Same zero-SFP rule as the DX branch: a pressure of 1000 and no heat gain replace
                ' the fan's values.
                If fanField.SFP = 0 Then
                    aFanCoilUnit.Pressure = 1000
                    aFanCoilUnit.HeatGainFactor = 0
                Else
                    aFanCoilUnit.Pressure = fanField.Pressure
                    aFanCoilUnit.HeatGainFactor = fanField.HeatGainFactor
                End If
                aFanCoilUnit.PartLoad.Value = 0
                aFanCoilUnit.PartLoad.ClearModifiers()
                lp = aFanCoilUnit.PartLoad.AddModifierTable()
            End If

            lp.Name = rm.GetString("LBL_PartLoad")
            ' Variable 1 of the table is part load, and its values are read as percentages.
            lp.SetVariable(1, TPD.tpdProfileDataVariableType.tpdProfileDataVariablePartLoad)
            lp.Multiplier = TPD.tpdProfileDataModifierMultiplier.tpdMultiplierPercentage
            ' The new table is emptied first so it holds only the eleven points below.
            lp.Clear()
            ' The curve runs from (0, 0) to (100, 100) and rises faster than linear. At 50 percent
            ' part load the table gives 30 percent, and at 80 it gives 68.
            lp.AddPoint(0, 0)
            lp.AddPoint(10, 3)
            lp.AddPoint(20, 7)
            lp.AddPoint(30, 13)
            lp.AddPoint(40, 21)
            lp.AddPoint(50, 30)
            lp.AddPoint(60, 41)
            lp.AddPoint(70, 54)
            lp.AddPoint(80, 68)
            lp.AddPoint(90, 83)
            lp.AddPoint(100, 100)
            ' The fan is linked to the whole unit, not to a separate fan object, so its GUID
            ' equals the unit's GUID.
            If isDXField Then
                fanField.GUID = aDXFanCoilUnit.GUID
                fanField.TPDObject = aDXFanCoilUnit
            Else
                fanField.GUID = aFanCoilUnit.GUID
                fanField.TPDObject = aFanCoilUnit
            End If

        Else
            ' With no fan the unit gets a fixed zero flow and an efficiency of 1. No part-load
            ' table is built and no GUID is assigned to a fan.
            If isDXField Then
                aDXFanCoilUnit.DesignFlowType = TPD.tpdFlowRateType.tpdFlowRateFixed
                aDXFanCoilUnit.OverallEfficiency.Value = 1
                aDXFanCoilUnit.DesignFlowRate.Value = 0
            Else
                aFanCoilUnit.DesignFlowType = TPD.tpdFlowRateType.tpdFlowRateFixed
                aFanCoilUnit.OverallEfficiency.Value = 1
                aFanCoilUnit.DesignFlowRate.Value = 0
            End If
        End If

        'Add heating duty
        If isDXField Then
            ' On the DX unit the heating coil supplies a refrigerant group. On the plain unit it
            ' supplies a heating group and the second electrical group instead.
            If heatField IsNot Nothing Then
                If heatField.RefrigerantGroup IsNot Nothing Then
                    aDXFanCoilUnit.SetRefrigerantGroup(heatField.RefrigerantGroup.TPDObject)
                End If
                ' Duty is compared as text with the localized "Sized" label, so it must hold
                ' exactly that label in the current language. Any other text is treated as a fixed
                ' duty of DutyValue.
                If heatField.Duty = rm.GetString("LBL_Sized") Then
                    aDXFanCoilUnit.HeatingDuty.Type = TPD.tpdSizedVariable.tpdSized
                    ' Under UKBRStudio the duty is still sized, but the unit keeps its existing
                    ' size fraction.
                    If Not LaunchClient = LaunchClientType.UKBRStudio Then
                        aDXFanCoilUnit.HeatingDuty.SizeFraction = heatField.SizeFraction
                    End If
                    If heatField.DesignCondition IsNot Nothing Then
                        aDXFanCoilUnit.HeatingDuty.AddDesignCondition(heatField.DesignCondition.TPDObject)
                    End If
                Else
                    aDXFanCoilUnit.HeatingDuty.Type = TPD.tpdSizedVariable.tpdFixed
                    aDXFanCoilUnit.HeatingDuty.Value = heatField.DutyValue
                End If
                heatField.GUID = aDXFanCoilUnit.GUID
                heatField.TPDObject = aDXFanCoilUnit
            Else
                ' A missing heating coil is written as a fixed zero duty, so an existing unit
                ' loses any heating it held before.
                aDXFanCoilUnit.HeatingDuty.Type = TPD.tpdSizedVariable.tpdFixed
                aDXFanCoilUnit.HeatingDuty.Value = 0
            End If

            'Add cooling duty
            If coolField IsNot Nothing Then
                ' Uses the same localized-label test as heating: a match makes the duty sized, and
                ' anything else makes it fixed at DutyValue.
                If coolField.Duty = rm.GetString("LBL_Sized") Then
                    aDXFanCoilUnit.CoolingDuty.Type = TPD.tpdSizedVariable.tpdSized
                    If Not LaunchClient = LaunchClientType.UKBRStudio Then
                        aDXFanCoilUnit.CoolingDuty.SizeFraction = coolField.SizeFraction
                    End If
                    If coolField.DesignCondition IsNot Nothing Then
                        aDXFanCoilUnit.CoolingDuty.AddDesignCondition(coolField.DesignCondition.TPDObject)
                    End If
                Else
                    aDXFanCoilUnit.CoolingDuty.Type = TPD.tpdSizedVariable.tpdFixed
                    aDXFanCoilUnit.CoolingDuty.Value = coolField.DutyValue
                End If
                ' The bypass factor is copied for both sized and fixed cooling duties.
                aDXFanCoilUnit.BypassFactor.Value = coolField.BypassFactor
                ' The cooling coil shares the unit's GUID too, so fan, heating coil and cooling
                ' coil all map to one TPD unit.
                coolField.GUID = aDXFanCoilUnit.GUID
                coolField.TPDObject = aDXFanCoilUnit
            Else
                ' A missing cooling coil is written as a fixed zero duty, with no bypass factor
                ' set.
                aDXFanCoilUnit.CoolingDuty.Type = TPD.tpdSizedVariable.tpdFixed
                aDXFanCoilUnit.CoolingDuty.Value = 0
            End If
            ' The position is set last, after all duty settings. The unit is returned as the
            ' function's result.
            aDXFanCoilUnit.ZonePosition = posField
            Export = aDXFanCoilUnit
        Else
            ' The plain-unit path mirrors the DX path above. The difference is the plant links: a
            ' heating group and the second electrical group here, and a cooling group for the
            ' cooling coil, rather than a refrigerant group.
            If heatField IsNot Nothing Then
                If heatField.HeatingGroup IsNot Nothing Then
                    aFanCoilUnit.SetHeatingGroup(heatField.HeatingGroup.TPDObject)
                End If
                If heatField.ElecGroup IsNot Nothing Then
                    aFanCoilUnit.SetElectricalGroup2(heatField.ElecGroup.TPDObject)
                End If
                ' Same localized "Sized" label test as the DX path, and the same UKBRStudio rule:
                ' the size fraction is not copied under that client.
                If heatField.Duty = rm.GetString("LBL_Sized") Then
                    aFanCoilUnit.HeatingDuty.Type = TPD.tpdSizedVariable.tpdSized
                    If Not LaunchClient = LaunchClientType.UKBRStudio Then
                        aFanCoilUnit.HeatingDuty.SizeFraction = heatField.SizeFraction
                    End If
                    If heatField.DesignCondition IsNot Nothing Then
                        aFanCoilUnit.HeatingDuty.AddDesignCondition(heatField.DesignCondition.TPDObject)
                    End If
                Else
                    aFanCoilUnit.HeatingDuty.Type = TPD.tpdSizedVariable.tpdFixed
                    aFanCoilUnit.HeatingDuty.Value = heatField.DutyValue
                End If
                ' The heating coil shares the unit's GUID and object with the fan.
                heatField.GUID = aFanCoilUnit.GUID
                heatField.TPDObject = aFanCoilUnit
            Else
                aFanCoilUnit.HeatingDuty.Type = TPD.tpdSizedVariable.tpdFixed
                aFanCoilUnit.HeatingDuty.Value = 0
            End If

            'Add cooling duty
            If coolField IsNot Nothing Then
                ' Only the plain unit takes a cooling group from the coil; the DX path has no
                ' equivalent call.
                If coolField.CoolGroup IsNot Nothing Then
                    aFanCoilUnit.SetCoolingGroup(coolField.CoolGroup.TPDObject)
                End If
                If coolField.Duty = rm.GetString("LBL_Sized") Then
                    aFanCoilUnit.CoolingDuty.Type = TPD.tpdSizedVariable.tpdSized
                    If Not LaunchClient = LaunchClientType.UKBRStudio Then
                        aFanCoilUnit.CoolingDuty.SizeFraction = coolField.SizeFraction
                    End If
                    If coolField.DesignCondition IsNot Nothing Then
                        aFanCoilUnit.CoolingDuty.AddDesignCondition(coolField.DesignCondition.TPDObject)
                    End If
                Else
                    aFanCoilUnit.CoolingDuty.Type = TPD.tpdSizedVariable.tpdFixed
                    aFanCoilUnit.CoolingDuty.Value = coolField.DutyValue
                End If
                ' The bypass factor is copied whether the cooling duty is sized or fixed.
                aFanCoilUnit.BypassFactor.Value = coolField.BypassFactor
                coolField.GUID = aFanCoilUnit.GUID
                coolField.TPDObject = aFanCoilUnit
            Else
                ' No cooling coil means a fixed zero cooling duty, which overwrites any duty an
                ' existing unit held.
                aFanCoilUnit.CoolingDuty.Type = TPD.tpdSizedVariable.tpdFixed
                aFanCoilUnit.CoolingDuty.Value = 0
            End If
            aFanCoilUnit.ZonePosition = posField
            Export = aFanCoilUnit
        End If
    End Function

    ''' <summary>
    ''' Writes the base data first, then the three components, the position and the DX flag under
    ''' fixed keys. Components left as Nothing are passed through to the wrapper unchanged.
    ''' </summary>
    Public Overrides Sub Serialise(ByVal node As XmlWrapper)
        MyBase.Serialise(node)
        node.Serialise("fan", fanField)
        node.Serialise("heat", heatField)
        node.Serialise("cool", coolField)
        node.SerialiseEnum("pos", posField)
        ' The DX flag is stored with the components because it decides which unit type Export
        ' builds from them.
        node.Serialise("isDX", isDXField)
    End Sub


End Class

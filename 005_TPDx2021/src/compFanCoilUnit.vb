''' <summary>
''' Models a zone terminal unit built from an optional fan, heating coil and cooling coil plus a
''' zone position, and writes it into a TPD system zone as a fan coil unit or, when the DX flag is
''' set, as a DX coil unit. Export creates or reuses the TPD unit and sets its design and minimum
''' airflow from the fan. The airflow branch is chosen by the LCUKBR switch, then the parent's
''' ASHRAE flag, then the fan type. Export then fits a fixed part-load curve and sets heating and
''' cooling duties from the coils. Each fan, heat and cool component that is present ends up holding
''' the same unit's GUID and object. Serialise stores the same five fields that the constructors
''' fill.
''' </summary>
Public Class compFanCoilUnit
    Inherits sysCompBase

    ''' <summary>
    ''' Fan that supplies airflow, efficiency, pressure and part-load settings; when Nothing, Export
    ''' writes a zero fixed flow instead.
    ''' </summary>
    Private fanField As compFan = Nothing
    ''' <summary>
    ''' Heating coil that gives the heating duty and, for DX units, the refrigerant group; when
    ''' Nothing, the heating duty is written as a fixed 0.
    ''' </summary>
    Private heatField As compHeatCoil = Nothing
    ''' <summary>
    ''' Cooling coil that gives the cooling duty and bypass factor; when Nothing, the cooling duty
    ''' is written as a fixed 0.
    ''' </summary>
    Private coolField As compCoolCoil = Nothing
    ''' <summary>
    ''' Both constructors overwrite this InZone default; Export copies it unchanged to the unit's
    ''' ZonePosition.
    ''' </summary>
    Private posField As tpdxEnums.ZoneCompPositionType = tpdxEnums.ZoneCompPositionType.InZone
    ''' <summary>
    ''' Picks the TPD object kind: True adds or fills a DXCoilUnit, False a FanCoilUnit, and every
    ''' branch of Export follows it.
    ''' </summary>
    Private isDXField As Boolean = False
    ''' <summary>
    ''' Constructor without a DX flag, so the unit always exports as a fan coil unit.
    ''' </summary>
    Public Sub New(sys As HVACBase, ByVal fan As compFan, ByVal heat As compHeatCoil, ByVal cool As compCoolCoil, pos As tpdxEnums.ZoneCompPositionType)
        MyBase.New(sys)
        fanField = fan
        heatField = heat
        coolField = cool
        posField = pos
        isDXField = False
    End Sub

    ''' <summary>
    ''' Same as the first constructor but lets the caller choose DX export through isDX.
    ''' </summary>
    Public Sub New(sys As HVACBase, ByVal fan As compFan, ByVal heat As compHeatCoil, ByVal cool As compCoolCoil, pos As tpdxEnums.ZoneCompPositionType, ByVal isDX As Boolean)
        MyBase.New(sys)
        fanField = fan
        heatField = heat
        coolField = cool
        posField = pos
        isDXField = isDX
    End Sub

    ''' <summary>
    ''' With bAdd True, obj must be the TPD.SystemZone to add a new unit to; with bAdd False, obj
    ''' must already be the unit of the matching kind and is refilled in place. Returns the unit
    ''' that was written.
    ''' </summary>
    Public Overrides Function Export(obj As Object, ByVal bAdd As Boolean) As Object
        Dim fcu As TPD.FanCoilUnit = Nothing
        Dim dxcu As TPD.DXCoilUnit = Nothing
        If (bAdd) Then
            Dim sz As TPD.SystemZone = obj
            If (isDXField) Then
                dxcu = sz.AddDXCoilUnit
            Else
                fcu = sz.AddFanCoilUnit
            End If
        Else
            If (isDXField) Then
                dxcu = obj
            Else
                fcu = obj
            End If
        End If
        ' Only assigned when a fan is present, because the part-load table is built only on that
        ' path.
        Dim partLoadTable As TPD.ProfileDataModifierTable
        If (Not fanField Is Nothing) Then
            ' Under LCUKBR the fan type is ignored: design flow is the fan's fixed FlowRate, and
            ' the minimum flow is sized manually with a size value of 1.6.
            If tpdxMisc.LCUKBR() Then
                If (isDXField) Then
                    dxcu.DesignFlowType = TPD.tpdFlowRateType.tpdFlowRateTypeValue
                    dxcu.DesignFlowRate.Value = fanField.FlowRate
                    dxcu.MinimumFlowType = TPD.tpdFlowRateType.tpdFlowRateTypeSized
                    dxcu.MinimumFlowRate.Method = TPD.tpdSizeFlowMethod.tpdSizeFlowManual
                    dxcu.MinimumFlowRate.SizeValue1 = 1.6
                Else
                    fcu.DesignFlowType = TPD.tpdFlowRateType.tpdFlowRateTypeValue
                    fcu.DesignFlowRate.Value = fanField.FlowRate
                    fcu.MinimumFlowType = TPD.tpdFlowRateType.tpdFlowRateTypeSized
                    fcu.MinimumFlowRate.Method = TPD.tpdSizeFlowMethod.tpdSizeFlowManual
                    fcu.MinimumFlowRate.SizeValue1 = 1.6
                End If
            Else
                ' The ASHRAE check comes before the fan-type checks, so an ASHRAE parent always
                ' gets the design flow sized at fraction 0.5 and the minimum at 0.3, whatever the
                ' fan type.
                If Not tpdxMisc.LCUKBR() AndAlso ParentObject.IsAshrae Then
                    If (isDXField) Then
                        dxcu.DesignFlowType = TPD.tpdFlowRateType.tpdFlowRateTypeSized
                        dxcu.DesignFlowRate.Type = TPD.tpdSizedVariable.tpdSizedVariableSized
                        dxcu.DesignFlowRate.Method = TPD.tpdSizeFlowMethod.tpdSizeFlowFraction
                        dxcu.DesignFlowRate.SizeFraction = 0.5
                        dxcu.DesignFlowRate.AddDesignCondition(Nothing)
                        dxcu.MinimumFlowType = TPD.tpdFlowRateType.tpdFlowRateTypeSized
                        dxcu.MinimumFlowRate.Type = TPD.tpdSizedVariable.tpdSizedVariableSized
                        dxcu.MinimumFlowRate.Method = TPD.tpdSizeFlowMethod.tpdSizeFlowFraction
                        dxcu.MinimumFlowRate.SizeFraction = 0.3
                        dxcu.MinimumFlowRate.AddDesignCondition(Nothing)
                    Else
                        fcu.DesignFlowType = TPD.tpdFlowRateType.tpdFlowRateTypeSized
                        fcu.DesignFlowRate.Type = TPD.tpdSizedVariable.tpdSizedVariableSized
                        fcu.DesignFlowRate.Method = TPD.tpdSizeFlowMethod.tpdSizeFlowFraction
                        fcu.DesignFlowRate.SizeFraction = 0.5
                        fcu.DesignFlowRate.AddDesignCondition(Nothing)
                        fcu.MinimumFlowType = TPD.tpdFlowRateType.tpdFlowRateTypeSized
                        fcu.MinimumFlowRate.Type = TPD.tpdSizedVariable.tpdSizedVariableSized
                        fcu.MinimumFlowRate.Method = TPD.tpdSizeFlowMethod.tpdSizeFlowFraction
                        fcu.MinimumFlowRate.SizeFraction = 0.3
                        fcu.MinimumFlowRate.AddDesignCondition(Nothing)
                    End If
                ElseIf Not tpdxMisc.LCUKBR() AndAlso fanField.FanType = tpdxEnums.FanType.Sized Then
                    If (isDXField) Then
                        dxcu.DesignFlowType = TPD.tpdFlowRateType.tpdFlowRateTypeSized
                        Select Case fanField.TerminalFanSizeType
                            ' DeltaT puts the same SizingDeltaT into both size values, then adds
                            ' the heating and cooling coils' design conditions when those coils
                            ' and their conditions exist.
                            Case tpdxEnums.FanSizeMethod.DeltaT
                                dxcu.DesignFlowRate.Method = TPD.tpdSizeFlowMethod.tpdSizeFlowFraction
                                dxcu.DesignFlowRate.SizeValue1 = fanField.SizingDeltaT
                                dxcu.DesignFlowRate.SizeValue2 = fanField.SizingDeltaT
                                dxcu.DesignFlowRate.AddDesignCondition(Nothing)
                                If (Not heatField Is Nothing) Then
                                    If (Not heatField.DesignCondition Is Nothing) Then
                                        dxcu.DesignFlowRate.AddDesignCondition(heatField.DesignCondition.TPDObject)
                                    End If
                                End If
                                If (Not coolField Is Nothing) Then
                                    If (Not coolField.DesignCondition Is Nothing) Then
                                        dxcu.DesignFlowRate.AddDesignCondition(coolField.DesignCondition.TPDObject)
                                    End If
                                End If
                            ' MinFreshAir only switches the method; no size values or design
                            ' conditions are written.
                            Case tpdxEnums.FanSizeMethod.MinFreshAir
                                dxcu.DesignFlowRate.Method = TPD.tpdSizeFlowMethod.tpdSizeFlowMinFreshAir
                        End Select
                    Else
                        fcu.DesignFlowType = TPD.tpdFlowRateType.tpdFlowRateTypeSized
                        Select Case fanField.TerminalFanSizeType
                            Case tpdxEnums.FanSizeMethod.DeltaT
                                fcu.DesignFlowRate.Method = TPD.tpdSizeFlowMethod.tpdSizeFlowFraction
                                fcu.DesignFlowRate.SizeValue1 = fanField.SizingDeltaT
                                fcu.DesignFlowRate.SizeValue2 = fanField.SizingDeltaT
                                fcu.DesignFlowRate.AddDesignCondition(Nothing)
                                If (Not heatField Is Nothing) Then
                                    If (Not heatField.DesignCondition Is Nothing) Then
                                        fcu.DesignFlowRate.AddDesignCondition(heatField.DesignCondition.TPDObject)
                                    End If
                                End If
                                If (Not coolField Is Nothing) Then
                                    If (Not coolField.DesignCondition Is Nothing) Then
                                        fcu.DesignFlowRate.AddDesignCondition(coolField.DesignCondition.TPDObject)
                                    End If
                                End If
                            Case tpdxEnums.FanSizeMethod.MinFreshAir
                                fcu.DesignFlowRate.Method = TPD.tpdSizeFlowMethod.tpdSizeFlowMinFreshAir
                        End Select
                    End If
                ElseIf Not tpdxMisc.LCUKBR() AndAlso fanField.FanType = tpdxEnums.FanType.AirChangesPerHour Then
                    If (isDXField) Then
                        dxcu.DesignFlowType = TPD.tpdFlowRateType.tpdFlowRateTypeSized
                        dxcu.DesignFlowRate.Type = TPD.tpdSizedVariable.tpdSizedVariableSized
                        dxcu.DesignFlowRate.Method = TPD.tpdSizeFlowMethod.tpdSizeFlowACH
                        dxcu.DesignFlowRate.SizeValue1 = fanField.FlowRateACH
                    Else
                        fcu.DesignFlowType = TPD.tpdFlowRateType.tpdFlowRateTypeSized
                        fcu.DesignFlowRate.Type = TPD.tpdSizedVariable.tpdSizedVariableSized
                        fcu.DesignFlowRate.Method = TPD.tpdSizeFlowMethod.tpdSizeFlowACH
                        fcu.DesignFlowRate.SizeValue1 = fanField.FlowRateACH
                    End If
                ElseIf Not tpdxMisc.LCUKBR() AndAlso fanField.FanType = tpdxEnums.FanType.LitrePerSecPerMetreSq Then
                    If (isDXField) Then
                        dxcu.DesignFlowType = TPD.tpdFlowRateType.tpdFlowRateTypeSized
                        dxcu.DesignFlowRate.Type = TPD.tpdSizedVariable.tpdSizedVariableSized
                        dxcu.DesignFlowRate.Method = TPD.tpdSizeFlowMethod.tpdSizeFlowManual
                        dxcu.DesignFlowRate.SizeValue1 = fanField.FlowRatePerMetreSq
                    Else
                        fcu.DesignFlowType = TPD.tpdFlowRateType.tpdFlowRateTypeSized
                        fcu.DesignFlowRate.Type = TPD.tpdSizedVariable.tpdSizedVariableSized
                        fcu.DesignFlowRate.Method = TPD.tpdSizeFlowMethod.tpdSizeFlowManual
                        fcu.DesignFlowRate.SizeValue1 = fanField.FlowRatePerMetreSq
                    End If
                Else
                    If (isDXField) Then
                        dxcu.DesignFlowType = TPD.tpdFlowRateType.tpdFlowRateTypeValue
                        dxcu.DesignFlowRate.Value = fanField.FlowRate
                    Else
                        fcu.DesignFlowType = TPD.tpdFlowRateType.tpdFlowRateTypeValue
                        fcu.DesignFlowRate.Value = fanField.FlowRate
                    End If
                End If
            End If
            ' Settings from here on apply after every airflow branch above, for both unit kinds.
            If (isDXField) Then
                dxcu.ControlMethod = TPD.tpdFancoilControlMethod.tpdFancoilControlLSI
                dxcu.OverallEfficiency.Value = fanField.Efficiency
                If fanField.ElecGroup IsNot Nothing Then
                    dxcu.SetElectricalGroup1(fanField.ElecGroup.TPDObject)
                End If
                ' An SFP of exactly 0.0 ignores the fan's own values: for example a fan with SFP 0
                ' and Pressure 250 still exports Pressure 1000 and HeatGainFactor 0. Any other SFP
                ' copies Pressure and HeatGainFactor from the fan.
                If fanField.SFP = 0.0 Then
                    dxcu.Pressure = 1000
                    dxcu.HeatGainFactor = 0
                Else
                    dxcu.Pressure = fanField.Pressure
                    dxcu.HeatGainFactor = fanField.HeatGainFactor
                End If
                ' The modifiers are cleared before the table is added, so a refill of an existing
                ' unit (bAdd False) ends with one part-load table, not one per export.
                dxcu.PartLoad.Value = 0
                dxcu.PartLoad.ClearModifiers()
                partLoadTable = dxcu.PartLoad.AddModifierTable()
            Else
                fcu.ControlMethod = TPD.tpdFancoilControlMethod.tpdFancoilControlLSI
                fcu.OverallEfficiency.Value = fanField.Efficiency
                If fanField.ElecGroup IsNot Nothing Then
                    fcu.SetElectricalGroup1(fanField.ElecGroup.TPDObject)
                End If
                If fanField.SFP = 0.0 Then
                    fcu.Pressure = 1000
                    fcu.HeatGainFactor = 0
                Else
                    fcu.Pressure = fanField.Pressure
                    fcu.HeatGainFactor = fanField.HeatGainFactor
                End If
                fcu.PartLoad.Value = 0
                fcu.PartLoad.ClearModifiers()
                partLoadTable = fcu.PartLoad.AddModifierTable()
            End If
            ' The table maps percent load to a rising curve at 10 percent steps from 0 to 100. For
            ' example, a 50 percent load gives 30. Clear runs first so that only these eleven
            ' points remain.
            With partLoadTable
                .Name = tpdxGlobals.RM.GetString("LBL_PartLoad")
                .SetVariable(1, TPD.tpdProfileDataVariableType.tpdProfileDataVariableTypePercentLoad)
                .Multiplier = TPD.tpdProfileDataModifierMultiplier.tpdProfileDataModifierMultiplierTotalLoad
                .Clear()
                .AddPoint(0, 0)
                .AddPoint(10, 3)
                .AddPoint(20, 7)
                .AddPoint(30, 13)
                .AddPoint(40, 21)
                .AddPoint(50, 30)
                .AddPoint(60, 41)
                .AddPoint(70, 54)
                .AddPoint(80, 68)
                .AddPoint(90, 83)
                .AddPoint(100, 100)
            End With
            ' Links the fan back to the exported unit so that later code can reach it through the
            ' fan's GUID and TPDObject.
            If (isDXField) Then
                fanField.GUID = dxcu.GUID
                fanField.TPDObject = dxcu
            Else
                fanField.GUID = fcu.GUID
                fanField.TPDObject = fcu
            End If
        Else
            ' Without a fan the unit gets a fixed flow of 0 with efficiency 1; no control method,
            ' pressure or part-load table is set.
            If (isDXField) Then
                dxcu.DesignFlowType = TPD.tpdFlowRateType.tpdFlowRateTypeValue
                dxcu.OverallEfficiency.Value = 1
                dxcu.DesignFlowRate.Value = 0
            Else
                fcu.DesignFlowType = TPD.tpdFlowRateType.tpdFlowRateTypeValue
                fcu.OverallEfficiency.Value = 1
                fcu.DesignFlowRate.Value = 0
            End If
        End If

        ' DX units are finished and returned inside this block, so the heating, electrical and
        ' cooling groups below are only ever set on fan coil units.
        If (isDXField) Then
            If (Not heatField Is Nothing) Then
                ' The heat coil's refrigerant group is the only group a DX unit receives from the
                ' coils.
                If Not heatField.RefrigerantGroup Is Nothing Then
                    dxcu.SetRefrigerantGroup(heatField.RefrigerantGroup.TPDObject)
                End If
                ' Sizing is chosen by comparing the coil's Duty text with the localised "Sized"
                ' label; any other text makes the duty a fixed DutyValue.
                If (heatField.Duty = tpdxGlobals.RM.GetString("LBL_Sized")) Then
                    dxcu.HeatingDuty.Type = TPD.tpdSizedVariable.tpdSizedVariableSized
                    ' Under LCUKBR the size fraction is left as the unit already had it.
                    If tpdxMisc.LCUKBR() = False Then
                        dxcu.HeatingDuty.SizeFraction = heatField.SizeFraction
                    End If
                    If (Not heatField.DesignCondition Is Nothing) Then
                        dxcu.HeatingDuty.AddDesignCondition(heatField.DesignCondition.TPDObject)
                    End If
                Else
                    dxcu.HeatingDuty.Type = TPD.tpdSizedVariable.tpdSizedVariableValue
                    dxcu.HeatingDuty.Value = heatField.DutyValue
                End If
                heatField.GUID = dxcu.GUID
                heatField.TPDObject = dxcu
            Else
                ' A missing heating coil gives a fixed zero duty, so no coil-based sizing is left
                ' on the unit.
                dxcu.HeatingDuty.Type = TPD.tpdSizedVariable.tpdSizedVariableValue
                dxcu.HeatingDuty.Value = 0
            End If
            If (Not coolField Is Nothing) Then
                If (coolField.Duty = tpdxGlobals.RM.GetString("LBL_Sized")) Then
                    dxcu.CoolingDuty.Type = TPD.tpdSizedVariable.tpdSizedVariableSized
                    If tpdxMisc.LCUKBR() = False Then
                        dxcu.CoolingDuty.SizeFraction = coolField.SizeFraction
                    End If
                    If (Not coolField.DesignCondition Is Nothing) Then
                        dxcu.CoolingDuty.AddDesignCondition(coolField.DesignCondition.TPDObject)
                    End If
                Else
                    dxcu.CoolingDuty.Type = TPD.tpdSizedVariable.tpdSizedVariableValue
                    dxcu.CoolingDuty.Value = coolField.DutyValue
                End If
                ' The bypass factor is written only when a cooling coil exists; otherwise the unit
                ' keeps its current value.
                dxcu.BypassFactor.Value = coolField.BypassFactor
                coolField.GUID = dxcu.GUID
                coolField.TPDObject = dxcu
            Else
                dxcu.CoolingDuty.Type = TPD.tpdSizedVariable.tpdSizedVariableValue
                dxcu.CoolingDuty.Value = 0
            End If
            ' The position is written last, after every other setting, just before the DX unit is
            ' returned.
            dxcu.ZonePosition = posField
            Return dxcu
        End If
        ' Fan coil path: the heating coil supplies the heating group and the second electrical
        ' group; the first electrical group came from the fan above.
        If (Not heatField Is Nothing) Then
            If Not heatField.HeatingGroup Is Nothing Then
                fcu.SetHeatingGroup(heatField.HeatingGroup.TPDObject)
            End If
            If Not heatField.ElecGroup Is Nothing Then
                fcu.SetElectricalGroup2(heatField.ElecGroup.TPDObject)
            End If
            ' Same sizing rule as the DX heating duty: the localised "Sized" label makes the duty
            ' sized, and any other text makes it fixed.
            If (heatField.Duty = tpdxGlobals.RM.GetString("LBL_Sized")) Then
                fcu.HeatingDuty.Type = TPD.tpdSizedVariable.tpdSizedVariableSized
                If tpdxMisc.LCUKBR() = False Then
                    fcu.HeatingDuty.SizeFraction = heatField.SizeFraction
                End If
                If (Not heatField.DesignCondition Is Nothing) Then
                    fcu.HeatingDuty.AddDesignCondition(heatField.DesignCondition.TPDObject)
                End If
            Else
                fcu.HeatingDuty.Type = TPD.tpdSizedVariable.tpdSizedVariableValue
                fcu.HeatingDuty.Value = heatField.DutyValue
            End If
            ' Heat, cool and fan components all point at the same fcu object once Export finishes.
            heatField.GUID = fcu.GUID
            heatField.TPDObject = fcu
        Else
            ' A missing heating coil gives a fixed zero heating duty.
            fcu.HeatingDuty.Type = TPD.tpdSizedVariable.tpdSizedVariableValue
            fcu.HeatingDuty.Value = 0
        End If
        If (Not coolField Is Nothing) Then
            ' Only fan coil units take a cooling group, and only from the cooling coil.
            If Not coolField.CoolGroup Is Nothing Then
                fcu.SetCoolingGroup(coolField.CoolGroup.TPDObject)
            End If
            If (coolField.Duty = tpdxGlobals.RM.GetString("LBL_Sized")) Then
                fcu.CoolingDuty.Type = TPD.tpdSizedVariable.tpdSizedVariableSized
                If tpdxMisc.LCUKBR() = False Then
                    fcu.CoolingDuty.SizeFraction = coolField.SizeFraction
                End If
                If (Not coolField.DesignCondition Is Nothing) Then
                    fcu.CoolingDuty.AddDesignCondition(coolField.DesignCondition.TPDObject)
                End If
            Else
                fcu.CoolingDuty.Type = TPD.tpdSizedVariable.tpdSizedVariableValue
                fcu.CoolingDuty.Value = coolField.DutyValue
            End If
            ' As on the DX path, the bypass factor is copied only when a cooling coil exists.
            fcu.BypassFactor.Value = coolField.BypassFactor
            coolField.GUID = fcu.GUID
            coolField.TPDObject = fcu
        Else
            ' A missing cooling coil gives a fixed zero cooling duty.
            fcu.CoolingDuty.Type = TPD.tpdSizedVariable.tpdSizedVariableValue
            fcu.CoolingDuty.Value = 0
        End If
        fcu.ZonePosition = posField
        Return fcu
    End Function

    ''' <summary>
    ''' The base fields are written first, then the three components under "fan", "heat" and "cool",
    ''' the position as an enum under "pos", and the DX flag under "isDX".
    ''' </summary>
    Public Overrides Sub Serialise(node As XmlWrapper)
        MyBase.Serialise(node)
        node.Serialise("fan", fanField, Me)
        node.Serialise("heat", heatField, Me)
        node.Serialise("cool", coolField, Me)
        node.SerialiseEnum(Of tpdxEnums.ZoneCompPositionType)("pos", posField)
        node.Serialise("isDX", isDXField)
    End Sub

End Class

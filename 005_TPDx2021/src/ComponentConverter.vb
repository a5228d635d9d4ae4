' Decides which properties a compBase component shows when it is expanded through this type
' converter, for example in a PropertyGrid. GetProperties takes the full property set from
' ExpandableObjectConverter and keeps only the entries that a per-ComponentType whitelist accepts.
' Each entry is matched by comparing its DisplayName with a localized label from tpdxGlobals.RM.
' The whitelist also depends on LCUKBR(), tpdxGlobals.LaunchClient, the parent system's IsAshrae
' and Type, and flags on the component itself. Any property that no case names is dropped, so a
' new property stays hidden until its label is added to the right branch.
Imports TPDx2021.tpdxEnums.ComponentType

''' <summary>
''' Only GetProperties is overridden, so the expand behaviour of ExpandableObjectConverter stays as
''' it is, while the base's full property list becomes a whitelist.
''' </summary>
Public Class ComponentConverter
    Inherits ExpandableObjectConverter

    ''' <summary>
    ''' Builds the result by walking the base collection once and copying each accepted descriptor
    ''' into a list. The result keeps the base order, so filtering never reorders rows.
    ''' </summary>
    Public Overrides Function GetProperties(ByVal context As ComponentModel.ITypeDescriptorContext, ByVal value As Object, ByVal attributes() As Attribute) As System.ComponentModel.PropertyDescriptorCollection
        Dim obj As compBase
        Dim pdcAll As System.ComponentModel.PropertyDescriptorCollection
        Dim pdc As System.ComponentModel.PropertyDescriptorCollection
        Dim list As List(Of System.ComponentModel.PropertyDescriptor)

        ' A value that is not a compBase makes DirectCast throw InvalidCastException. The
        ' component branches below go further and cast it to a concrete class that they take to
        ' match its ComponentType.
        obj = DirectCast(value, compBase)
        ' The base call applies the attribute filter first, so this method can only narrow that
        ' set and never adds a property the base left out.
        pdcAll = MyBase.GetProperties(context, value, attributes)
        ' The list is sized to the base count because that is the most it can ever hold.
        list = New List(Of System.ComponentModel.PropertyDescriptor)(pdcAll.Count())

        ' obj is the same for every iteration, so every descriptor is judged by the same component
        ' branch. Conditions such as LCUKBR() and RM.GetString are evaluated again for each
        ' descriptor and each case tried.
        For Each pd As System.ComponentModel.PropertyDescriptor In pdcAll
            With obj
                ' A ComponentType with no Case here adds nothing, so its expanded view comes back
                ' empty.
                Select Case .ComponentType
                    Case AbsChiller
                        ' The descriptor's DisplayName is compared with the resource string for
                        ' the current culture. If a DisplayName attribute and the RM label drift
                        ' apart, the property silently disappears. When two labels resolve to the
                        ' same text, the first Case listed wins.
                        Select Case pd.DisplayName
                            ' Throughout this method, Duty is hidden whenever LCUKBR() returns
                            ' True.
                            Case tpdxGlobals.RM.GetString("LBL_Duty")
                                If Not LCUKBR() Then
                                    list.Add(pd)
                                End If
                            Case tpdxGlobals.RM.GetString("LBL_EfficiencyProfile")
                                list.Add(pd)
                            Case tpdxGlobals.RM.GetString("LBL_SizeFraction")
                                list.Add(pd)
                        End Select
                    Case Boiler
                        Select Case pd.DisplayName
                            ' A comma-separated Case accepts a property whose display name matches
                            ' either label.
                            Case tpdxGlobals.RM.GetString("LBL_BoilerProfile"), tpdxGlobals.RM.GetString("LBL_HSProfile")
                                list.Add(pd)
                            Case tpdxGlobals.RM.GetString("LBL_Duty")
                                If Not LCUKBR() Then
                                    list.Add(pd)
                                End If
                            ' This is the opposite test to Duty above, so a boiler shows exactly
                            ' one of Duty and New District Heating System for any LCUKBR() result.
                            Case tpdxGlobals.RM.GetString("LBL_NewDistrictHeatingSystem")
                                If LCUKBR() Then
                                    list.Add(pd)
                                End If
                        End Select
                    Case Chiller
                        Select Case pd.DisplayName
                            Case tpdxGlobals.RM.GetString("LBL_Duty")
                                If Not (LCUKBR()) Then list.Add(pd)
                            ' A chiller always shows both profile rows, and only Duty depends on
                            ' LCUKBR().
                            Case tpdxGlobals.RM.GetString("LBL_ChillerProfile"), tpdxGlobals.RM.GetString("LBL_CSProfile")
                                list.Add(pd)
                        End Select
                    Case CHP
                        Select Case pd.DisplayName
                            Case tpdxGlobals.RM.GetString("LBL_Duty")
                                If Not LCUKBR() Then list.Add(pd)
                            ' Apart from Duty, every CHP row listed here is shown unconditionally.
                            Case tpdxGlobals.RM.GetString("LBL_OverallCHPEfficiency")
                                list.Add(pd)
                            Case tpdxGlobals.RM.GetString("LBL_HeatPowerRatio")
                                list.Add(pd)
                            Case tpdxGlobals.RM.GetString("LBL_SizeCHPBasedUpon")
                                list.Add(pd)
                            Case tpdxGlobals.RM.GetString("LBL_SizeFraction")
                                list.Add(pd)

                        End Select
                    Case CoolCoil
                        ' Coil-specific flags need the concrete compCoolCoil, so a CoolCoil
                        ' component that is not a compCoolCoil throws here.
                        Dim coolc = DirectCast(obj, compCoolCoil)
                        Select Case pd.DisplayName
                            Case tpdxGlobals.RM.GetString("LBL_SizeFraction")
                                ' Duty is compared as text with the localized Sized label. Size
                                ' Fraction appears only when the duty reads exactly that label,
                                ' and any other duty text hides it.
                                If coolc.Duty = tpdxGlobals.RM.GetString("LBL_Sized") AndAlso Not LCUKBR() Then
                                    list.Add(pd)
                                End If
                            Case tpdxGlobals.RM.GetString("LBL_DeltaT")
                                If coolc.HasSetpoint AndAlso Not LCUKBR() Then
                                    list.Add(pd)
                                End If
                            Case tpdxGlobals.RM.GetString("LBL_Duty")
                                If Not LCUKBR() Then list.Add(pd)
                            Case tpdxGlobals.RM.GetString("LBL_BypassFactor")
                                list.Add(pd)
                            Case tpdxGlobals.RM.GetString("LBL_DehumDewpoint")
                                If coolc.HasDehumDewpoint AndAlso Not LCUKBR() Then
                                    list.Add(pd)
                                End If
                            Case tpdxGlobals.RM.GetString("LBL_SupplyTemperatureReset")
                                ' Supply Temperature Reset needs both the Systems launch client
                                ' and extra option 2 on the coil.
                                If tpdxGlobals.LaunchClient = tpdxEnums.LaunchClientType.Systems AndAlso coolc.UsesExtraOption(2) Then
                                    list.Add(pd)
                                End If
                            Case tpdxGlobals.RM.GetString("LBL_ResetTemperatureIncrease")
                                ' This needs option 2 as well as option 1, so the reset increase
                                ' appears only together with Supply Temperature Reset above, and
                                ' only for the Systems launch client.
                                If tpdxGlobals.LaunchClient = tpdxEnums.LaunchClientType.Systems AndAlso coolc.UsesExtraOption(1) AndAlso coolc.UsesExtraOption(2) Then
                                    list.Add(pd)
                                End If
                        End Select
                    Case Damper
                        ' Exit For stops the whole descriptor loop. A damper never adds a row
                        ' either way, so its collection is empty whatever LCUKBR() returns.
                        If LCUKBR() Then
                            Exit For
                        End If
                    Case Exchanger
                        ' The exchanger's parent system decides the efficiency rows through
                        ' IsAshrae.
                        Dim ec = DirectCast(obj, compExchanger)
                        Select Case pd.DisplayName
                            Case tpdxGlobals.RM.GetString("LBL_SensibleEfficiency")
                                ' Sensible efficiency hides only for ASHRAE parents, while latent
                                ' efficiency below also hides under LCUKBR().
                                If Not ec.ParentObject.IsAshrae Then
                                    list.Add(pd)
                                End If
                            Case tpdxGlobals.RM.GetString("LBL_Setpoint")
                                ' Setpoint needs both a false LCUKBR() and the exchanger's own
                                ' IsSetpoint flag.
                                If Not LCUKBR() AndAlso ec.IsSetpoint Then list.Add(pd)
                            Case tpdxGlobals.RM.GetString("LBL_LatentEfficiency")
                                If Not ec.ParentObject.IsAshrae AndAlso Not LCUKBR() Then
                                    list.Add(pd)
                                End If
                            Case tpdxGlobals.RM.GetString("LBL_HeatingOnly")
                                If Not LCUKBR() Then list.Add(pd)
                        End Select
                    Case Fan
                        ' The cast is taken from value rather than obj, but both refer to the same
                        ' object.
                        Dim fn = DirectCast(value, compFan)
                        ' FanType is read once here, and the Flow Rate Units, Delta T, Size Method
                        ' and Size Fraction tests reuse it.
                        Dim fType = fn.FanType
                        Select Case pd.DisplayName
                            Case tpdxGlobals.RM.GetString("LBL_FlowRateUnits")
                                ' Exit Select leaves the innermost Select, the display-name match,
                                ' so the fan-type check is skipped and Flow Rate Units is not
                                ' added. The name is compared with the localized Extract Fan
                                ' label, so the rule follows the current culture's text.
                                If (fn.Name = tpdxGlobals.RM.GetString("LBL_ExtractFan") AndAlso Not TypeOf fn.ParentObject Is sysExtractOnlyMember) OrElse
                               (Not fn.ShowFlow AndAlso LCUKBR()) OrElse fn.ParentObject.IsAshrae Then
                                    Exit Select
                                End If
                                ' The two empty cases mean that forced litres-per-second and Sized
                                ' fans never show Flow Rate Units. Only the three listed flow
                                ' types add it.
                                Select Case fType
                                    Case tpdxEnums.FanType.LitrePerSecForced
                                    Case tpdxEnums.FanType.Sized
                                    Case tpdxEnums.FanType.LitrePerSec, tpdxEnums.FanType.LitrePerSecPerMetreSq, tpdxEnums.FanType.AirChangesPerHour
                                        list.Add(pd)
                                End Select
                            Case tpdxGlobals.RM.GetString("LBL_DesignFlowRate")
                                ' By De Morgan, this condition is exactly the negation of the
                                ' early exit at Flow Rate Units. Design Flow Rate shows whenever
                                ' Flow Rate Units passes that first test. For example, a Sized
                                ' supply fan with ShowFlow True on a non-ASHRAE parent shows
                                ' Design Flow Rate but not Flow Rate Units.
                                If (fn.Name <> tpdxGlobals.RM.GetString("LBL_ExtractFan") OrElse TypeOf fn.ParentObject Is sysExtractOnlyMember) AndAlso
                              (fn.ShowFlow OrElse Not LCUKBR()) AndAlso
                              Not fn.ParentObject.IsAshrae Then
                                    list.Add(pd)
                                End If
                            ' Specific fan power is hidden only for ASHRAE parent systems.
                            Case tpdxGlobals.RM.GetString("LBL_SFP")
                                If Not fn.ParentObject.IsAshrae Then
                                    list.Add(pd)
                                End If
                            Case tpdxGlobals.RM.GetString("LBL_HeatGainFactor")
                                If Not LCUKBR() Then list.Add(pd)
                            Case tpdxGlobals.RM.GetString("LBL_DeltaT")
                                ' The temperature difference needs a Sized fan with Delta-T
                                ' terminal sizing, plus either ShowFlow or non-static sizing, and
                                ' it is hidden under LCUKBR().
                                If fType = tpdxEnums.FanType.Sized AndAlso
                               Not LCUKBR() AndAlso (fn.ShowFlow OrElse Not fn.IsStaticSizing) AndAlso fn.TerminalFanSizeType = tpdxEnums.FanSizeMethod.DeltaT Then

                                    list.Add(pd)
                                End If
                            ' Size Method and Size Fraction share one test: a Sized fan, not
                            ' static sizing, and LCUKBR() False.
                            Case tpdxGlobals.RM.GetString("LBL_SizeMethod")
                                If fType = tpdxEnums.FanType.Sized AndAlso Not fn.IsStaticSizing AndAlso Not LCUKBR() Then
                                    list.Add(pd)
                                End If
                            Case tpdxGlobals.RM.GetString("LBL_SizeFraction")
                                If fType = tpdxEnums.FanType.Sized AndAlso Not fn.IsStaticSizing AndAlso Not LCUKBR() Then
                                    list.Add(pd)
                                End If
                            Case tpdxGlobals.RM.GetString("LBL_SupplyPressureReset")
                                ' Supply Pressure Reset follows the same Systems launch client and
                                ' option 2 rule as the cooling coil's temperature reset.
                                If tpdxGlobals.LaunchClient = tpdxEnums.LaunchClientType.Systems AndAlso fn.UsesExtraOption(2) Then
                                    list.Add(pd)
                                End If
                            Case tpdxGlobals.RM.GetString("LBL_ExtractFanIsRemote")
                                ' Extract Fan Is Remote is one of the few rows shown only when
                                ' LCUKBR() is True, and it also needs extra option 4.
                                If LCUKBR() AndAlso fn.UsesExtraOption(4) Then
                                    list.Add(pd)
                                End If
                        End Select
                    Case HeatCoil
                        ' This compares exact runtime types, so a class derived from compPreHeat
                        ' takes the ordinary heating-coil branch instead.
                        If obj.GetType Is GetType(compPreHeat) Then
                            Dim ph = DirectCast(obj, compPreHeat)
                            ' When LCUKBR() is True, a pre-heat coil shows none of its rows.
                            If Not LCUKBR() Then
                                Select Case pd.DisplayName
                                    ' Enabled is always offered here, while Setpoint and Duty
                                    ' below appear only once ph.Enabled is True.
                                    Case tpdxGlobals.RM.GetString("LBL_Enabled")
                                        list.Add(pd)
                                    Case tpdxGlobals.RM.GetString("LBL_Setpoint")
                                        If ph.Enabled Then list.Add(pd)
                                    Case tpdxGlobals.RM.GetString("LBL_Duty")
                                        If ph.Enabled Then list.Add(pd)
                                End Select
                            End If
                        Else
                            ' Any HeatCoil that is not exactly compPreHeat is cast to
                            ' compHeatCoil.
                            Dim hc = DirectCast(obj, compHeatCoil)
                            Select Case pd.DisplayName
                                Case tpdxGlobals.RM.GetString("LBL_SizeFraction")
                                    If hc.Duty = tpdxGlobals.RM.GetString("LBL_Sized") AndAlso Not LCUKBR() Then
                                        list.Add(pd)
                                    End If
                                Case tpdxGlobals.RM.GetString("LBL_DeltaT")
                                    If hc.HasSetpoint AndAlso Not LCUKBR() Then list.Add(pd)
                                Case tpdxGlobals.RM.GetString("LBL_Duty")
                                    If Not LCUKBR() Then
                                        list.Add(pd)
                                    End If
                                Case tpdxGlobals.RM.GetString("LBL_Setpoint")
                                    ' Setpoint depends on HasTargetTemp, while Delta T above
                                    ' depends on HasSetpoint.
                                    If hc.HasTargetTemp AndAlso Not LCUKBR() Then
                                        list.Add(pd)
                                    End If
                            End Select
                        End If
                        Exit Select
                    Case Optimiser
                        ' Optimiser rows depend on the parent system's ASHRAE flag and baseline
                        ' type.
                        Dim opt = DirectCast(obj, compOptimiser)
                        Select Case pd.DisplayName
                            Case tpdxGlobals.RM.GetString("LBL_FlowRateUnits")
                                ' Flow Rate Units hides when the optimiser's flow type is Sized or
                                ' LCUKBR() is True.
                                If Not LCUKBR() AndAlso opt.FlowType <> tpdxEnums.FanType.Sized Then
                                    list.Add(pd)
                                End If
                            Case tpdxGlobals.RM.GetString("LBL_MinimumFreshAir")
                                If Not LCUKBR() Then list.Add(pd)
                            Case tpdxGlobals.RM.GetString("LBL_Behaviour") 'not ashrae 1,2,9n10 and all multi edit
                                ' For example, an ASHRAE parent of type sysBaseline2 hides
                                ' Behaviour, an ASHRAE parent of any other type shows it, and a
                                ' non-ASHRAE parent always shows it.
                                If Not opt.ParentObject.IsAshrae _
                                    OrElse (opt.ParentObject.Type <> tpdxEnums.SystemType.sysBaseline1 AndAlso opt.ParentObject.Type <> tpdxEnums.SystemType.sysBaseline2 AndAlso opt.ParentObject.Type <> tpdxEnums.SystemType.sysBaseline9 AndAlso opt.ParentObject.Type <> tpdxEnums.SystemType.sysBaseline10 AndAlso opt.ParentObject.Type <> tpdxEnums.SystemType.sysBaseline9Multi AndAlso opt.ParentObject.Type <> tpdxEnums.SystemType.sysBaseline10Multi) Then
                                    list.Add(pd)
                                End If

                            Case tpdxGlobals.RM.GetString("LBL_HighLimitShutoff") 'high limit shutoff
                                ' This needs an ASHRAE parent outside the six listed baselines,
                                ' which is also enough to show Behaviour. The shutoff rows
                                ' therefore only ever appear together with Behaviour, and only
                                ' while Behaviour is Optimiser.
                                If opt.ParentObject.IsAshrae AndAlso (opt.ParentObject.Type <> tpdxEnums.SystemType.sysBaseline1 AndAlso opt.ParentObject.Type <> tpdxEnums.SystemType.sysBaseline2 AndAlso opt.ParentObject.Type <> tpdxEnums.SystemType.sysBaseline9 AndAlso opt.ParentObject.Type <> tpdxEnums.SystemType.sysBaseline10 AndAlso opt.ParentObject.Type <> tpdxEnums.SystemType.sysBaseline9Multi AndAlso opt.ParentObject.Type <> tpdxEnums.SystemType.sysBaseline10Multi) AndAlso opt.Behaviour = tpdxEnums.MixingBoxType.Optimiser Then
                                    list.Add(pd)
                                End If

                            Case tpdxGlobals.RM.GetString("LBL_HighLimitShutoffType") 'high limit shutoff type
                                If opt.ParentObject.IsAshrae AndAlso (opt.ParentObject.Type <> tpdxEnums.SystemType.sysBaseline1 AndAlso opt.ParentObject.Type <> tpdxEnums.SystemType.sysBaseline2 AndAlso opt.ParentObject.Type <> tpdxEnums.SystemType.sysBaseline9 AndAlso opt.ParentObject.Type <> tpdxEnums.SystemType.sysBaseline10 AndAlso opt.ParentObject.Type <> tpdxEnums.SystemType.sysBaseline9Multi AndAlso opt.ParentObject.Type <> tpdxEnums.SystemType.sysBaseline10Multi) AndAlso opt.Behaviour = tpdxEnums.MixingBoxType.Optimiser Then
                                    list.Add(pd)
                                End If
                        End Select
                    Case PlantExchanger
                        ' Like Damper, a plant exchanger never adds a row, so its collection is
                        ' always empty.
                        If LCUKBR() Then Exit For
                    Case Pump
                        ' Exit For comes before the display-name test, so under LCUKBR() a pump
                        ' shows nothing. Otherwise it shows only Efficiency.
                        If LCUKBR() Then Exit For
                        Select Case pd.DisplayName
                            Case tpdxGlobals.RM.GetString("LBL_Efficiency")
                                list.Add(pd)
                        End Select
                    Case Radiator, DirectElectric
                        ' Radiator and DirectElectric share one branch and are both treated as
                        ' compZoneHeating.
                        Dim zhc = DirectCast(obj, compZoneHeating)
                        Select Case pd.DisplayName
                            Case tpdxGlobals.RM.GetString("LBL_Duty")
                                If Not LCUKBR() Then list.Add(pd)
                            Case tpdxGlobals.RM.GetString("LBL_Type")
                                ' Type is hidden for baselines 9 and 10 and their Multi forms,
                                ' whatever the parent's IsAshrae value.
                                If zhc.ParentObject.Type <> tpdxEnums.SystemType.sysBaseline9 AndAlso zhc.ParentObject.Type <> tpdxEnums.SystemType.sysBaseline10 AndAlso zhc.ParentObject.Type <> tpdxEnums.SystemType.sysBaseline9Multi AndAlso zhc.ParentObject.Type <> tpdxEnums.SystemType.sysBaseline10Multi Then
                                    list.Add(pd)
                                End If
                            Case tpdxGlobals.RM.GetString("LBL_SizeFraction")
                                If zhc.Duty = tpdxGlobals.RM.GetString("LBL_Sized") AndAlso Not LCUKBR() Then
                                    list.Add(pd)
                                End If
                        End Select
                    Case ChilledBeam
                        ' A chilled beam always shows Type, Induction Ratio and Bypass Factor, and
                        ' its size fraction follows the same Sized-label text rule as the coils.
                        Dim chilledb = DirectCast(obj, compChilledBeam)
                        Select Case pd.DisplayName
                            Case tpdxGlobals.RM.GetString("LBL_Type")
                                list.Add(pd)
                            Case tpdxGlobals.RM.GetString("LBL_InductionRatio")
                                list.Add(pd)
                            Case tpdxGlobals.RM.GetString("LBL_SizeFraction")
                                If chilledb.Duty = tpdxGlobals.RM.GetString("LBL_Sized") AndAlso Not LCUKBR() Then
                                    list.Add(pd)
                                End If
                            Case tpdxGlobals.RM.GetString("LBL_Duty")
                                If Not LCUKBR() Then list.Add(pd)
                            Case tpdxGlobals.RM.GetString("LBL_BypassFactor")
                                list.Add(pd)
                        End Select
                    Case Tank
                        Dim ts = DirectCast(obj, compTank)
                        Select Case pd.DisplayName
                            ' Heat Loss Method, Volume and Height are shown for every tank,
                            ' whatever its insulation size type.
                            Case tpdxGlobals.RM.GetString("LBL_HeatLossMethod")
                                list.Add(pd)
                            Case tpdxGlobals.RM.GetString("LBL_DesignHeatLoss")
                                ' Sized insulation shows Design Heat Loss, and Value shows
                                ' conductivity and thickness instead. Any other size type shows
                                ' none of the three.
                                If ts.InsulationSizeType = tpdxEnums.TankInsulationSizeType.Sized Then
                                    list.Add(pd)
                                End If
                            Case tpdxGlobals.RM.GetString("LBL_InsulationConductivity")
                                If ts.InsulationSizeType = tpdxEnums.TankInsulationSizeType.Value Then
                                    list.Add(pd)
                                End If
                            Case tpdxGlobals.RM.GetString("LBL_InsulationThickness")
                                If ts.InsulationSizeType = tpdxEnums.TankInsulationSizeType.Value Then
                                    list.Add(pd)
                                End If
                            Case tpdxGlobals.RM.GetString("LBL_Volume")
                                list.Add(pd)
                            Case tpdxGlobals.RM.GetString("LBL_Height")
                                list.Add(pd)
                        End Select
                    Case ASHP
                        ' Seven rows are unconditional and six more need Sized. An unsized unit
                        ' therefore shows 7 rows and a sized one shows 13.
                        Dim ahp = DirectCast(obj, compAirSourceHeatPump)
                        Select Case pd.DisplayName
                            Case tpdxGlobals.RM.GetString("LBL_Type")
                                list.Add(pd)
                            Case tpdxGlobals.RM.GetString("LBL_HeatingDuty")
                                list.Add(pd)
                            Case tpdxGlobals.RM.GetString("LBL_CoolingDuty")
                                list.Add(pd)
                            Case tpdxGlobals.RM.GetString("LBL_HeatingPower")
                                list.Add(pd)
                            Case tpdxGlobals.RM.GetString("LBL_CoolingPower")
                                list.Add(pd)
                            Case tpdxGlobals.RM.GetString("LBL_FanLoad")
                                list.Add(pd)
                            Case tpdxGlobals.RM.GetString("LBL_StandbyPower")
                                list.Add(pd)
                            Case tpdxGlobals.RM.GetString("LBL_HeatingCoolingDutyRatio")
                                If ahp.Sized Then
                                    list.Add(pd)
                                End If
                            Case tpdxGlobals.RM.GetString("LBL_CoolingEnergyInputRatio")
                                If ahp.Sized Then
                                    list.Add(pd)
                                End If
                            Case tpdxGlobals.RM.GetString("LBL_HeatingEnergyInputRatio")
                                If ahp.Sized Then
                                    list.Add(pd)
                                End If
                            Case tpdxGlobals.RM.GetString("LBL_DutyFanLoadRatio")
                                If ahp.Sized Then
                                    list.Add(pd)
                                End If
                            Case tpdxGlobals.RM.GetString("LBL_CoolingSizeFraction")
                                If ahp.Sized Then
                                    list.Add(pd)
                                End If
                            Case tpdxGlobals.RM.GetString("LBL_HeatingSizeFraction")
                                If ahp.Sized Then
                                    list.Add(pd)
                                End If
                        End Select
                    Case WSHP
                        ' This has the same pattern as the air-source branch but has no Fan Load
                        ' or Duty/Fan Load Ratio rows. That gives 6 rows unsized and 11 when
                        ' Sized.
                        Dim gshp = DirectCast(obj, compWaterSourceHeatPump)
                        Select Case pd.DisplayName
                            Case tpdxGlobals.RM.GetString("LBL_Type")
                                list.Add(pd)
                            Case tpdxGlobals.RM.GetString("LBL_HeatingDuty")
                                list.Add(pd)
                            Case tpdxGlobals.RM.GetString("LBL_CoolingDuty")
                                list.Add(pd)
                            Case tpdxGlobals.RM.GetString("LBL_HeatingPower")
                                list.Add(pd)
                            Case tpdxGlobals.RM.GetString("LBL_CoolingPower")
                                list.Add(pd)
                            Case tpdxGlobals.RM.GetString("LBL_StandbyPower")
                                list.Add(pd)
                            Case tpdxGlobals.RM.GetString("LBL_HeatingCoolingDutyRatio")
                                If gshp.Sized Then
                                    list.Add(pd)
                                End If
                            Case tpdxGlobals.RM.GetString("LBL_CoolingEnergyInputRatio")
                                If gshp.Sized Then
                                    list.Add(pd)
                                End If
                            Case tpdxGlobals.RM.GetString("LBL_HeatingEnergyInputRatio")
                                If gshp.Sized Then
                                    list.Add(pd)
                                End If
                            Case tpdxGlobals.RM.GetString("LBL_CoolingSizeFraction")
                                If gshp.Sized Then
                                    list.Add(pd)
                                End If
                            Case tpdxGlobals.RM.GetString("LBL_HeatingSizeFraction")
                                If gshp.Sized Then
                                    list.Add(pd)
                                End If
                        End Select
                    Case VerticalBorehole
                        ' Vertical boreholes have a fixed list of twelve rows with no conditions.
                        Select Case pd.DisplayName
                            Case tpdxGlobals.RM.GetString("LBL_NumberOfBoreholes")
                                list.Add(pd)
                            Case tpdxGlobals.RM.GetString("LBL_BoreholeLength")
                                list.Add(pd)
                            Case tpdxGlobals.RM.GetString("LBL_BoreholeDiameter")
                                list.Add(pd)
                            Case tpdxGlobals.RM.GetString("LBL_GroundThermalConductivity")
                                list.Add(pd)
                            Case tpdxGlobals.RM.GetString("LBL_GroundHeatCapacity")
                                list.Add(pd)
                            Case tpdxGlobals.RM.GetString("LBL_GroundDensity")
                                list.Add(pd)
                            Case tpdxGlobals.RM.GetString("LBL_GFunctionReferenceRatio")
                                list.Add(pd)
                            Case tpdxGlobals.RM.GetString("LBL_PipeInsideDiameter")
                                list.Add(pd)
                            Case tpdxGlobals.RM.GetString("LBL_PipeOutsideDiameter")
                                list.Add(pd)
                            Case tpdxGlobals.RM.GetString("LBL_PipeThermalConductivity")
                                list.Add(pd)
                            Case tpdxGlobals.RM.GetString("LBL_GroutThermalConductivity")
                                list.Add(pd)
                            Case tpdxGlobals.RM.GetString("LBL_AverageGroundTemperature")
                                list.Add(pd)
                        End Select
                    Case CoolingTower
                        ' For a NotAshrae tower, only Cooling Setpoint, Design External Wet Bulb,
                        ' Design Range, ASHRAE NPO Version and Design Approach remain.
                        Dim npo = DirectCast(obj, compCoolingTower)
                        Select Case pd.DisplayName
                            Case tpdxGlobals.RM.GetString("LBL_AirFlowWaterFlowRatio")
                                If npo.NPOTowerType <> tpdxEnums.NPOVersion.NotAshrae Then
                                    list.Add(pd)
                                End If
                            Case tpdxGlobals.RM.GetString("LBL_CoolingSetpoint")
                                list.Add(pd)
                            Case tpdxGlobals.RM.GetString("LBL_DesignExternalWetBulb")
                                list.Add(pd)
                            Case tpdxGlobals.RM.GetString("LBL_DesignRange")
                                list.Add(pd)
                            Case tpdxGlobals.RM.GetString("LBL_DesignWaterFlowRate")
                                If npo.NPOTowerType <> tpdxEnums.NPOVersion.NotAshrae Then
                                    list.Add(pd)
                                End If
                            Case tpdxGlobals.RM.GetString("LBL_FanModeTwoAirFlowRate")
                                ' AirWaterFlowRatio is compared for exact equality with -2000.0.
                                ' When it is equal, Fan Mode Two Air Flow Rate and Max Air Flow
                                ' Rate show; when it is not, Fan Mode Two Ratio shows instead. A
                                ' non-NotAshrae tower therefore gets exactly one of the two
                                ' groups.
                                If npo.NPOTowerType <> tpdxEnums.NPOVersion.NotAshrae AndAlso npo.AirWaterFlowRatio = -2000.0 Then
                                    list.Add(pd)
                                End If
                            Case tpdxGlobals.RM.GetString("LBL_FanModeTwoRatio")
                                If npo.NPOTowerType <> tpdxEnums.NPOVersion.NotAshrae AndAlso npo.AirWaterFlowRatio <> -2000.0 Then
                                    list.Add(pd)
                                End If
                            Case tpdxGlobals.RM.GetString("LBL_MaxAirFlowRate")
                                If npo.NPOTowerType <> tpdxEnums.NPOVersion.NotAshrae AndAlso npo.AirWaterFlowRatio = -2000.0 Then
                                    list.Add(pd)
                                End If
                            Case tpdxGlobals.RM.GetString("LBL_MinimumApproach")
                                If npo.NPOTowerType <> tpdxEnums.NPOVersion.NotAshrae Then
                                    list.Add(pd)
                                End If
                            Case tpdxGlobals.RM.GetString("LBL_SFP")
                                If npo.NPOTowerType <> tpdxEnums.NPOVersion.NotAshrae Then
                                    list.Add(pd)
                                End If
                            Case tpdxGlobals.RM.GetString("LBL_AshraeNPOVersion")
                                list.Add(pd)
                            Case tpdxGlobals.RM.GetString("LBL_DesignApproach")
                                list.Add(pd)
                        End Select
                    Case Slinky
                        ' Slinky ground loops have a fixed list of eleven rows with no conditions.
                        Select Case pd.DisplayName
                            Case tpdxGlobals.RM.GetString("LBL_GroundThermalConductivity")
                                list.Add(pd)
                            Case tpdxGlobals.RM.GetString("LBL_GroundHeatCapacity")
                                list.Add(pd)
                            Case tpdxGlobals.RM.GetString("LBL_GroundDensity")
                                list.Add(pd)
                            Case tpdxGlobals.RM.GetString("LBL_GroundSolarReflectance")
                                list.Add(pd)
                            Case tpdxGlobals.RM.GetString("LBL_PipeInsideDiameter")
                                list.Add(pd)
                            Case tpdxGlobals.RM.GetString("LBL_PipeOutsideDiameter")
                                list.Add(pd)
                            Case tpdxGlobals.RM.GetString("LBL_PipeThermalConductivity")
                                list.Add(pd)
                            Case tpdxGlobals.RM.GetString("LBL_LoopPitch")
                                list.Add(pd)
                            Case tpdxGlobals.RM.GetString("LBL_LoopWidth")
                                list.Add(pd)
                            Case tpdxGlobals.RM.GetString("LBL_TrenchLength")
                                list.Add(pd)
                            Case tpdxGlobals.RM.GetString("LBL_TrenchDepth")
                                list.Add(pd)
                        End Select
                    Case DryCooler
                        ' MaxFlowRateConv is compared as text with the localized Sized label, just
                        ' as Duty is for the coils.
                        Dim dc = DirectCast(obj, compDryCooler)
                        Select Case pd.DisplayName
                            Case tpdxGlobals.RM.GetString("LBL_Setpoint")
                                list.Add(pd)
                            Case tpdxGlobals.RM.GetString("LBL_MaxAirFlowRate")
                                list.Add(pd)
                            Case tpdxGlobals.RM.GetString("LBL_MaxAirFlowRateSizeFraction")
                                If dc.MaxFlowRateConv = tpdxGlobals.RM.GetString("LBL_Sized") Then
                                    list.Add(pd)
                                End If
                            Case tpdxGlobals.RM.GetString("LBL_Efficiency")
                                list.Add(pd)
                            Case tpdxGlobals.RM.GetString("LBL_SFP")
                                list.Add(pd)
                        End Select
                    Case WSChiller
                        ' A water-source chiller extends the chiller rules with Motor Efficiency.
                        Select Case pd.DisplayName
                            Case tpdxGlobals.RM.GetString("LBL_Duty")
                                If Not LCUKBR() Then list.Add(pd)
                            Case tpdxGlobals.RM.GetString("LBL_ChillerProfile"), tpdxGlobals.RM.GetString("LBL_CSProfile")
                                list.Add(pd)
                            Case tpdxGlobals.RM.GetString("LBL_MotorEfficiency")
                                list.Add(pd)
                        End Select

                End Select
            End With
        Next

        ' The True argument makes the returned collection read-only, and its order follows the
        ' base collection.
        Return New System.ComponentModel.PropertyDescriptorCollection(list.ToArray(), True)
    End Function

End Class

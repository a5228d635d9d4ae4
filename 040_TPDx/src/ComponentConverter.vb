' Acts as a property-grid type converter for compBase components, deciding which of a component's
' properties are shown when it is expanded. GetProperties asks the base ExpandableObjectConverter
' for the full descriptor set. It keeps only the descriptors whose display name matches a resource
' label listed for the component's ComponentType. Some labels are further gated on the component's
' own state and on the global LaunchClient value. Labels come from the resource manager captured
' in the constructor, so display names and resource strings must resolve to the same text in the
' current UI culture.
Imports System
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Linq
Imports System.Resources


''' <summary>
''' Works as an allowlist: a property whose display name is not listed under the component's type is
''' hidden, so a new property on a component class stays invisible in the grid until its label is
''' added to the matching case below.
''' </summary>
Public Class ComponentConverter
    Inherits ExpandableObjectConverter

    ''' <summary>
    ''' Used by every GetProperties call; each Case label below is looked up through it on every
    ''' loop pass, and GetString(name) resolves against the current UI culture.
    ''' </summary>
    Private rm As ResourceManager

    ''' <summary>
    ''' Captures the project's generated resource manager once per converter instance; the converter
    ''' keeps no other state.
    ''' </summary>
    Sub New()
        Me.rm = My.Resources.Resources.ResourceManager
    End Sub

    ''' <summary>
    ''' value must be a compBase, and for several types the specific subclass named in the casts
    ''' below, or the CType calls throw InvalidCastException. The result is always a subset of what
    ''' the base returns, never adding descriptors.
    ''' </summary>
    Public Overrides Function GetProperties(context As ITypeDescriptorContext, value As Object, attributes() As Attribute) As PropertyDescriptorCollection

        Dim key As String
        Dim myComp As compBase = CType(value, compBase)
        ' Base returns the component's properties filtered by the supplied attributes; everything
        ' below only removes from this set.
        Dim pdc As PropertyDescriptorCollection = MyBase.GetProperties(context, value, attributes)
        ' Capacity equals the full count because the kept subset can never be larger.
        Dim arrayList As New List(Of PropertyDescriptor)(pdc.Count)

        ' ComponentType does not change between passes, so every pass takes the same outer branch
        ' and only the inner key match differs.
        For Each propertyDescriptor As PropertyDescriptor In pdc
            ' Matching uses DisplayName, not Name, so a property survives only if its display name
            ' is exactly the resource label text.
            key = propertyDescriptor.DisplayName

            ' Component types without a Case here add nothing on any pass, so their grid shows no
            ' properties.
            Select Case myComp.ComponentType

                Case tpdxEnums.ComponentType.AbsChiller

                    Select Case key
                        ' Duty is hidden whenever LaunchClient is UKBRStudio; the same gate
                        ' applies to each Duty label below.
                        Case rm.GetString("LBL_Duty")
                            If LaunchClient <> tpdxEnums.LaunchClientType.UKBRStudio Then
                                arrayList.Add(propertyDescriptor)
                            End If
                        ' Efficiency profile and size fraction show regardless of the launch
                        ' client.
                        Case rm.GetString("LBL_EfficiencyProfile")
                            arrayList.Add(propertyDescriptor)
                        Case rm.GetString("LBL_SizeFraction")
                            arrayList.Add(propertyDescriptor)
                    End Select

                ' Shows only the boiler profile and, outside UKBRStudio, the duty; the empty Case
                ' Else drops every other label.
                Case tpdxEnums.ComponentType.Boiler

                    Select Case key
                        Case rm.GetString("LBL_BoilerProfile")
                            arrayList.Add(propertyDescriptor)
                        Case rm.GetString("LBL_Duty")
                            If LaunchClient <> tpdxEnums.LaunchClientType.UKBRStudio Then
                                arrayList.Add(propertyDescriptor)
                            End If

                        Case Else
                    End Select

                Case tpdxEnums.ComponentType.Chiller

                    Select Case key
                        Case rm.GetString("LBL_Duty")
                            If LaunchClient <> tpdxEnums.LaunchClientType.UKBRStudio Then
                                arrayList.Add(propertyDescriptor)
                            End If

                        Case rm.GetString("LBL_ChillerProfile")
                            arrayList.Add(propertyDescriptor)

                    End Select

                ' CHP components show duty (gated as above), efficiency profile, heat-to-power
                ' ratio, sizing basis and size fraction.
                Case tpdxEnums.ComponentType.CHP

                    Select Case key
                        Case rm.GetString("LBL_Duty")
                            If LaunchClient <> tpdxEnums.LaunchClientType.UKBRStudio Then
                                arrayList.Add(propertyDescriptor)
                            End If
                        Case rm.GetString("LBL_EfficiencyProfile")
                            arrayList.Add(propertyDescriptor)
                        Case rm.GetString("LBL_HeatPowerRatio")
                            arrayList.Add(propertyDescriptor)
                        Case rm.GetString("LBL_SizeCHPBasedUpon")
                            arrayList.Add(propertyDescriptor)
                        Case rm.GetString("LBL_SizeFraction")
                            arrayList.Add(propertyDescriptor)

                        Case Else

                    End Select
                Case tpdxEnums.ComponentType.CoolCoil

                    ' Cast is needed to read Duty, HasSetpoint and HasDehumDewpoint, so the
                    ' component must be a compCoolCoil.
                    Dim coolCoil As compCoolCoil = CType(myComp, compCoolCoil)
                    Select Case key

                        Case rm.GetString("LBL_SizeFraction")
                            ' Size fraction appears only while Duty holds exactly the localized
                            ' Sized label text and the client is not UKBRStudio; any other Duty
                            ' text hides it. And evaluates both sides.
                            If (coolCoil.Duty = rm.GetString("LBL_Sized") And LaunchClient <> tpdxEnums.LaunchClientType.UKBRStudio) Then
                                arrayList.Add(propertyDescriptor)
                            End If
                        ' DeltaT needs HasSetpoint and the dew point needs HasDehumDewpoint, both
                        ' also hidden under UKBRStudio, while BypassFactor always shows.
                        Case rm.GetString("LBL_DeltaT")
                            If (coolCoil.HasSetpoint And LaunchClient <> tpdxEnums.LaunchClientType.UKBRStudio) Then
                                arrayList.Add(propertyDescriptor)
                            End If
                        Case rm.GetString("LBL_Duty")
                            If LaunchClient <> tpdxEnums.LaunchClientType.UKBRStudio Then
                                arrayList.Add(propertyDescriptor)
                            End If
                        Case rm.GetString("LBL_BypassFactor")
                            arrayList.Add(propertyDescriptor)
                        Case rm.GetString("LBL_DehumDewpoint")
                            If (coolCoil.HasDehumDewpoint And LaunchClient <> tpdxEnums.LaunchClientType.UKBRStudio) Then
                                arrayList.Add(propertyDescriptor)
                            End If
                    End Select
                ' Dampers add no descriptors in either branch: under UKBRStudio the GoTo leaves
                ' the loop on the first pass with the list still empty, and otherwise no key is
                ' tested.
                Case tpdxEnums.ComponentType.Damper
                    If (LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio) Then
                        GoTo TheEnd
                    End If
                ' Sensible efficiency always shows and latent efficiency shows outside UKBRStudio.
                ' Setpoint needs IsSetpoint and a non-UKBRStudio client, because Not applies to
                ' the comparison before And combines it with IsSetpoint.
                Case tpdxEnums.ComponentType.Exchanger
                    Dim exchanger As compExchanger = CType(myComp, compExchanger)
                    Select Case key
                        Case rm.GetString("LBL_SensibleEfficiency")
                            arrayList.Add(propertyDescriptor)
                        Case rm.GetString("LBL_Setpoint")
                            If Not LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio And exchanger.IsSetpoint Then
                                arrayList.Add(propertyDescriptor)
                            End If
                        Case rm.GetString("LBL_LatentEfficiency")
                            If LaunchClient <> tpdxEnums.LaunchClientType.UKBRStudio Then
                                arrayList.Add(propertyDescriptor)
                            End If
                        Case Else

                    End Select
                Case tpdxEnums.ComponentType.Fan

                    ' Casts value rather than myComp; both refer to the same object.
                    Dim fan As compFan = CType(value, compFan)
                    Dim fanType As tpdxEnums.FanType = fan.FanType
                    Select Case key
                        Case rm.GetString("LBL_FlowRateUnits")
                            ' Flow-rate units are suppressed by any of three conditions: a fan
                            ' named with the extract-fan label whose parent is not a
                            ' sysExtractOnlyMember, ShowFlow false under UKBRStudio, or an ASHRAE
                            ' parent. OrElse stops at the first true clause, so IsAshrae is read
                            ' only when the first two are false. Exit Select leaves only this
                            ' inner Select, and the loop moves on.
                            If (fan.Name = rm.GetString("LBL_ExtractFan") AndAlso Not TypeOf fan.ParentObject Is sysExtractOnlyMember) OrElse
                                     (Not fan.ShowFlow And LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio) OrElse
                                     fan.ParentObject.IsAshrae Then
                                Exit Select
                            End If

                            ' Units show only for LitrePerSec, LitrePerSecPerMetreSq and
                            ' AirChangesPerHour; the empty LitrePerSecForced and Sized cases, like
                            ' any other fan type, add nothing.
                            Select Case fanType
                                Case tpdxEnums.FanType.LitrePerSecForced
                                Case tpdxEnums.FanType.Sized
                                Case tpdxEnums.FanType.LitrePerSec, tpdxEnums.FanType.LitrePerSecPerMetreSq, tpdxEnums.FanType.AirChangesPerHour
                                    arrayList.Add(propertyDescriptor)
                            End Select
                        Case rm.GetString("LBL_DesignFlowRate")
                            ' This condition is the exact negation of the three suppressing
                            ' clauses in the flow-units check, so both labels pass the same gate,
                            ' but design flow rate ignores the fan type. Example: a fan not named
                            ' with the extract-fan label, ShowFlow true, a non-UKBRStudio client
                            ' and a non-ASHRAE parent shows design flow rate even when Sized,
                            ' while its units stay hidden.
                            If ((fan.Name <> rm.GetString("LBL_ExtractFan") OrElse TypeOf fan.ParentObject Is sysExtractOnlyMember) AndAlso
                                Not (Not fan.ShowFlow And LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio) AndAlso
                                Not fan.ParentObject.IsAshrae) Then
                                arrayList.Add(propertyDescriptor)
                            End If
                        ' SFP always shows; heat gain factor shows outside UKBRStudio.
                        Case rm.GetString("LBL_SFP")
                            arrayList.Add(propertyDescriptor)
                        Case rm.GetString("LBL_HeatGainFactor")
                            If LaunchClient <> tpdxEnums.LaunchClientType.UKBRStudio Then
                                arrayList.Add(propertyDescriptor)
                            End If
                        Case rm.GetString("LBL_DeltaT")
                            ' And and AndAlso share precedence and group left to right, so every
                            ' clause must hold: Sized type, a non-UKBRStudio client, ShowFlow true
                            ' or IsStaticSizing false, and DeltaT as TerminalFanSizeType. E.g. a
                            ' Sized fan with ShowFlow false and IsStaticSizing true stays hidden
                            ' even with DeltaT sizing.
                            If fanType = tpdxEnums.FanType.Sized And
                                Not LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio AndAlso
                                (fan.ShowFlow Or
                                Not fan.IsStaticSizing) AndAlso
                                fan.TerminalFanSizeType = tpdxEnums.FanSizeMethod.DeltaT Then

                                arrayList.Add(propertyDescriptor)
                            End If
                        ' Size method and size fraction share one gate: Sized type, IsStaticSizing
                        ' false and a non-UKBRStudio client.
                        Case rm.GetString("LBL_SizeMethod")
                            If fanType = tpdxEnums.FanType.Sized And
                                Not fan.IsStaticSizing And
                                Not LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio Then
                                arrayList.Add(propertyDescriptor)
                            End If
                        Case rm.GetString("LBL_SizeFraction")
                            If fanType = tpdxEnums.FanType.Sized And
                                Not fan.IsStaticSizing And
                                Not LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio Then
                                arrayList.Add(propertyDescriptor)
                            End If
                        Case Else

                    End Select
                Case tpdxEnums.ComponentType.HeatCoil
                    ' Exact runtime type comparison rather than TypeOf: only objects whose type is
                    ' precisely compPreHeat take this branch, and every other HeatCoil component
                    ' is cast to compHeatCoil.
                    If (myComp.[GetType]() Is GetType(compPreHeat)) Then
                        Dim preHeat As compPreHeat = CType(myComp, compPreHeat)
                        ' Under UKBRStudio a pre-heat coil shows nothing. Otherwise Enabled always
                        ' shows, and Setpoint and Duty show only while Enabled is true, so
                        ' toggling Enabled changes the list returned by the next GetProperties
                        ' call.
                        If Not LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio Then

                            Select Case key
                                Case rm.GetString("LBL_Enabled")
                                    arrayList.Add(propertyDescriptor)
                                Case rm.GetString("LBL_Setpoint")
                                    If preHeat.Enabled Then
                                        arrayList.Add(propertyDescriptor)
                                    End If
                                Case rm.GetString("LBL_Duty")
                                    If preHeat.Enabled Then
                                        arrayList.Add(propertyDescriptor)
                                    End If
                                Case Else
                            End Select
                        End If
                    Else
                        Dim heatCoil As compHeatCoil = CType(myComp, compHeatCoil)
                        Select Case key

                            ' Same pattern as the cooling coil: size fraction needs Duty equal to
                            ' the Sized label, DeltaT needs HasSetpoint and Setpoint needs
                            ' HasTargetTemp, each also hidden under UKBRStudio.
                            Case rm.GetString("LBL_SizeFraction")
                                If (heatCoil.Duty = rm.GetString("LBL_Sized") And LaunchClient <> tpdxEnums.LaunchClientType.UKBRStudio) Then
                                    arrayList.Add(propertyDescriptor)
                                End If

                            Case rm.GetString("LBL_DeltaT")
                                If (heatCoil.HasSetpoint And LaunchClient <> tpdxEnums.LaunchClientType.UKBRStudio) Then
                                    arrayList.Add(propertyDescriptor)
                                End If
                            Case rm.GetString("LBL_Duty")
                                If LaunchClient <> tpdxEnums.LaunchClientType.UKBRStudio Then
                                    arrayList.Add(propertyDescriptor)
                                End If
                            Case rm.GetString("LBL_Setpoint")
                                If (heatCoil.HasTargetTemp And LaunchClient <> tpdxEnums.LaunchClientType.UKBRStudio) Then
                                    arrayList.Add(propertyDescriptor)
                                End If
                            Case Else
                        End Select
                    End If
                Case tpdxEnums.ComponentType.Optimiser

                    Dim optimiser As compOptimiser = CType(myComp, compOptimiser)
                    Select Case key

                        ' Flow-rate units appear only outside UKBRStudio and when FlowType is
                        ' anything other than Sized.
                        Case rm.GetString("LBL_FlowRateUnits")
                            If LaunchClient <> tpdxEnums.LaunchClientType.UKBRStudio Then
                                If optimiser.FlowType <> tpdxEnums.FanType.Sized Then
                                    arrayList.Add(propertyDescriptor)
                                End If

                            End If
                        Case rm.GetString("LBL_MinimumFreshAir")
                            If LaunchClient <> tpdxEnums.LaunchClientType.UKBRStudio Then
                                arrayList.Add(propertyDescriptor)
                            End If
                        ' Behaviour always shows; minimum fresh air shows outside UKBRStudio.
                        Case rm.GetString("LBL_Behaviour")
                            arrayList.Add(propertyDescriptor)
                        Case rm.GetString("LBL_HighLimitShutoff")
                            ' High-limit shutoff needs a parent that reports IsAshrae; a missing
                            ' parent hides it rather than being dereferenced, and the launch
                            ' client plays no part.
                            If (Not optimiser.ParentObject Is Nothing) Then
                                If optimiser.ParentObject.IsAshrae Then
                                    arrayList.Add(propertyDescriptor)
                                End If
                            End If
                        Case Else

                    End Select
                ' Like dampers, plant exchangers never gain a descriptor: under UKBRStudio the
                ' GoTo exits with an empty list, and otherwise no key is tested.
                Case tpdxEnums.ComponentType.PlantExchanger

                    If (LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio) Then
                        GoTo TheEnd
                    End If

                Case tpdxEnums.ComponentType.Pump

                    ' Pumps show only Efficiency, and nothing at all under UKBRStudio, where the
                    ' GoTo leaves the loop on its first pass.
                    If (LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio) Then
                        GoTo TheEnd
                    End If

                    Select Case key

                        Case rm.GetString("LBL_Efficiency")
                            arrayList.Add(propertyDescriptor)
                        Case Else

                    End Select
                ' Radiator and DirectElectric components share one branch and are both cast to
                ' compZoneHeating. Type always shows, duty is gated on the client, and size
                ' fraction needs the Sized duty label.
                Case tpdxEnums.ComponentType.Radiator, tpdxEnums.ComponentType.DirectElectric
                    Dim radiator As compZoneHeating = CType(myComp, compZoneHeating)

                    Select Case key
                        Case rm.GetString("LBL_Duty")
                            If LaunchClient <> tpdxEnums.LaunchClientType.UKBRStudio Then
                                arrayList.Add(propertyDescriptor)
                            End If
                        Case rm.GetString("LBL_Type")
                            arrayList.Add(propertyDescriptor)
                        Case rm.GetString("LBL_SizeFraction")
                            If (radiator.Duty = rm.GetString("LBL_Sized") And LaunchClient <> tpdxEnums.LaunchClientType.UKBRStudio) Then
                                arrayList.Add(propertyDescriptor)
                            End If
                        Case Else
                    End Select
                Case tpdxEnums.ComponentType.ChilledBeam

                    ' Type, induction ratio and bypass factor always show; size fraction and duty
                    ' follow the same rules as the coils.
                    Dim cool As compChilledBeam = CType(myComp, compChilledBeam)
                    Select Case key
                        Case rm.GetString("LBL_Type")
                            arrayList.Add(propertyDescriptor)

                        Case rm.GetString("LBL_InductionRatio")
                            arrayList.Add(propertyDescriptor)
                        Case rm.GetString("LBL_SizeFraction")
                            If (cool.Duty = rm.GetString("LBL_Sized") And LaunchClient <> tpdxEnums.LaunchClientType.UKBRStudio) Then
                                arrayList.Add(propertyDescriptor)
                            End If

                        Case rm.GetString("LBL_Duty")
                            If LaunchClient <> tpdxEnums.LaunchClientType.UKBRStudio Then
                                arrayList.Add(propertyDescriptor)
                            End If

                        Case rm.GetString("LBL_BypassFactor")
                            arrayList.Add(propertyDescriptor)
                        Case Else
                    End Select
                ' Tanks show their four insulation, volume and height labels with no client or
                ' state gating.
                Case tpdxEnums.ComponentType.Tank

                    Select Case key

                        Case rm.GetString("LBL_InsulationConductivity")
                            arrayList.Add(propertyDescriptor)
                        Case rm.GetString("LBL_InsulationThickness")
                            arrayList.Add(propertyDescriptor)
                        Case rm.GetString("LBL_Volume")
                            arrayList.Add(propertyDescriptor)
                        Case rm.GetString("LBL_Height")
                            arrayList.Add(propertyDescriptor)
                        Case Else

                    End Select

                Case tpdxEnums.ComponentType.ASHP

                    ' ASHP components always show type, both duties, both powers, fan load and
                    ' standby power. The four ratios and two size fractions appear only while
                    ' Sized is true, so with Sized false at most seven properties are listed, and
                    ' with it true at most thirteen.
                    Dim ashp As compAirSourceHeatPump = CType(myComp, compAirSourceHeatPump)
                    Select Case key

                        Case rm.GetString("LBL_Type")
                            arrayList.Add(propertyDescriptor)
                        Case rm.GetString("LBL_HeatingDuty")
                            arrayList.Add(propertyDescriptor)

                        Case rm.GetString("LBL_CoolingDuty")
                            arrayList.Add(propertyDescriptor)
                        Case rm.GetString("LBL_HeatingPower")
                            arrayList.Add(propertyDescriptor)

                        Case rm.GetString("LBL_CoolingPower")
                            arrayList.Add(propertyDescriptor)
                        Case rm.GetString("LBL_FanLoad")
                            arrayList.Add(propertyDescriptor)

                        Case rm.GetString("LBL_StandbyPower")
                            arrayList.Add(propertyDescriptor)
                        Case rm.GetString("LBL_HeatingCoolingDutyRatio")
                            If ashp.Sized Then
                                arrayList.Add(propertyDescriptor)
                            End If

                        Case rm.GetString("LBL_CoolingEnergyInputRatio")
                            If ashp.Sized Then
                                arrayList.Add(propertyDescriptor)
                            End If

                        Case rm.GetString("LBL_HeatingEnergyInputRatio")
                            If ashp.Sized Then
                                arrayList.Add(propertyDescriptor)
                            End If

                        Case rm.GetString("LBL_DutyFanLoadRatio")
                            If ashp.Sized Then
                                arrayList.Add(propertyDescriptor)
                            End If

                        Case rm.GetString("LBL_CoolingSizeFraction")
                            If ashp.Sized Then
                                arrayList.Add(propertyDescriptor)
                            End If

                        Case rm.GetString("LBL_HeatingSizeFraction")
                            If ashp.Sized Then
                                arrayList.Add(propertyDescriptor)
                            End If


                        Case Else

                    End Select

                Case tpdxEnums.ComponentType.WSHP
                    ' WSHP components follow the ASHP rules without the fan-load labels: six
                    ' always-shown entries, plus three ratios and two size fractions gated on
                    ' Sized.
                    Dim wshp As compWaterSourceHeatPump = CType(myComp, compWaterSourceHeatPump)

                    Select Case key

                        Case rm.GetString("LBL_Type")
                            arrayList.Add(propertyDescriptor)
                        Case rm.GetString("LBL_HeatingDuty")
                            arrayList.Add(propertyDescriptor)

                        Case rm.GetString("LBL_CoolingDuty")
                            arrayList.Add(propertyDescriptor)
                        Case rm.GetString("LBL_HeatingPower")
                            arrayList.Add(propertyDescriptor)

                        Case rm.GetString("LBL_CoolingPower")
                            arrayList.Add(propertyDescriptor)
                        Case rm.GetString("LBL_StandbyPower")
                            arrayList.Add(propertyDescriptor)

                        Case rm.GetString("LBL_HeatingCoolingDutyRatio")
                            If wshp.Sized Then
                                arrayList.Add(propertyDescriptor)
                            End If

                        Case rm.GetString("LBL_CoolingEnergyInputRatio")
                            If wshp.Sized Then
                                arrayList.Add(propertyDescriptor)
                            End If

                        Case rm.GetString("LBL_HeatingEnergyInputRatio")
                            If wshp.Sized Then
                                arrayList.Add(propertyDescriptor)
                            End If
                        Case rm.GetString("LBL_CoolingSizeFraction")
                            If wshp.Sized Then
                                arrayList.Add(propertyDescriptor)
                            End If

                        Case rm.GetString("LBL_HeatingSizeFraction")
                            If wshp.Sized Then
                                arrayList.Add(propertyDescriptor)
                            End If

                        Case Else

                    End Select

                Case tpdxEnums.ComponentType.VerticalBorehole

                    ' Vertical boreholes list twelve ground, pipe and grout labels, all shown
                    ' unconditionally.
                    Select Case key
                        Case rm.GetString("LBL_NumberOfBoreholes")
                            arrayList.Add(propertyDescriptor)

                        Case rm.GetString("LBL_BoreholeLength")
                            arrayList.Add(propertyDescriptor)
                        Case rm.GetString("LBL_BoreholeDiameter")
                            arrayList.Add(propertyDescriptor)
                        Case rm.GetString("LBL_GroundThermalConductivity")
                            arrayList.Add(propertyDescriptor)

                        Case rm.GetString("LBL_GroundHeatCapacity")
                            arrayList.Add(propertyDescriptor)

                        Case rm.GetString("LBL_GroundDensity")
                            arrayList.Add(propertyDescriptor)

                        Case rm.GetString("LBL_GFunctionReferenceRatio")
                            arrayList.Add(propertyDescriptor)

                        Case rm.GetString("LBL_PipeInsideDiameter")
                            arrayList.Add(propertyDescriptor)

                        Case rm.GetString("LBL_PipeOutsideDiameter")
                            arrayList.Add(propertyDescriptor)

                        Case rm.GetString("LBL_PipeThermalConductivity")
                            arrayList.Add(propertyDescriptor)

                        Case rm.GetString("LBL_GroutThermalConductivity")
                            arrayList.Add(propertyDescriptor)
                        Case rm.GetString("LBL_AverageGroundTemperature")
                            arrayList.Add(propertyDescriptor)

                        Case Else

                    End Select
                Case tpdxEnums.ComponentType.CoolingTower

                    ' Casts value directly; the object must be a compCoolingTower.
                    Dim coolingTower As compCoolingTower = CType(value, compCoolingTower)

                    Select Case key
                        Case rm.GetString("LBL_AirFlowWaterFlowRatio")
                            arrayList.Add(propertyDescriptor)

                        Case rm.GetString("LBL_CoolingSetpoint")
                            arrayList.Add(propertyDescriptor)

                        Case rm.GetString("LBL_DesignExternalWetBulb")
                            arrayList.Add(propertyDescriptor)

                        Case rm.GetString("LBL_DesignRange")
                            arrayList.Add(propertyDescriptor)

                        Case rm.GetString("LBL_DesignWaterFlowRate")
                            arrayList.Add(propertyDescriptor)

                        Case rm.GetString("LBL_DesignWaterTempIntoTower")
                            arrayList.Add(propertyDescriptor)

                        Case rm.GetString("LBL_FanModeTwoAirFlowRate")
                            ' AirWaterFlowRatio selects between two mutually exclusive sets by
                            ' exact equality with -2000: equal shows the fan-mode-two air flow
                            ' rate and the maximum air flow rate, any other value shows the
                            ' fan-mode-two ratio instead.
                            If coolingTower.AirWaterFlowRatio = -2000 Then
                                arrayList.Add(propertyDescriptor)
                            End If

                        Case rm.GetString("LBL_FanModeTwoRatio")
                            If coolingTower.AirWaterFlowRatio <> -2000 Then
                                arrayList.Add(propertyDescriptor)
                            End If

                        Case rm.GetString("LBL_MaxAirFlowRate")
                            If coolingTower.AirWaterFlowRatio = -2000 Then
                                arrayList.Add(propertyDescriptor)
                            End If

                        Case rm.GetString("LBL_MinimumApproach")
                            arrayList.Add(propertyDescriptor)
                        Case rm.GetString("LBL_SFP")
                            arrayList.Add(propertyDescriptor)
                        Case Else

                    End Select
                Case tpdxEnums.ComponentType.Slinky
                    ' Slinky components show eleven ground, pipe, loop and trench labels,
                    ' unconditionally.
                    Select Case key
                        Case rm.GetString("LBL_GroundThermalConductivity")
                            arrayList.Add(propertyDescriptor)
                        Case rm.GetString("LBL_GroundHeatCapacity")
                            arrayList.Add(propertyDescriptor)

                        Case rm.GetString("LBL_GroundDensity")
                            arrayList.Add(propertyDescriptor)

                        Case rm.GetString("LBL_GroundSolarReflectance")
                            arrayList.Add(propertyDescriptor)

                        Case rm.GetString("LBL_PipeInsideDiameter")
                            arrayList.Add(propertyDescriptor)

                        Case rm.GetString("LBL_PipeOutsideDiameter")
                            arrayList.Add(propertyDescriptor)

                        Case rm.GetString("LBL_PipeThermalConductivity")
                            arrayList.Add(propertyDescriptor)

                        Case rm.GetString("LBL_LoopPitch")
                            arrayList.Add(propertyDescriptor)

                        Case rm.GetString("LBL_LoopWidth")
                            arrayList.Add(propertyDescriptor)

                        Case rm.GetString("LBL_TrenchLength")
                            arrayList.Add(propertyDescriptor)

                        Case rm.GetString("LBL_TrenchDepth")
                            arrayList.Add(propertyDescriptor)

                    End Select
                Case tpdxEnums.ComponentType.DryCooler
                    Dim drycooler As compDryCooler = CType(myComp, compDryCooler)
                    Select Case key
                        Case rm.GetString("LBL_Setpoint")
                            arrayList.Add(propertyDescriptor)

                        Case rm.GetString("LBL_MaxAirFlowRate")
                            arrayList.Add(propertyDescriptor)

                        Case rm.GetString("LBL_MaxAirFlowRateSizeFraction")
                            ' Size fraction for the maximum air flow appears only while
                            ' MaxFlowRateConv equals the localized Sized label; setpoint, maximum
                            ' air flow rate, efficiency and SFP always show.
                            If drycooler.MaxFlowRateConv = rm.GetString("LBL_Sized") Then
                                arrayList.Add(propertyDescriptor)
                            End If

                        Case rm.GetString("LBL_Efficiency")
                            arrayList.Add(propertyDescriptor)

                        Case rm.GetString("LBL_SFP")
                            arrayList.Add(propertyDescriptor)

                    End Select
                ' Mirrors the Chiller case with motor efficiency added; duty is again hidden under
                ' UKBRStudio.
                Case tpdxEnums.ComponentType.WSChiller
                    Select Case key

                        Case rm.GetString("LBL_Duty")
                            If LaunchClient <> tpdxEnums.LaunchClientType.UKBRStudio Then
                                arrayList.Add(propertyDescriptor)
                            End If

                        Case rm.GetString("LBL_ChillerProfile")
                            arrayList.Add(propertyDescriptor)
                        Case rm.GetString("LBL_MotorEfficiency")
                            arrayList.Add(propertyDescriptor)

                        Case Else

                    End Select

            End Select
        Next
' Reached either after the loop or by a GoTo from the Damper, PlantExchanger or Pump branches, in
' which case the remaining descriptors are never examined.
TheEnd:
        Dim filteredPropertyDescriptors As PropertyDescriptor() = arrayList.ToArray
        ' True marks the collection read-only; order follows the base collection because
        ' descriptors were appended in iteration order.
        Return New PropertyDescriptorCollection(filteredPropertyDescriptors, True)

    End Function

End Class

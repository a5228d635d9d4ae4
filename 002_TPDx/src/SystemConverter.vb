' Hides or shows entries in a property grid for HVAC system objects, depending on which kind of
' system is being edited and on the settings held in its linked BRUKL_System. GetProperties first
' sets a group of show flags, but only when tpdxMisc.LCUKBR() is true. It then takes the base
' expandable converter's full property list and keeps only the descriptors whose display names
' pass the flags or appear in fixed label lists. The result is a new, read-only collection, so the
' grid never sees the dropped properties.
Imports System.ComponentModel
''' <summary>
''' Used as a TypeConverter, so the property grid asks it which child properties to list when a
''' system node is expanded.
''' </summary>
Public Class SystemConverter
    Inherits ExpandableObjectConverter
    ''' <summary>
    ''' Returns a filtered copy of the base descriptors; any descriptor whose display name matches
    ''' no case below is left out.
    ''' </summary>
    Public Overloads Overrides Function GetProperties(ByVal context As ITypeDescriptorContext, ByVal value As Object, ByVal attributes As Attribute()) As PropertyDescriptorCollection
        ' Exact runtime type of the edited object; the Is comparisons below match only these exact
        ' types, so a subclass of a listed type falls through every case.
        Dim t As Type = value.GetType()
        'Delare and set all those options...
        Dim showComfortMembers As Boolean = False
        Dim showPumpConfiguration As Boolean = False
        Dim showZoneHeatControl As Boolean = False
        Dim showAirFlowRegulation As Boolean = False
        Dim showFreeCooling As Boolean = False
        Dim showWaterFlowRegulation As Boolean = False
        Dim showWaterSideHeatRecovery As Boolean = False
        Dim showAirSideHeatRecovery As Boolean = False
        Dim showDXSystem As Boolean = False
        Dim showPrimHeatTempControl As Boolean = False
        Dim showAirHandlingData As Boolean = False
        Dim showPrimaryMasterHeatingTemp As Boolean = False
        Dim showHSIntegration As Boolean = False
        Dim ShowOutOfRangeMonitoring As Boolean = False
        Dim showFancoilHeatingOnlyMember As Boolean = False
        ' Linked regulations object, read only in the LCUKBR() branch to adjust two flags.
        Dim tmpSys As BRUKL_System
        ' Out-of-range monitoring is shown for every system type in this branch, including types
        ' that match no case below.
        If tpdxMisc.LCUKBR() Then
            ShowOutOfRangeMonitoring = True
            ' Select Case True runs only the first case whose test is True; a type listed in no
            ' case keeps all the type flags at False.
            Select Case True
                Case t Is GetType(sysOccupiedUnheatedMember)
                    showComfortMembers = True
                    showPumpConfiguration = False
                    showZoneHeatControl = False
                    showAirFlowRegulation = False
                    showFreeCooling = False
                    showWaterFlowRegulation = False
                    showWaterSideHeatRecovery = False
                    showAirSideHeatRecovery = False
                    showDXSystem = False
                    showPrimaryMasterHeatingTemp = False
                    showHSIntegration = True
                ' Natural ventilation shows most items but no free cooling, DX or primary master
                ' heating entries.
                Case t Is GetType(sysNatVentMember)
                    showWaterSideHeatRecovery = True
                    showAirSideHeatRecovery = True
                    showComfortMembers = True
                    showPumpConfiguration = True
                    showZoneHeatControl = True
                    showAirFlowRegulation = True
                    showFreeCooling = False
                    showWaterFlowRegulation = True
                    showDXSystem = False
                    showPrimaryMasterHeatingTemp = False
                    showHSIntegration = True
                Case t Is GetType(sysExtractOnlyMember)
                    showWaterSideHeatRecovery = True
                    showAirSideHeatRecovery = True
                    showComfortMembers = True
                    showPumpConfiguration = True
                    showZoneHeatControl = False
                    showAirFlowRegulation = False
                    showFreeCooling = False
                    showWaterFlowRegulation = True
                    showDXSystem = True
                    showPrimaryMasterHeatingTemp = False
                    showHSIntegration = True
                ' Example: sysFancoilHeatingOnlyMember lands here, so everything except free
                ' cooling is shown; the next switch then turns both zone SFP entries on for it.
                Case t Is GetType(sysMechVentMember),
                     t Is GetType(sysMechVentRecircMember),
                     t Is GetType(sysFancoilHeatingOnlyMember)
                    showComfortMembers = True
                    showPumpConfiguration = True
                    showZoneHeatControl = True
                    showAirFlowRegulation = True
                    showFreeCooling = False
                    showWaterFlowRegulation = True
                    showWaterSideHeatRecovery = True
                    showAirSideHeatRecovery = True
                    showDXSystem = True
                    showPrimaryMasterHeatingTemp = True
                    showHSIntegration = True
                Case t Is GetType(sysFancoilMember),
                     t Is GetType(sysCAVReheatMember),
                     t Is GetType(sysCAVRooftopMember),
                     t Is GetType(sysCAVTerminalMember),
                     t Is GetType(sysVAVMember),
                     t Is GetType(sysFATVAVMember),
                     t Is GetType(sysMixedModeMember),
                     t Is GetType(sysChilledCeilingChilledBeamMember),
                     t Is GetType(sysDisplacementVentMember)
                    showComfortMembers = True
                    showPumpConfiguration = True
                    showZoneHeatControl = True
                    showAirFlowRegulation = True
                    showFreeCooling = True
                    showWaterFlowRegulation = True
                    showWaterSideHeatRecovery = True
                    showAirSideHeatRecovery = True
                    showDXSystem = True
                    showPrimaryMasterHeatingTemp = True
                    showHSIntegration = True
                ' VRF types differ from the full set above only by hiding the pump configuration.
                Case t Is GetType(sysVRFMember),
                     t Is GetType(sysVRFMechVentMember)
                    showComfortMembers = True
                    showPumpConfiguration = False
                    showZoneHeatControl = True
                    showAirFlowRegulation = True
                    showFreeCooling = True
                    showWaterFlowRegulation = True
                    showWaterSideHeatRecovery = True
                    showAirSideHeatRecovery = True
                    showDXSystem = True
                    showPrimaryMasterHeatingTemp = True
                    showHSIntegration = True
            End Select

            ' A separate classification that sets only the two zone SFP flags; it is independent
            ' of the first switch and runs after it.
            Select Case True
                Case t Is GetType(sysOccupiedUnheatedMember),
                     t Is GetType(sysNatVentMember),
                     t Is GetType(sysVRFMember)
                    showPrimHeatTempControl = False
                    showAirHandlingData = False
                Case t Is GetType(sysFancoilMember),
                     t Is GetType(sysFancoilHeatingOnlyMember),
                     t Is GetType(sysCAVTerminalMember),
                     t Is GetType(sysFATVAVMember),
                     t Is GetType(sysMixedModeMember)
                    showPrimHeatTempControl = True
                    showAirHandlingData = True
                ' Every other type, including ones with no case in the first switch, shows the
                ' supply/extract zone SFP entry but not the terminal one.
                Case Else
                    'General case
                    showPrimHeatTempControl = True
                    showAirHandlingData = False
            End Select

            ' Requires value to be an HVACBase whose RegsObject is a BRUKL_System; otherwise the
            ' cast throws, and if RegsObject is Nothing the next line throws.
            tmpSys = CType(CType(value, HVACBase).RegsObject, BRUKL_System)
            ' Overrides the type-based air flow regulation flag, which was set earlier. Example: a
            ' sysVRFMember whose demand control is None ends with air flow regulation hidden.
            ' Demand control values not listed here keep the flag from the type switch.
            Select Case tmpSys.DemandControlType.Type
                Case DemandControlType.None, DemandControlType.EnhancedNaturalVentilation
                    showAirFlowRegulation = False
                Case DemandControlType.ControlOccupancySensor, DemandControlType.ControlGasSensor
                    showAirFlowRegulation = True
            End Select

            ' Only the Chuwc and Olrhf HVAC types show the integral fan power entry; every other
            ' type hides it.
            Select Case tmpSys.HVACType.Type
                Case hvacType.Chuwc,
                    hvacType.Olrhf
                    showFancoilHeatingOnlyMember = True
                Case Else
                    showFancoilHeatingOnlyMember = False
            End Select
        End If


        ' Full list from the expandable converter, filtered below by display name.
        Dim props As PropertyDescriptorCollection = MyBase.GetProperties(context, value, attributes)
        'Create a custom collection containig only the elements needed
        Dim maskedProps = New List(Of PropertyDescriptor)(props.Count)

        ' Kept descriptors stay in the order the base collection lists them, whatever order the
        ' cases below are written in.
        For Each prop As PropertyDescriptor In props
            ' Each display name is tied to a flag by this table, not by the flag's name; for
            ' example "Demand Control" follows showZoneHeatControl and "Heat Source Type" follows
            ' showAirSideHeatRecovery.
            Select Case prop.DisplayName
                Case "HVAC Type"
                    If showComfortMembers Then
                        maskedProps.Add(prop)
                    End If
                Case "Pump Config"
                    If showPumpConfiguration Then
                        maskedProps.Add(prop)
                    End If
                Case "Demand Control"
                    If showZoneHeatControl Then
                        maskedProps.Add(prop)
                    End If
                Case "Air Flow Regulation"
                    If showAirFlowRegulation Then
                        maskedProps.Add(prop)
                    End If
                Case "DHW Type"
                    If showWaterFlowRegulation Then
                        maskedProps.Add(prop)
                    End If
                Case "Heat Source Type"
                    If showAirSideHeatRecovery Then
                        maskedProps.Add(prop)
                    End If
                Case "HVAC Guide Heating"
                    If showWaterSideHeatRecovery Then
                        maskedProps.Add(prop)
                    End If
                Case "HVAC Guide Cooling"
                    If showFreeCooling Then
                        maskedProps.Add(prop)
                    End If
                Case "HVAC Guide SFP"
                    If showDXSystem Then
                        maskedProps.Add(prop)
                    End If
                Case "HVAC Guide Zone SFP (Supply/Extract)"
                    If showPrimHeatTempControl Then
                        maskedProps.Add(prop)
                    End If
                Case "HVAC Guide Zone SFP (Terminal)"
                    If showAirHandlingData Then
                        maskedProps.Add(prop)
                    End If
                Case "HVAC Guide Heat Recovery"
                    If showPrimaryMasterHeatingTemp Then
                        maskedProps.Add(prop)
                    End If
                Case "Shell or core?"
                    If showHSIntegration Then
                        maskedProps.Add(prop)
                    End If
                Case "Monitoring for out-of-range values"
                    If ShowOutOfRangeMonitoring Then
                        maskedProps.Add(prop)
                    End If
                Case "Integral fan power, in W, per kW of heat output by the heating system"
                    If showFancoilHeatingOnlyMember Then
                        maskedProps.Add(prop)
                    End If
            End Select
            ' Component labels come from RM.GetString and are kept whatever the system type is,
            ' except for the few cases that check LCUKBR().
            Select Case prop.DisplayName
                Case RM.GetString("LBL_CoolingCoil")
                    maskedProps.Add(prop)
                Case RM.GetString("LBL_Exchanger")
                    maskedProps.Add(prop)
                Case RM.GetString("LBL_ExtractFan")
                    maskedProps.Add(prop)
                Case RM.GetString("LBL_HeatingCoil")
                    maskedProps.Add(prop)
                Case RM.GetString("LBL_MixingBox")
                    maskedProps.Add(prop)
                Case RM.GetString("LBL_TerminalCoolingCoil")
                    maskedProps.Add(prop)
                Case RM.GetString("LBL_TerminalHeatingCoil")
                    maskedProps.Add(prop)
                Case RM.GetString("LBL_TerminalFan")
                    maskedProps.Add(prop)
                Case RM.GetString("LBL_Zone")
                    maskedProps.Add(prop)
                Case RM.GetString("LBL_PreHeatCoil")
                    ' Continue For moves on to the next descriptor and skips the final switch, so
                    ' the pre-heat coil is kept only when LCUKBR() is false.
                    If tpdxMisc.LCUKBR() Then Continue For
                    maskedProps.Add(prop)
                Case RM.GetString("LBL_HeatRecovery")
                    maskedProps.Add(prop)
                Case RM.GetString("LBL_Cooling")
                    maskedProps.Add(prop)
                Case RM.GetString("LBL_Heating")
                    maskedProps.Add(prop)
                Case RM.GetString("LBL_DXCooling")
                    maskedProps.Add(prop)
                Case RM.GetString("LBL_DXHeating")
                    maskedProps.Add(prop)
                Case RM.GetString("LBL_DXTerminalFan")
                    ' The DX terminal fan follows the same rule as the pre-heat coil and is kept
                    ' only outside LCUKBR().
                    If tpdxMisc.LCUKBR() Then Continue For
                    maskedProps.Add(prop)
                Case RM.GetString("LBL_FreshAir")
                    maskedProps.Add(prop)
                Case RM.GetString("LBL_Extract")
                    maskedProps.Add(prop)
                Case RM.GetString("LBL_ZoneHeating")
                    maskedProps.Add(prop)
                Case RM.GetString("LBL_ChilledBeam")
                    maskedProps.Add(prop)
                Case RM.GetString("LBL_DXCoolingCoil")
                    maskedProps.Add(prop)
                Case RM.GetString("LBL_DXHeatingCoil")
                    maskedProps.Add(prop)
                Case RM.GetString("LBL_Furnace")
                    maskedProps.Add(prop)
                Case RM.GetString("LBL_SupplyFan")
                    maskedProps.Add(prop)
                ' These three labels match a case but add nothing, so they are always hidden and
                ' are not left to fall through to any other rule.
                Case RM.GetString("LBL_Damper")
                    'No damper for Part L.
                Case RM.GetString("LBL_TerminalFlowRate")
                    'No TFR for Part L.
                Case RM.GetString("LBL_FreshAirFlowRate")
                    'No TFR for Part L.
                Case "Part L: Extract Fan Type"
                    ' The three "Part L:" entries are the reverse of the pre-heat and DX terminal
                    ' fan rule: they are kept only when LCUKBR() is true.
                    If Not tpdxMisc.LCUKBR() Then Continue For
                    maskedProps.Add(prop)
                Case "Part L: Fresh Air is Heated"
                    If Not tpdxMisc.LCUKBR() Then Continue For
                    maskedProps.Add(prop)
                Case "Part L: Extract Fan is Remote"
                    If Not tpdxMisc.LCUKBR() Then Continue For
                    maskedProps.Add(prop)
            End Select
            'Additional properties that go last for each System
            Select Case prop.DisplayName
                ' Description, multiplicity, name and the ECVAV label are kept for every system,
                ' with or without LCUKBR().
                Case RM.GetString("LBL_Description")
                    maskedProps.Add(prop)
                Case RM.GetString("LBL_Multiplicity")
                    maskedProps.Add(prop)
                Case RM.GetString("LBL_Name")
                    maskedProps.Add(prop)
                Case RM.GetString("LBL_ECVAV")
                    maskedProps.Add(prop)
            End Select
        Next
        ' The True argument makes the returned collection read-only, so callers cannot add back
        ' the properties that were filtered out.
        Return New PropertyDescriptorCollection(maskedProps.ToArray(), True)
    End Function
End Class

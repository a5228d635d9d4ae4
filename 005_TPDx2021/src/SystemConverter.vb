' Decides which properties of an HVAC system object show when it is expanded in a Windows Forms
' property grid. GetProperties first sets a group of Boolean visibility flags, but only when
' LCUKBR() is true. It chooses them by the object's exact runtime type and then adjusts them from
' the object's RegsObject settings and its additional-extract state. It then walks the descriptors
' that the base ExpandableObjectConverter returns and keeps a descriptor only when its DisplayName
' matches an enabled flag, a ranged-system label or a description label. Outside LCUKBR mode every
' flag stays False, so only the two label groups can add descriptors.
Imports System.ComponentModel
Imports System.Windows.Forms

Public Class SystemConverter
       Inherits System.ComponentModel.ExpandableObjectConverter

       ''' <summary>
       ''' Selectively displays system properties in Properties Windows based on HVAC type
       ''' </summary>
       Public Overrides Function GetProperties(context As ITypeDescriptorContext, value As Object, attributes() As Attribute) As PropertyDescriptorCollection
           ' Select Case on this Type compares for exact equality, so a subclass of a listed type
           ' matches none of the cases and is treated as an unlisted type; value must not be
           ' Nothing here.
           Dim t As System.Type = value.GetType

           ' Set the flags which determine which properties are visible in the Property Browser
           Dim flgHeating, flgPumpConfig, flgDemandControl, flgAFR, flgDHWType, flgHeatSourceType,
           flgPartLHeatingType, flgPartLCoolingType, flgPartLSFPType, flgPartLZoneSFPType, flgPartLZoneSFPTypeAdditionalExtract, flgPartLHeatRecoveryType,
           flgCoreOrShell, flgOORMonitor, flgAddXtract As Boolean
           ' Booleans declared without an initializer also start as False, so any flag a branch
           ' below does not assign stays hidden; for example, flgPartLZoneSFPType is never set.
           Dim flgFanPower As Boolean = False
           Dim flgZoneSFPTerminal As Boolean = False
           Dim flgZoneSFPSingleDuct As Boolean = False
           ' When this is false, no flag is set anywhere, so none of the fixed-name Part L rows in
           ' the first loop Select can be added.
           If LCUKBR() Then ' Show only the fields required for Part L per filetype
               ' Out-of-range monitoring is shown for every system type in this mode, including
               ' types no case below lists.
               flgOORMonitor = True

               ' A type not listed in any case leaves every flag except flgOORMonitor False.
               Select Case t
                   Case GetType(sysOccupiedUnheatedMember)
                       flgHeating = True
                       flgPumpConfig = False
                       flgDemandControl = False
                       flgAFR = False
                       flgDHWType = True
                       flgHeatSourceType = False
                       flgPartLHeatingType = False
                       flgPartLCoolingType = False
                       flgPartLSFPType = False
                       flgPartLHeatRecoveryType = False
                       flgCoreOrShell = True
                       flgAddXtract = True

                   Case GetType(sysNatVentMember)
                       flgHeating = True
                       flgPumpConfig = True
                       flgDemandControl = True
                       flgAFR = True
                       flgDHWType = True
                       flgHeatSourceType = True
                       flgPartLHeatingType = True
                       flgPartLCoolingType = False
                       flgPartLSFPType = False
                       flgPartLHeatRecoveryType = False
                       flgCoreOrShell = True
                       flgAddXtract = True

                   ' Extract-only systems never set flgAddXtract, so the additional-extract rows
                   ' and the zone SFP additional-extract row stay hidden for them.
                   Case GetType(sysExtractOnlyMember)
                       flgHeating = True
                       flgPumpConfig = True
                       flgDemandControl = False
                       flgAFR = False
                       flgDHWType = True
                       flgHeatSourceType = True
                       flgPartLHeatingType = True
                       flgPartLCoolingType = False
                       flgPartLSFPType = True
                       flgPartLHeatRecoveryType = False
                       flgCoreOrShell = True

                   ' This group matches the next one except that Part L cooling type stays hidden.
                   Case GetType(sysMechVentMember), GetType(sysMechVentRecircMember), GetType(sysFancoilHeatingOnlyMember)
                       flgHeating = True
                       flgPumpConfig = True
                       flgDemandControl = True
                       flgAFR = True
                       flgDHWType = True
                       flgHeatSourceType = True
                       flgPartLHeatingType = True
                       flgPartLCoolingType = False
                       flgPartLSFPType = True
                       flgPartLHeatRecoveryType = True
                       flgCoreOrShell = True
                       flgAddXtract = True

                   Case GetType(sysFancoilMember), GetType(sysCAVReheatMember), GetType(sysCAVRooftopMember), GetType(sysCAVTerminalMember), GetType(sysVAVMember), GetType(sysFATVAVMember), GetType(sysMixedModeMember), GetType(sysChilledCeilingChilledBeamMember), GetType(sysDisplacementVentMember)
                       flgHeating = True
                       flgPumpConfig = True
                       flgDemandControl = True
                       flgAFR = True
                       flgDHWType = True
                       flgHeatSourceType = True
                       flgPartLHeatingType = True
                       flgPartLCoolingType = True
                       flgPartLSFPType = True
                       flgPartLHeatRecoveryType = True
                       flgCoreOrShell = True
                       flgAddXtract = True

                   ' VRF systems match the fan-coil/CAV/VAV group above except that Pump Config is
                   ' hidden.
                   Case GetType(sysVRFMember), GetType(sysVRFMechVentMember)
                       flgHeating = True
                       flgPumpConfig = False
                       flgDemandControl = True
                       flgAFR = True
                       flgDHWType = True
                       flgHeatSourceType = True
                       flgPartLHeatingType = True
                       flgPartLCoolingType = True
                       flgPartLSFPType = True
                       flgPartLHeatRecoveryType = True
                       flgCoreOrShell = True
                       flgAddXtract = True

               End Select

               ' Zone SFP row visibility is decided separately from the per-type flags above, with
               ' its own grouping. For example, sysMechVentMember falls to Case Else and shows
               ' only the supply/extract row, while sysFancoilMember shows both the supply/extract
               ' and terminal rows.
               Select Case t
                   Case GetType(sysOccupiedUnheatedMember), GetType(sysNatVentMember), GetType(sysVRFMember)
                       flgZoneSFPTerminal = False
                       flgZoneSFPSingleDuct = False
                   Case GetType(sysFancoilMember), GetType(sysFancoilHeatingOnlyMember), GetType(sysCAVTerminalMember), GetType(sysFATVAVMember), GetType(sysMixedModeMember)
                       flgZoneSFPTerminal = True
                       flgZoneSFPSingleDuct = True
                   Case Else
                       flgZoneSFPTerminal = False
                       flgZoneSFPSingleDuct = True

               End Select

               ' The cast requires value to be an HVACBase; the regulation settings read from it
               ' override some of the type-based choices.
               Dim regs As BRUKL_System = CType(value, HVACBase).RegsObject
               ' This overrides the Air Flow Regulation flag set by type. For example,
               ' sysNatVentMember sets flgAFR True, but with DemandControlType.None the row is
               ' hidden again. Demand control values not listed here keep the type-based choice.
               Select Case regs.DemandControlType.Type
                   Case DemandControlType.None, DemandControlType.EnhancedNaturalVentilation
                       flgAFR = False

                   Case DemandControlType.ControlOccupancySensor, DemandControlType.ControlGasSensor
                       flgAFR = True

               End Select

               ' The integral fan power row depends only on these two HvacType values and not on
               ' the system's class.
               Select Case regs.HvacType.Type
                   Case HvacType.CentralHeatingUsingWaterConvectors, HvacType.OtherLocalRoomHeaterFanned
                       flgFanPower = True
                   Case Else
                       flgFanPower = False
               End Select

               ' This implicit conversion from Object requires value to be an HVACSystemMember at
               ' runtime.
               Dim sys As HVACSystemMember = value
               ' The additional-extract zone SFP row needs both conditions: a type that allows
               ' additional extract and an object that currently has one.
               If flgAddXtract AndAlso sys.HasAdditionalExtract Then
                   flgPartLZoneSFPTypeAdditionalExtract = True
               End If
           End If

           ' Get the property descriptors (added also the description fields)
           Dim colProps As PropertyDescriptorCollection = MyBase.GetProperties(context, value, attributes)
           ' The list is presized to the base count because at most every descriptor is kept.
           Dim list As New List(Of System.ComponentModel.PropertyDescriptor)(colProps.Count)
           For Each pd As PropertyDescriptor In colProps
               ' This block matches fixed English display names; a name that matches no case is
               ' not added here but can still be added by the next two blocks.
               Select Case pd.DisplayName
                   Case "HVAC Type"
                       If flgHeating Then list.Add(pd)
                   Case "Pump Config"
                       If flgPumpConfig Then list.Add(pd)
                   Case "Demand Control"
                       If flgDemandControl Then list.Add(pd)
                   Case "Air Flow Regulation"
                       If flgAFR Then list.Add(pd)
                   Case "DHW Type"
                       If flgDHWType Then list.Add(pd)
                   Case "Heat Source Type"
                       If flgHeatSourceType Then list.Add(pd)
                   Case "Part L Heating Type"
                       If flgPartLHeatingType Then list.Add(pd)
                   Case "Part L Cooling Type"
                       If flgPartLCoolingType Then list.Add(pd)
                   Case "Part L SFP Type"
                       If flgPartLSFPType Then list.Add(pd)
                   Case "Part L Zone SFP Type (Supply/Extract)"
                       If flgZoneSFPSingleDuct Then list.Add(pd)
                   Case "Part L Zone SFP Type (Terminal)"
                       If flgZoneSFPTerminal Then list.Add(pd)
                   Case "Part L Zone SFP Type (Additional Extract)"
                       If flgPartLZoneSFPTypeAdditionalExtract Then list.Add(pd)
                   Case "Part L Heat Recovery Type"
                       If flgPartLHeatRecoveryType Then list.Add(pd)
                   Case "Shell or core?"
                       If flgCoreOrShell Then list.Add(pd)
                   Case "Monitoring for out-of-range values"
                       If flgOORMonitor Then list.Add(pd)
                   Case "Integral fan power, in W, per kW of heat output by the heating system"
                       If flgFanPower Then list.Add(pd)
               End Select
               ' Each case calls RM.GetString again for each descriptor, and cases are tried in
               ' order until the first match, so the display names are compared against the
               ' current resource text for these labels.
               Select Case pd.DisplayName ' Ranged system properties (add these)
                   Case RM.GetString("LBL_CoolingCoil")
                       list.Add(pd)
                   Case RM.GetString("LBL_Exchanger") ' This label is used for Fresh Air, Solar Gains, Extract Fan and HVAC Efficiency
                       list.Add(pd)
                   Case RM.GetString("LBL_ExtractFan")
                       list.Add(pd)
                   Case RM.GetString("LBL_HeatingCoil")
                       list.Add(pd)
                   Case RM.GetString("LBL_MixingBox")
                       list.Add(pd)
                   Case RM.GetString("LBL_TerminalCoolingCoil")
                       list.Add(pd)
                   Case RM.GetString("LBL_TerminalHeatingCoil")
                       list.Add(pd)
                   Case RM.GetString("LBL_TerminalFan")
                       list.Add(pd)
                   Case RM.GetString("LBL_Zone")
                       list.Add(pd)
                   Case RM.GetString("LBL_PreHeatCoil")
                       If Not LCUKBR Then ' Pre heat field is no longer supported for Part L. This name is not "unique", so cannot be specified in the UI_Fields.xml Part L style name changes file.
                           list.Add(pd)
                       End If
                   Case RM.GetString("LBL_HeatRecovery")
                       list.Add(pd)
                   Case RM.GetString("LBL_Cooling")
                       list.Add(pd)
                   Case RM.GetString("LBL_Heating")
                       list.Add(pd)
                   Case RM.GetString("LBL_DXCooling") ' This label is used for Terminal, Cooling and Heating
                       list.Add(pd)
                   Case RM.GetString("LBL_DXHeating")
                       list.Add(pd)
                   Case RM.GetString("LBL_DXTerminalFan")
                       If Not LCUKBR Then
                           ' Only show Terminal Fan if the report is not for LCUKBR. Data is missing if a change of units is implemented.
                           list.Add(pd)
                       End If
                   Case RM.GetString("LBL_FreshAir")
                       list.Add(pd)

                   Case RM.GetString("LBL_Extract")
                       list.Add(pd)
                   Case RM.GetString("LBL_ZoneHeating")
                       list.Add(pd)
                   Case RM.GetString("LBL_ChilledBeam")
                       list.Add(pd)
                   Case RM.GetString("LBL_DXCoolingCoil")
                       list.Add(pd)
                   Case RM.GetString("LBL_DXHeatingCoil")
                       list.Add(pd)
                   Case RM.GetString("LBL_Furnace")
                       list.Add(pd)
                   Case RM.GetString("LBL_SupplyFan")
                       list.Add(pd)
                   ' Unlike the fixed strings in the first block, these names come from resources,
                   ' so they are kept whatever the HVAC type or mode.
                   Case RM.GetString("LBL_Damper"), RM.GetString("LBL_TerminalFlowRate"), RM.GetString("LBL_FreshAirFlowRate")
                       'These remain in list for all filetypes
                       ' NB if the name changes between filetypes then a change to NameChangesByHVACType or NameChangesByFileType will be required.
                       list.Add(pd)
                   ' These Part L rows depend only on the mode, not on the system type.
                   Case "Part L: Extract Fan Type", "Part L: Fresh Air is Heated", "Part L: Extract Fan is Remote"
                       If LCUKBR() Then list.Add(pd)
                   Case "Add Additional Extract"
                       ' VB's And evaluates both operands here; the row needs LCUKBR mode and a
                       ' type that allows additional extract.
                       If LCUKBR() And flgAddXtract Then list.Add(pd)
                   Case "Additional Extract"
                       ' flgPartLZoneSFPTypeAdditionalExtract can be True only when LCUKBR() was
                       ' true, so outside Part L this row is never shown.
                       If LCUKBR() And flgPartLZoneSFPTypeAdditionalExtract Then list.Add(pd)
               End Select

               ' These descriptive fields are added in both modes and for every system type.
               Select Case pd.DisplayName ' Always show the system description fields
                   Case RM.GetString("LBL_Description")
                       list.Add(pd)
                   Case RM.GetString("LBL_Multiplicity")
                       list.Add(pd)
                   Case RM.GetString("LBL_Name")
                       list.Add(pd)
                   Case RM.GetString("LBL_ECVAV")
                       list.Add(pd)
               End Select
           Next
           ' Descriptors keep the base collection's order. The True argument makes the returned
           ' collection read-only, so the property grid cannot add or remove entries from it.
           Return New PropertyDescriptorCollection(list.ToArray, True)
       End Function
   End Class

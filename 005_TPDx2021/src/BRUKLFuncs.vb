''' <summary>
''' Turns the enums that describe pumps, HVAC heating, hot water, cooling, central and zonal fans,
''' heat recovery, shell status, HEPA filters and heat sources into display text. Each function is
''' an independent Select Case over one enum, with no shared state and no call order. Each sets its
''' result to an empty string first, so a value with no Case returns "" instead of throwing.
''' </summary>
Public Module BRUKLFuncs
    ''' <summary>
    ''' Labels the pump power choice that BRUKLPumpConfigType.PumpPowerDensity reads from
    ''' PumpPowerData; None is labelled here, but it has no density case there and so yields 0.
    ''' </summary>
    Public Function enumPumpPowerToString(ByVal value As enumPumpPower) As String
        enumPumpPowerToString = ""
        Select Case value
            Case enumPumpPower.None : enumPumpPowerToString = "None"
            Case enumPumpPower.LTHWOnly : enumPumpPowerToString = "LTHW only"
            Case enumPumpPower.BothLTHWAndCHW : enumPumpPowerToString = "Both LTHW and CHW"
        End Select
    End Function

    ''' <summary>
    ''' The three "no heating" members map to explanatory sentences, and the rest map to a category
    ''' and subtype separated by " - ". The biomass boiler and LPG warm air labels use a comma
    ''' instead. NoEquivalentSystem cites the Building Services Guide, while
    ''' NoHeatingNoEquivalentSystem cites Approved Document L - Volume 2.
    ''' </summary>
    Public Function hvacTypeHeatingToString(ByVal value As hvacTypeHeating) As String
        hvacTypeHeatingToString = ""
        Select Case value
            Case hvacTypeHeating.NoHeatingAssociated : hvacTypeHeatingToString = "No heating associated with the system"
            Case hvacTypeHeating.NoEquivalentSystem : hvacTypeHeatingToString = "No equivalent system in the Building Services Guide"
            Case hvacTypeHeating.NoHeatingNoEquivalentSystem : hvacTypeHeatingToString = "No heating or there may be some other problem with finding the equivalent system type in Approved Document L - Volume 2"
            Case hvacTypeHeating.BNBNG : hvacTypeHeatingToString = "Boilers - Natural Gas"
            Case hvacTypeHeating.BNBLPG : hvacTypeHeatingToString = "Boilers - LPG"
            Case hvacTypeHeating.BNBO : hvacTypeHeatingToString = "Boilers - Oil"
            Case hvacTypeHeating.WASgffafc : hvacTypeHeatingToString = "Warm Air Systems - gas-fired fan-assisted forced convection"
            Case hvacTypeHeating.WASdgffch : hvacTypeHeatingToString = "Warm Air Systems - direct gas-fired forced convection heater"
            Case hvacTypeHeating.WASoffc : hvacTypeHeatingToString = "Warm Air Systems - oil-fired forced convection"
            Case hvacTypeHeating.RHlu : hvacTypeHeatingToString = "Radiant Heaters - luminous (unflued)"
            Case hvacTypeHeating.RHnlu : hvacTypeHeatingToString = "Radiant Heaters - non-luminous(unflued)"
            Case hvacTypeHeating.RHnlf : hvacTypeHeatingToString = "Radiant Heaters - non-luminous (flued)"
            Case hvacTypeHeating.RHmbrh : hvacTypeHeatingToString = "Radiant Heaters - multi-burner radiant heaters"
            Case hvacTypeHeating.HPateage : hvacTypeHeatingToString = "Heat Pumps - all types except absorption and gas engine"
            Case hvacTypeHeating.HPahp : hvacTypeHeatingToString = "Heat Pumps - absorption heat pumps"
            Case hvacTypeHeating.HPgedhp : hvacTypeHeatingToString = "Heat Pumps - gas engine driven heat pumps"
            Case hvacTypeHeating.BNBB : hvacTypeHeatingToString = "Boilers, Biomass - pellet/woodchip"
            Case hvacTypeHeating.WASLPG : hvacTypeHeatingToString = "Warm Air Systems, LPG-fired forced convection"
        End Select
    End Function

    ''' <summary>
    ''' The first three members describe water heating with no separate or equivalent system, and
    ''' both "no equivalent" texts cite Approved Document L - Volume 2. The rest name a firing type
    ''' and fuel. The single heat pump label excludes absorption and gas-engine types, whereas
    ''' hvacTypeHeatingToString gives those two their own labels.
    ''' </summary>
    Public Function hvacTypeDHWToString(ByVal value As hvacTypeDHW) As String
        hvacTypeDHWToString = ""
        Select Case value
            Case hvacTypeDHW.WHpbHVACSys : hvacTypeDHWToString = "Water heating is provided by the HVAC system (not a separate system)"
            Case hvacTypeDHW.NoEquivalentSys : hvacTypeDHWToString = "There is no equivalent system in Approved Document L - Volume 2"
            Case hvacTypeDHW.NoWaterHeatingNoEquivalentSys : hvacTypeDHWToString = "There is no water heating or there may be some other problem with finding the equivalent system type in Approved Document L - Volume 2"
            Case hvacTypeDHW.DFng : hvacTypeDHWToString = "Direct Fired - natural gas"
            Case hvacTypeDHW.DFLPGf : hvacTypeDHWToString = "Direct Fired - LPG-fired"
            Case hvacTypeDHW.DFof : hvacTypeDHWToString = "Direct Fired - oil-fired"
            Case hvacTypeDHW.IFdhwbng : hvacTypeDHWToString = "Indirect Fired (dedicated hot water boiler) - natural gas"
            Case hvacTypeDHW.IFdhwbLPGf : hvacTypeDHWToString = "Indirect Fired (dedicated hot water boiler) - LPG-fired"
            Case hvacTypeDHW.IFdhwbof : hvacTypeDHWToString = "Indirect Fired (dedicated hot water boiler) - oil-fired"
            Case hvacTypeDHW.EDHWH : hvacTypeDHWToString = "Electric DHW Heaters"
            Case hvacTypeDHW.HP : hvacTypeDHWToString = "Heat Pump - All types except absorption and gas-engine heat pumps"
        End Select
    End Function

    ''' <summary>
    ''' The chiller labels split on 750kW with &lt;= and &gt;. This function only reads the member
    ''' passed in and does no capacity check, so the member must already match the chiller's size.
    ''' </summary>
    Public Function hvacTypeCoolingToString(ByVal value As hvacTypeCooling) As String
        hvacTypeCoolingToString = ""
        Select Case value
            Case hvacTypeCooling.NoCoolingAssociated : hvacTypeCoolingToString = "No cooling associated with the system"
            Case hvacTypeCooling.NoEquivalentSystem : hvacTypeCoolingToString = "No equivalent system in the Building Services Guide"
            Case hvacTypeCooling.NoCoolingNoEquivalentSystem : hvacTypeCoolingToString = "No cooling or there may be some other problem with finding the equivalent system type in Approved Document L - Volume 2"
            Case hvacTypeCooling.Pacsdt : hvacTypeCoolingToString = "Packaged air conditioners - single duct types"
            Case hvacTypeCooling.Pacot : hvacTypeCoolingToString = "Packaged air conditioners - other types"
            Case hvacTypeCooling.Wlhp : hvacTypeCoolingToString = "Water loop heat pump"
            Case hvacTypeCooling.Acc : hvacTypeCoolingToString = "Absorption cycle chillers"
            Case hvacTypeCooling.GfVRFVRF : hvacTypeCoolingToString = "Gas-fired driven variable refrigerant flow"
            Case hvacTypeCooling.SMSAC : hvacTypeCoolingToString = "Split and multi-split air conditioners"
            Case hvacTypeCooling.VRFS : hvacTypeCoolingToString = "Variable refrigerant flow systems"
            Case hvacTypeCooling.VCCCWCLessEqual750 : hvacTypeCoolingToString = "Vapour compression cycle chillers - water cooled <= 750kW"
            Case hvacTypeCooling.VCCCWCGreater750 : hvacTypeCoolingToString = "Vapour compression cycle chillers - water cooled > 750kW"
            Case hvacTypeCooling.VCCCACLessEqual750 : hvacTypeCoolingToString = "Vapour compression cycle chillers - air cooled <= 750kW"
            Case hvacTypeCooling.VCCCACGreater750 : hvacTypeCoolingToString = "Vapour compression cycle chillers - air cooled > 750kW"
        End Select
    End Function

    ''' <summary>
    ''' Covers central mechanical ventilation; zonal and local fans are labelled by
    ''' hvacTypeZoneFanToString.
    ''' </summary>
    Public Function hvacTypeFanToString(ByVal value As hvacTypeFan) As String
        hvacTypeFanToString = ""
        Select Case value
            Case hvacTypeFan.NoCentralMechVentAssociated : hvacTypeFanToString = "No central mechanical ventilation associated with the system"
            Case hvacTypeFan.NoEquivalentSystem : hvacTypeFanToString = "No equivalent system in the Building Services Guide"
            Case hvacTypeFan.NoCentralMechVentNoEquivalentSystem : hvacTypeFanToString = "No central mechanical ventilation or there may be some other problem with finding the equivalent system type in Approved Document L - Volume 2"
            Case hvacTypeFan.NBcmvhc : hvacTypeFanToString = "New Buildings - central balanced mechanical ventilation with heating and cooling"
            Case hvacTypeFan.NBaocs : hvacTypeFanToString = "New Buildings - all other central mechanical ventilation systems"
            Case hvacTypeFan.NBcmvho : hvacTypeFanToString = "New Buildings - central mechanical ventilation including heating only"
        End Select
    End Function

    ''' <summary>
    ''' Every label except the "no zonal air distribution" one begins with "New Buildings - "; that
    ''' one cites Approved Document L - Volume 2.
    ''' </summary>
    Public Function hvacTypeZoneFanToString(ByVal value As hvacTypeZoneFan) As String
        hvacTypeZoneFanToString = ""
        Select Case value
            Case hvacTypeZoneFan.NBlsevssa : hvacTypeZoneFanToString = "New Buildings - Local supply or extract ventilation units serving a single area"
            Case hvacTypeZoneFan.NBzssfrz : hvacTypeZoneFanToString = "New Buildings - Zonal supply system where the fan is remote from the zone"
            Case hvacTypeZoneFan.NBzesfrz : hvacTypeZoneFanToString = "New Buildings - Zonal extract system where the fan is remote from the zone"
            Case hvacTypeZoneFan.NBzsevsrzhhr : hvacTypeZoneFanToString = "New Buildings - Zonal supply and extract ventilation units serving a single room or zone with heating and heat recovery"
            Case hvacTypeZoneFan.NBlsevssahhr : hvacTypeZoneFanToString = "New Buildings - Local supply and extract ventilation system serving a single area with heating and heat recovery"
            Case hvacTypeZoneFan.NBolvu : hvacTypeZoneFanToString = "New Buildings - Other local ventilation units"
            Case hvacTypeZoneFan.NBfatVAVu : hvacTypeZoneFanToString = "New Buildings - Fan-assited terminal VAV unit"
            Case hvacTypeZoneFan.NBfcu : hvacTypeZoneFanToString = "New Buildings - Fan coil units"
            Case hvacTypeZoneFan.NBzesfrzgf : hvacTypeZoneFanToString = "New Buildings - Zonal extract system where the fan is remote from the zone with grease filter"
            Case hvacTypeZoneFan.NoZonalAirDistributionNoEquivalentSystem : hvacTypeZoneFanToString = "No zonal air distribution or there may be some other problem with finding the equivalent system type in Approved Document L - Volume 2"
        End Select
    End Function

    ''' <summary>
    ''' The three "no heat recovery" members use the same wording pattern as the heating, cooling
    ''' and fan functions.
    ''' </summary>
    Public Function hvacTypeHeatRecToString(ByVal value As hvacTypeHeatRec) As String
        hvacTypeHeatRecToString = ""
        Select Case value
            Case hvacTypeHeatRec.NoHeatRecAssociated : hvacTypeHeatRecToString = "No heat recovery associated with the system"
            Case hvacTypeHeatRec.NoEquivalentSystem : hvacTypeHeatRecToString = "No equivalent system in the Building Services Guide"
            Case hvacTypeHeatRec.NoHeatRecNoEquivalentSystem : hvacTypeHeatRecToString = "No heat recovery or there may be some other problem with finding the equivalent system type in Approved Document L - Volume 2"
            Case hvacTypeHeatRec.PHE : hvacTypeHeatRecToString = "Plate heat exchanger"
            Case hvacTypeHeatRec.HP : hvacTypeHeatRecToString = "Heat pipes"
            Case hvacTypeHeatRec.TW : hvacTypeHeatRecToString = "Thermal wheel"
            Case hvacTypeHeatRec.RAC : hvacTypeHeatRecToString = "Run around coil"
        End Select
    End Function

    ''' <summary>
    ''' Gives YES or NO for whether a shell is assumed. ShellOrCoreToString reads the same enum but
    ''' labels Yes as Shell and No as Core, so choose by the wording the output needs.
    ''' </summary>
    Public Function ShellAssumedTypeToString(ByVal value As ShellAssumedType) As String
        ShellAssumedTypeToString = ""
        Select Case value
            Case ShellAssumedType.NA : ShellAssumedTypeToString = "N/A"
            Case ShellAssumedType.Yes : ShellAssumedTypeToString = "YES"
            Case ShellAssumedType.No : ShellAssumedTypeToString = "NO"
        End Select
    End Function

    ''' <summary>
    ''' NA reads N/A here, as in ShellAssumedTypeToString.
    ''' </summary>
    Public Function ShellOrCoreToString(ByVal value As ShellAssumedType) As String
        ShellOrCoreToString = ""
        Select Case value
            Case ShellAssumedType.NA : ShellOrCoreToString = "N/A"
            Case ShellAssumedType.Yes : ShellOrCoreToString = "Shell"
            Case ShellAssumedType.No : ShellOrCoreToString = "Core"
        End Select
    End Function

    ''' <summary>
    ''' Three states: filter presence set by activity, no filter, or a filter.
    ''' </summary>
    Public Function HEPAFilterTypeToString(ByVal value As HEPAFilterType) As String
        HEPAFilterTypeToString = ""
        Select Case value
            Case HEPAFilterType.HEPAFilterDefinedByActitity : HEPAFilterTypeToString = "Defined By Activity"
            Case HEPAFilterType.NoHEPAFilter : HEPAFilterTypeToString = "No HEPA Filter"
            Case HEPAFilterType.HEPAFilter : HEPAFilterTypeToString = "HEPA Filter"
        End Select
    End Function

    ''' <summary>
    ''' The four heat pump labels are split by drive (electric or gas/oil) and by source (air, or
    ''' ground or water).
    ''' </summary>
    Public Function hvacHeatSourceToString(ByVal value As hvacHeatSource) As String
        hvacHeatSourceToString = ""
        Select Case value
            Case hvacHeatSource.LTHWb : hvacHeatSourceToString = "LTHW boiler"
            Case hvacHeatSource.MTHWb : hvacHeatSourceToString = "MTHW boiler"
            Case hvacHeatSource.HTHWb : hvacHeatSourceToString = "HTHW boiler"
            Case hvacHeatSource.Ah : hvacHeatSourceToString = "Air heater"
            Case hvacHeatSource.Ugwah : hvacHeatSourceToString = "Unflued gas warm air heater"
            Case hvacHeatSource.Unitaryrh : hvacHeatSourceToString = "Unitary radiant heater"
            Case hvacHeatSource.Radianth : hvacHeatSourceToString = "Radiant heater"
            Case hvacHeatSource.Unfluedrh : hvacHeatSourceToString = "Unflued radiant heater"
            Case hvacHeatSource.Dseh : hvacHeatSourceToString = "Direct or storage electric heater"
            Case hvacHeatSource.Hpeas : hvacHeatSourceToString = "Heat pump (electric): air source"
            Case hvacHeatSource.Hpegws : hvacHeatSourceToString = "Heat pump (electric): ground or water source"
            Case hvacHeatSource.Roomh : hvacHeatSourceToString = "Room heater"
            Case hvacHeatSource.Dh : hvacHeatSourceToString = "District heating"
            Case hvacHeatSource.Dgf : hvacHeatSourceToString = "Direct gas firing"
            Case hvacHeatSource.Hpgoas : hvacHeatSourceToString = "Heat pump (gas/oil): air source"
            Case hvacHeatSource.Hpgogws : hvacHeatSourceToString = "Heat pump (gas/oil): ground or water source"
        End Select
    End Function
End Module

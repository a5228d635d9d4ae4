''' <summary>
''' Turns enumerated building-services settings (HVAC system types, pump setups, heating, hot water,
''' cooling, fan, heat recovery, shell status, HEPA filters, heat sources, demand control and
''' air-flow regulation) into fixed descriptive text, and looks up a numeric coefficient for each
''' demand control type. Each function stands alone and keeps no state: it takes one enum value,
''' matches it in a Select Case, and returns its result by assigning to the function name. The text
''' functions start from an empty string, so a value with no matching Case comes back as "". The
''' coefficient lookup instead falls back to 0.0 through Case Else. No function calls another, no
''' order of calls is required, and because this is a Module every member can be called without an
''' instance.
''' </summary>
Public Module BRUKLFuncs
    ''' <summary>
    ''' Converts a hvacType enumerated value to a string
    ''' </summary>
    Public Function hvacTypeToString(ByVal value As hvacType) As String
        ' The function starts from "" because the Select has no Case Else. Any hvacType value not
        ' named below, such as an integer converted to hvacType with CType, which VB permits,
        ' returns an empty string rather than throwing.
        hvacTypeToString = ""
        ' Only one Case body runs. It assigns the function name, which VB returns when End
        ' Function is reached. Case order only matters if two members share an underlying value,
        ' because then the first matching Case wins.
        Select Case value
            Case hvacType.NHC
                hvacTypeToString = "No Heating or Cooling"
            Case hvacType.Chuwr
                hvacTypeToString = "Central heating using water: radiators"
            Case hvacType.Chuwc
                hvacTypeToString = "Central heating using water: convectors"
            Case hvacType.Chuwfh
                hvacTypeToString = "Central heating using water: floor heating"
            Case hvacType.Chuad
                hvacTypeToString = "Central heating using air distribution"
            Case hvacType.Olrhf
                hvacTypeToString = "Other local room heater - fanned"
            Case hvacType.Olrhu
                hvacTypeToString = "Other local room heater - unfanned"
            Case hvacType.Urh
                hvacTypeToString = "Unflued radiant heater"
            Case hvacType.Frh
                hvacTypeToString = "Flued radiant heater"
            Case hvacType.Mrh
                hvacTypeToString = "Multiburner radiant heaters"
            Case hvacType.Ffcah
                hvacTypeToString = "Flued forced-convection air heaters"
            Case hvacType.Ufcah
                hvacTypeToString = "Unflued forced-convection air heaters"
            ' The three VAV members each get their own label, so the returned text is the only
            ' place where single-duct, dual-duct and packaged cabinet VAV are told apart.
            Case hvacType.SdVAV
                hvacTypeToString = "Single-duct VAV"
            Case hvacType.DdVAV
                hvacTypeToString = "Dual-duct VAV"
            Case hvacType.IpcVAV
                hvacTypeToString = "Indoor packaged cabinet (VAV)"
            Case hvacType.Fcs
                hvacTypeToString = "Fan coil systems"
            Case hvacType.InductionSystem
                hvacTypeToString = "Induction system"
            ' The two constant volume members differ only in whether the fresh air rate is fixed
            ' or variable. Both wordings must stay distinct or the two systems read the same in
            ' output.
            Case hvacType.Cvsffar
                hvacTypeToString = "Constant volume system (fixed fresh air rate)"
            Case hvacType.Cvsvfar
                hvacTypeToString = "Constant volume system (variable fresh air rate)"
            Case hvacType.Mhdcd
                hvacTypeToString = "Multizone (hot deck/cold deck)"
            Case hvacType.Trcv
                hvacTypeToString = "Terminal reheat (constant volume)"
            Case hvacType.Ddcv
                hvacTypeToString = "Dual duct (constant volume)"
            Case hvacType.Ccpcbdv
                hvacTypeToString = "Chilled ceilings or passive chilled beams and displacement ventilation"
            Case hvacType.Acb
                hvacTypeToString = "Active chilled beams"
            ' This text is identical to the one returned for hvacTypeCooling.Wlhp, so the string
            ' alone does not show which enum it came from.
            Case hvacType.Wlhp
                hvacTypeToString = "Water loop heat pump"
            Case hvacType.Smss
                hvacTypeToString = "Split or multi-split system"
            Case hvacType.Srcs
                hvacTypeToString = "Single room cooling system"
        End Select
    End Function

    ''' <summary>
    ''' Converts a enumPumpConfig enumerated value to a string
    ''' </summary>
    Public Function enumPumpConfigToString(ByVal value As enumPumpConfig) As String
        ' An empty result means the pump configuration matched none of the four Cases. Callers can
        ' tell that apart from a real configuration, because every listed member gets non-empty
        ' text.
        enumPumpConfigToString = ""
        Select Case value
            Case enumPumpConfig.CSP
                enumPumpConfigToString = "Constant speed pumping"
            ' All three variable-speed members differ only by where the differential or pressure
            ' sensors sit: across the pump, in the system, or several in the system.
            Case enumPumpConfig.VSPSensorAcrossPump
                enumPumpConfigToString = "Variable speed pumping with differential sensor across pump"
            Case enumPumpConfig.VSPSensorInSystem
                enumPumpConfigToString = "Variable speed pumping with differential sensor in the system"
            Case enumPumpConfig.VSPMultipleSensorsInSystem
                enumPumpConfigToString = "Variable speed pumping with multiple pressure sensors in the system"
        End Select
    End Function

    ''' <summary>
    ''' Converts a enumPumpPower enumerated value to a string
    ''' </summary>
    Public Function enumPumpPowerToString(ByVal value As enumPumpPower) As String
        ' The explicit None member returns the word "None", which is different from the ""
        ' returned for an unmatched value. This lets a display show a chosen None instead of a
        ' blank.
        enumPumpPowerToString = ""
        Select Case value
            Case enumPumpPower.None
                enumPumpPowerToString = "None"
            Case enumPumpPower.LTHWOnly
                enumPumpPowerToString = "LTHW only"
            Case enumPumpPower.BothLTHWAndCHW
                enumPumpPowerToString = "Both LTHW and CHW"
        End Select
    End Function

    ''' <summary>
    ''' Converts a hvacTypeHeating enumerated value to a string
    ''' </summary>
    Public Function hvacTypeHeatingToString(ByVal value As hvacTypeHeating) As String
        ' Same empty-string default as the other text lookups. Heating members not listed here
        ' produce "".
        hvacTypeHeatingToString = ""
        Select Case value
            Case hvacTypeHeating.NoHeatingAssociated
                hvacTypeHeatingToString = "No heating associated with the system"
            ' NoEquivalentSystem and NoHeatingNoEquivalentSystem (below) are separate members with
            ' separate texts. Mapping one to the other's text would merge two outcomes that the
            ' enum keeps apart.
            Case hvacTypeHeating.NoEquivalentSystem
                hvacTypeHeatingToString = "No equivalent system in the Building Services Guide"
            ' The boiler members are split first by new build or existing building and then by
            ' fuel. For example, BEBLPG gives "Boilers in Existing Building - LPG".
            Case hvacTypeHeating.BNBNG
                hvacTypeHeatingToString = "Boilers in New Build - Natural Gas"
            Case hvacTypeHeating.BNBLPG
                hvacTypeHeatingToString = "Boilers in New Build - LPG"
            Case hvacTypeHeating.BNBO
                hvacTypeHeatingToString = "Boilers in New Build - Oil"
            Case hvacTypeHeating.BEBNG
                hvacTypeHeatingToString = "Boilers in Existing Building - Natural Gas"
            Case hvacTypeHeating.BEBLPG
                hvacTypeHeatingToString = "Boilers in Existing Building - LPG"
            Case hvacTypeHeating.BEBO
                hvacTypeHeatingToString = "Boilers in Existing Building - Oil"
            Case hvacTypeHeating.WASgfchwf
                hvacTypeHeatingToString = "Warm Air Systems - gas-fired convection heater without a fan"
            Case hvacTypeHeating.WASgffafc
                hvacTypeHeatingToString = "Warm Air Systems - gas-fired fan-assisted forced convection"
            Case hvacTypeHeating.WASdgffch
                hvacTypeHeatingToString = "Warm Air Systems - direct gas-fired forced convection heater"
            Case hvacTypeHeating.WASoffc
                hvacTypeHeatingToString = "Warm Air Systems - oil-fired forced convection"
            Case hvacTypeHeating.RHlu
                hvacTypeHeatingToString = "Radiant Heaters - luminous (unflued)"
            Case hvacTypeHeating.RHnlu
                hvacTypeHeatingToString = "Radiant Heaters - non-luminous(unflued)"
            Case hvacTypeHeating.RHnlf
                hvacTypeHeatingToString = "Radiant Heaters - non-luminous (flued)"
            Case hvacTypeHeating.RHmbrh
                hvacTypeHeatingToString = "Radiant Heaters - multi-burner radiant heaters"
            Case hvacTypeHeating.HPateage
                hvacTypeHeatingToString = "Heat Pumps - all types except absorption and gas engine"
            Case hvacTypeHeating.HPahp
                hvacTypeHeatingToString = "Heat Pumps - absorption heat pumps"
            Case hvacTypeHeating.HPgedhp
                hvacTypeHeatingToString = "Heat Pumps - gas engine driven heat pumps"
            ' BNBB comes after the heat pump cases instead of beside the other new-build boilers.
            ' Because each member matches at most one Case, where a new Case is placed does not
            ' change any result.
            Case hvacTypeHeating.BNBB
                hvacTypeHeatingToString = "Boilers in New Build, Biomass - independent automatic pellet/woodchip"
            Case hvacTypeHeating.WASLPG
                hvacTypeHeatingToString = "Warm Air Systems, LPG-fired forced convection"
            Case hvacTypeHeating.NoHeatingNoEquivalentSystem
                hvacTypeHeatingToString = "No heating or there may be some other problem with finding the equivalent system type in the Building Services Compliance Guide"
        End Select
    End Function

    ''' <summary>
    ''' Converts a hvacTypeDHW enumerated value to a string
    ''' </summary>
    Public Function hvacTypeDHWToString(ByVal value As hvacTypeDHW) As String
        ' Water-heating values with no Case below return "".
        hvacTypeDHWToString = ""
        Select Case value
            Case hvacTypeDHW.WHpbHVACSys
                hvacTypeDHWToString = "Water heating is provided by the HVAC system (not a separate system)"
            Case hvacTypeDHW.NoEquivalentSys
                hvacTypeDHWToString = "There is no equivalent system in the Building Services Compliance Guide"
            Case hvacTypeDHW.DFng
                hvacTypeDHWToString = "Direct Fired - natural gas"
            Case hvacTypeDHW.DFLPGf
                hvacTypeDHWToString = "Direct Fired - LPG-fired"
            Case hvacTypeDHW.DFof
                hvacTypeDHWToString = "Direct Fired - oil-fired"
            ' The three indirect-fired members share the "dedicated hot water boiler" wording and
            ' differ only by fuel, just as the three direct-fired members above do.
            Case hvacTypeDHW.IFdhwbng
                hvacTypeDHWToString = "Indirect Fired (dedicated hot water boiler) - natural gas"
            Case hvacTypeDHW.IFdhwbLPGf
                hvacTypeDHWToString = "Indirect Fired (dedicated hot water boiler) - LPG-fired"
            Case hvacTypeDHW.IFdhwbof
                hvacTypeDHWToString = "Indirect Fired (dedicated hot water boiler) - oil-fired"
            Case hvacTypeDHW.EDHWH
                hvacTypeDHWToString = "Electric DHW Heaters"
            ' Here HP means a heat pump, while hvacTypeHeatRec.HP further down maps to heat pipes.
            ' The member names only stay distinct when qualified by their enum.
            Case hvacTypeDHW.HP
                hvacTypeDHWToString = "Heat Pump - All types except absorption and gas-engine heat pumps"
            Case hvacTypeDHW.NoWaterHeatingNoEquivalentSys
                hvacTypeDHWToString = "There is no water heating or there may be some other problem with finding the equivalent system type in the Building Services Compliance Guide"
        End Select
    End Function

    ''' <summary>
    ''' Converts a hvacTypeCooling enumerated value to a string
    ''' </summary>
    Public Function hvacTypeCoolingToString(ByVal value As hvacTypeCooling) As String
        ' Cooling values with no Case below return "".
        hvacTypeCoolingToString = ""
        Select Case value
            Case hvacTypeCooling.NoCoolingAssociated
                hvacTypeCoolingToString = "No cooling associated with the system"
            Case hvacTypeCooling.NoEquivalentSystem
                hvacTypeCoolingToString = "No equivalent system in the Building Services Guide"
            Case hvacTypeCooling.Pacsdt
                hvacTypeCoolingToString = "Packaged air conditioners - single duct types"
            Case hvacTypeCooling.Pacot
                hvacTypeCoolingToString = "Packaged air conditioners - other types"
            Case hvacTypeCooling.Wlhp
                hvacTypeCoolingToString = "Water loop heat pump"
            Case hvacTypeCooling.Acc
                hvacTypeCoolingToString = "Absorption cycle chillers"
            Case hvacTypeCooling.GfVRFVRF
                hvacTypeCoolingToString = "Gas-fired driven variable refrigerant flow"
            Case hvacTypeCooling.SMSAC
                hvacTypeCoolingToString = "Split and multi-split air conditioners"
            Case hvacTypeCooling.VRFS
                hvacTypeCoolingToString = "Variable refrigerant flow systems"
            ' This function compares no capacity. The 750kW split is built into the member itself.
            ' For example, a 500kW water cooled chiller only gets the "<= 750kW" text if it is
            ' passed as VCCCWCLessEqual750, and an 800kW one must already be VCCCWCGreater750.
            Case hvacTypeCooling.VCCCWCLessEqual750
                hvacTypeCoolingToString = "Vapour compression cycle chillers - water cooled <= 750kW"
            Case hvacTypeCooling.VCCCWCGreater750
                hvacTypeCoolingToString = "Vapour compression cycle chillers - water cooled > 750kW"
            Case hvacTypeCooling.VCCCACLessEqual750
                hvacTypeCoolingToString = "Vapour compression cycle chillers - air cooled <= 750kW"
            Case hvacTypeCooling.VCCCACGreater750
                hvacTypeCoolingToString = "Vapour compression cycle chillers - air cooled > 750kW"
            Case hvacTypeCooling.NoCoolingNoEquivalentSystem
                hvacTypeCoolingToString = "No cooling or there may be some other problem with finding the equivalent system type in the Building Services Compliance Guide"
        End Select
    End Function

    ''' <summary>
    ''' Converts a hvacTypeFan enumerated value to a string
    ''' </summary>
    Public Function hvacTypeFanToString(ByVal value As hvacTypeFan) As String
        ' Fan values with no Case below return "".
        hvacTypeFanToString = ""
        Select Case value
            Case hvacTypeFan.NoCentralMechVentAssociated
                hvacTypeFanToString = "No central mechanical ventilation associated with the system"
            Case hvacTypeFan.NoEquivalentSystem
                hvacTypeFanToString = "No equivalent system in the Building Services Guide"
            Case hvacTypeFan.NBcmvhc
                hvacTypeFanToString = "New Buildings - central balanced mechanical ventilation with heating and cooling"
            Case hvacTypeFan.NBaocs
                hvacTypeFanToString = "New Buildings - all other central mechanical ventilation systems"
            Case hvacTypeFan.NBcmvho
                hvacTypeFanToString = "New Buildings - central mechanical ventilation including heating only"
            ' NoCheckVentCheckRequired is the member that returns the combined no-ventilation or
            ' no-equivalent-system text. It sits alongside the separate
            ' NoCentralMechVentAssociated and NoEquivalentSystem members.
            Case hvacTypeFan.NoCheckVentCheckRequired
                hvacTypeFanToString = "No central mechanical ventilation or there may be some other problem with finding the equivalent system type in the Building Services Compliance Guide"
        End Select
    End Function

    ''' <summary>
    ''' Converts a hvacTypeZoneFan enumerated value to a string
    ''' </summary>
    Public Function hvacTypeZoneFanToString(ByVal value As hvacTypeZoneFan) As String
        ' Unlike the heating, cooling, fan and heat recovery lookups, this one has no separate
        ' no-association or no-equivalent Case. Only the combined
        ' NoZonalAirDistributionNoEquivalentSystem is named, and anything else unlisted returns
        ' "".
        hvacTypeZoneFanToString = ""
        Select Case value
            Case hvacTypeZoneFan.NBlsevssa
                hvacTypeZoneFanToString = "New Buildings - Local supply or extract ventilation units serving a single area"
            Case hvacTypeZoneFan.NBzssfrz
                hvacTypeZoneFanToString = "New Buildings - Zonal supply system where the fan is remote from the zone"
            Case hvacTypeZoneFan.NBzesfrz
                hvacTypeZoneFanToString = "New Buildings - Zonal extract system where the fan is remote from the zone"
            Case hvacTypeZoneFan.NBzsevsrzhhr
                hvacTypeZoneFanToString = "New Buildings - Zonal supply and extract ventilation units serving a single room or zone with heating and heat recovery"
            Case hvacTypeZoneFan.NBlsevssahhr
                hvacTypeZoneFanToString = "New Buildings - Local supply and extract ventilation system serving a single area with heating and heat recovery"
            Case hvacTypeZoneFan.NBolvu
                hvacTypeZoneFanToString = "New Buildings - Other local ventilation units"
            Case hvacTypeZoneFan.NBfatVAVu
                hvacTypeZoneFanToString = "New Buildings - Fan-assited terminal VAV unit"
            Case hvacTypeZoneFan.NBfcu
                hvacTypeZoneFanToString = "New Buildings - Fan coil units"
            ' NBzesfrzgf shares its text with NBzesfrz above except for the grease filter suffix,
            ' so the two zonal extract systems read differently only through that ending.
            Case hvacTypeZoneFan.NBzesfrzgf
                hvacTypeZoneFanToString = "New Buildings - Zonal extract system where the fan is remote from the zone with grease filter"
            Case hvacTypeZoneFan.NoZonalAirDistributionNoEquivalentSystem
                hvacTypeZoneFanToString = "No zonal air distribution or there may be some other problem with finding the equivalent system type in the Building Services Compliance Guide"
        End Select
    End Function

    ''' <summary>
    ''' Converts a hvacTypeHeatRec enumerated value to a string
    ''' </summary>
    Public Function hvacTypeHeatRecToString(ByVal value As hvacTypeHeatRec) As String
        ' Heat recovery values with no Case below return "".
        hvacTypeHeatRecToString = ""
        Select Case value
            Case hvacTypeHeatRec.NoHeatRecAssociated
                hvacTypeHeatRecToString = "No heat recovery associated with the system"
            Case hvacTypeHeatRec.NoEquivalentSystem
                hvacTypeHeatRecToString = "No equivalent system in the Building Services Guide"
            Case hvacTypeHeatRec.PHE
                hvacTypeHeatRecToString = "Plate heat exchanger"
            ' In this enum HP maps to heat pipes, not to the heat pump meaning that hvacTypeDHW.HP
            ' has.
            Case hvacTypeHeatRec.HP
                hvacTypeHeatRecToString = "Heat pipes"
            Case hvacTypeHeatRec.TW
                hvacTypeHeatRecToString = "Thermal wheel"
            Case hvacTypeHeatRec.RAC
                hvacTypeHeatRecToString = "Run around coil"
            Case hvacTypeHeatRec.NoHeatRecNoEquivalentSystem
                hvacTypeHeatRecToString = "No heat recovery or there may be some other problem with finding the equivalent system type in the Building Services Compliance Guide"
        End Select
    End Function

    ''' <summary>
    ''' Gives a short YES, NO or N/A answer for a ShellAssumedType. Other values return "".
    ''' </summary>
    Public Function ShellAssumedTypeToString(value As ShellAssumedType) As String
        ShellAssumedTypeToString = ""
        Select Case value
            Case ShellAssumedType.NA
                ShellAssumedTypeToString = "N/A"
            Case ShellAssumedType.Yes
                ShellAssumedTypeToString = "YES"
            Case ShellAssumedType.No
                ShellAssumedTypeToString = "NO"
        End Select
    End Function

    ''' <summary>
    ''' This uses the same ShellAssumedType as the function above but a different vocabulary. Yes
    ''' gives "YES" there and "Shell" here, No gives "NO" there and "Core" here, and NA gives "N/A"
    ''' in both.
    ''' </summary>
    Public Function ShellOrCoreToString(value As ShellAssumedType) As String
        ShellOrCoreToString = ""
        Select Case value
            Case ShellAssumedType.NA
                ShellOrCoreToString = "N/A"
            Case ShellAssumedType.Yes
                ShellOrCoreToString = "Shell"
            Case ShellAssumedType.No
                ShellOrCoreToString = "Core"
        End Select
    End Function

    ''' <summary>
    ''' Gives the label for a HEPAFilterType. The "defined by activity" member yields "Defined By
    ''' Activity", and unlisted values yield "".
    ''' </summary>
    Public Function HEPAFilterTypeToString(value As HEPAFilterType) As String
        HEPAFilterTypeToString = ""
        Select Case value
            Case HEPAFilterType.HEPAFilterDefinedByActitity
                HEPAFilterTypeToString = "Defined By Activity"
            Case HEPAFilterType.NoHEPAFilter
                HEPAFilterTypeToString = "No HEPA Filter"
            Case HEPAFilterType.HEPAFilter
                HEPAFilterTypeToString = "HEPA Filter"
        End Select
    End Function

    ''' <summary>
    ''' Heat source values with no Case below return "".
    ''' </summary>
    Public Function hvacHeatSourceToString(value As hvacHeatSource) As String
        hvacHeatSourceToString = ""
        Select Case value
            ' The three boiler members differ only by their letter prefix, which is carried into
            ' the text unchanged: LTHW, MTHW and HTHW.
            Case hvacHeatSource.LTHWb
                hvacHeatSourceToString = "LTHW boiler"
            Case hvacHeatSource.MTHWb
                hvacHeatSourceToString = "MTHW boiler"
            Case hvacHeatSource.HTHWb
                hvacHeatSourceToString = "HTHW boiler"
            Case hvacHeatSource.Ah
                hvacHeatSourceToString = "Air heater"
            Case hvacHeatSource.Ugwah
                hvacHeatSourceToString = "Unflued gas warm air heater"
            Case hvacHeatSource.Unitaryrh
                hvacHeatSourceToString = "Unitary radiant heater"
            Case hvacHeatSource.Radianth
                hvacHeatSourceToString = "Radiant heater"
            Case hvacHeatSource.Unfluedrh
                hvacHeatSourceToString = "Unflued radiant heater"
            Case hvacHeatSource.Dseh
                hvacHeatSourceToString = "Direct or storage electric heater"
            ' Heat pumps are split two ways, by fuel (electric versus gas/oil) and by source (air
            ' versus ground or water). That gives four members, the two here and Hpgoas and
            ' Hpgogws below.
            Case hvacHeatSource.Hpeas
                hvacHeatSourceToString = "Heat pump (electric): air source"
            Case hvacHeatSource.Hpegws
                hvacHeatSourceToString = "Heat pump (electric): ground or water source"
            Case hvacHeatSource.Roomh
                hvacHeatSourceToString = "Room heater"
            Case hvacHeatSource.Dh
                hvacHeatSourceToString = "District heating"
            Case hvacHeatSource.Dgf
                hvacHeatSourceToString = "Direct gas firing"
            Case hvacHeatSource.Hpgoas
                hvacHeatSourceToString = "Heat pump (gas/oil): air source"
            Case hvacHeatSource.Hpgogws
                hvacHeatSourceToString = "Heat pump (gas/oil): ground or water source"
        End Select
    End Function

    ''' <summary>
    ''' Returns the Demand Cotrol Coefficient for a demand control type
    ''' </summary>
    Public Function DemandControlCoeffLookup(ByVal dcType As DemandControlType) As Double
        ' Unlike the text lookups, this function has no default assignment before the Select. Case
        ' Else guarantees that every path assigns a Double, so an unrecognised value still returns
        ' a number.
        Select Case dcType
            Case DemandControlType.None
                ' None returns 0.0, the same as Case Else, so a result of 0 cannot tell an
                ' explicit None apart from an unrecognised value.
                DemandControlCoeffLookup = 0.0#
            Case DemandControlType.ControlOccupancySensor
                ' The # suffix makes each literal a Double. The non-zero values rank gas sensor at
                ' 0.95, occupancy sensor at 0.85 and enhanced natural ventilation at 0.5.
                DemandControlCoeffLookup = 0.85#
            Case DemandControlType.ControlGasSensor
                DemandControlCoeffLookup = 0.95#
            Case DemandControlType.EnhancedNaturalVentilation
                DemandControlCoeffLookup = 0.5#
            ' This catches any DemandControlType value not named above, for example an integer
            ' converted to the enum, and returns 0.0 instead of leaving the result unassigned.
            Case Else
                DemandControlCoeffLookup = 0.0#
        End Select
    End Function

    ''' <summary>
    ''' The Cases here come in a different order from DemandControlCoeffLookup. That has no effect,
    ''' because each member matches exactly one Case. ControlOccupancySensor is labelled as control
    ''' by occupancy density.
    ''' </summary>
    Public Function DemandControlTypeToString(ByVal type As DemandControlType) As String
        ' An unmatched value returns "" here, whereas the coefficient lookup returns 0.0 for the
        ' same input. The two functions signal an unknown type in different ways.
        DemandControlTypeToString = ""
        Select Case type
            Case DemandControlType.None
                DemandControlTypeToString = "None"
            Case DemandControlType.ControlGasSensor
                DemandControlTypeToString = "Control based on gas sensor"
            Case DemandControlType.ControlOccupancySensor
                DemandControlTypeToString = "Control based on occupancy density"
            Case DemandControlType.EnhancedNaturalVentilation
                DemandControlTypeToString = "Enhanced natural ventilation"
        End Select
    End Function

    ''' <summary>
    ''' Returns a user friendly string describing a airFlowRegulationType
    ''' </summary>
    Public Function AirFlowRegulationTypeToString(ByVal type As AirFlowRegulationType) As String
        ' Only DamperControl and SpeedControl have text. Any other AirFlowRegulationType value
        ' returns "".
        AirFlowRegulationTypeToString = ""
        Select Case type
            Case AirFlowRegulationType.DamperControl
                AirFlowRegulationTypeToString = "Damper Control"
            Case AirFlowRegulationType.SpeedControl
                AirFlowRegulationTypeToString = "Speed Control"
        End Select
    End Function
End Module

''' <summary>
''' Converters from the HVAC enums to the fixed English labels used in compliance report text. None
''' of them has a Case Else, so a value without a Case comes back as an empty string instead of
''' throwing. A new enum member therefore prints blank until a Case is added for it.
''' </summary>
Public Module BRUKLFuncs
    ''' <summary>
    ''' The labels are string literals, not resource lookups, so they stay in English whatever the
    ''' UI language is.
    ''' </summary>
    Function hvacTypeToString(value As hvacType) As String
        ' Starts empty so that an unmatched value returns "" rather than Nothing.
        Dim s As String = ""
        ' Select Case compares enum values and runs only the first Case whose constant equals the
        ' argument. Each branch therefore sets s at most once, and no later Case can overwrite it.
        ' If two members ever shared a number, the later Case would never be reached.
        Select Case value
            Case hvacType.NHC
                ' Each label is a fixed literal, so changing its spelling or wording changes every
                ' report that prints this type. Nothing else in this module builds or parses these
                ' strings.
                s = "No Heating or Cooling"
            Case hvacType.Chuwr
                s = "Central heating using water: radiators"
            Case hvacType.Chuwc
                s = "Central heating using water: convectors"
            Case hvacType.Chuwfh
                s = "Central heating using water: floor heating"
            Case hvacType.Chuad
                s = "Central heating using air distribution"
            Case hvacType.Olrhf
                s = "Other local room heater - fanned"
            Case hvacType.Olrhu
                s = "Other local room heater - unfanned"
            Case hvacType.Urh
                s = "Unflued radiant heater"
            Case hvacType.Frh
                s = "Flued radiant heater"
            Case hvacType.Mrh
                s = "Multiburner radiant heaters"
            Case hvacType.Ffcah
                s = "Flued forced-convection air heaters"
            Case hvacType.Ufcah
                s = "Unflued forced-convection air heaters"
            Case hvacType.SdVAV
                s = "Single-duct VAV"
            Case hvacType.DdVAV
                s = "Dual-duct VAV"
            Case hvacType.IpcVAV
                s = "Indoor packaged cabinet (VAV)"
            Case hvacType.Fcs
                s = "Fan coil systems"
            Case hvacType.InductionSystem
                s = "Induction system"
            Case hvacType.Cvsffar
                s = "Constant volume system (fixed fresh air rate)"
            Case hvacType.Cvsvfar
                s = "Constant volume system (variable fresh air rate)"
            Case hvacType.Mhdcd
                s = "Multizone (hot deck/cold deck)"
            Case hvacType.Trcv
                s = "Terminal reheat (constant volume)"
            Case hvacType.Ddcv
                s = "Dual duct (constant volume)"
            Case hvacType.Ccpcbdv
                s = "Chilled ceilings or passive chilled beams and displacement ventilation"
            Case hvacType.Acb
                s = "Active chilled beams"
            ' The text for Wlhp is identical to the text hvacTypeCoolingToString gives for its own
            ' Wlhp member. The two enums are separate, so editing one label leaves the other
            ' unchanged, and the same system would then be worded two ways.
            Case hvacType.Wlhp
                s = "Water loop heat pump"
            ' The wording here is "Split or multi-split system", while the cooling converter uses
            ' "Split and multi-split air conditioners". The two functions are not linked, so
            ' neither text follows the other.
            Case hvacType.Smss
                s = "Split or multi-split system"
            Case hvacType.Srcs
                s = "Single room cooling system"
        End Select
        ' Example: hvacType.Acb returns "Active chilled beams". A hvacType value with no Case,
        ' such as one cast from an out-of-range integer, returns the empty string set at the top.
        Return s
    End Function
    ''' <summary>
    ''' Only the four members below have text. Every other enumPumpConfig value prints as an empty
    ''' string, so callers cannot tell an unset value from an unknown one by the result.
    ''' </summary>
    Function enumPumpConfigToString(value As enumPumpConfig) As String
        Dim s As String = ""
        Select Case value
            Case enumPumpConfig.CSP
                s = "Constant speed pumping"
            ' The three variable-speed labels share the prefix "Variable speed pumping with" and
            ' differ only in where the sensors sit. A report column that truncates text may
            ' therefore show them identically.
            Case enumPumpConfig.VSPSensorAcrossPump
                s = "Variable speed pumping with differential sensor across pump"
            Case enumPumpConfig.VSPSensorInSystem
                s = "Variable speed pumping with differential sensor in the system"
            Case enumPumpConfig.VSPMultipleSensorsInSystem
                s = "Variable speed pumping with multiple pressure sensors in the system"
        End Select
        Return s
    End Function
    ''' <summary>
    ''' The None member maps to the literal word "None", not to an empty string. An empty result
    ''' therefore always means an unlisted value.
    ''' </summary>
    Function enumPumpPowerToString(value As enumPumpPower) As String
        Dim s As String = ""
        Select Case value
            Case enumPumpPower.None
                s = "None"
            Case enumPumpPower.LTHWOnly
                s = "LTHW only"
            Case enumPumpPower.BothLTHWAndCHW
                s = "Both LTHW and CHW"
        End Select
        Return s
    End Function
    ''' <summary>
    ''' Labels follow a "Category - detail" pattern with a spaced hyphen. Boiler entries come in New
    ''' Build and Existing Building pairs for each fuel. Keeping both the pattern and the pairing
    ''' when adding a member keeps report text consistent.
    ''' </summary>
    Function hvacTypeHeatingToString(value As hvacTypeHeating) As String
        Dim s As String = ""
        Select Case value
            Case hvacTypeHeating.BNBNG
                s = "Boilers in New Build - Natural Gas"
            Case hvacTypeHeating.BNBLPG
                s = "Boilers in New Build - LPG"
            Case hvacTypeHeating.BNBO
                s = "Boilers in New Build - Oil"
            Case hvacTypeHeating.BEBNG
                s = "Boilers in Existing Building - Natural Gas"
            Case hvacTypeHeating.BEBLPG
                s = "Boilers in Existing Building - LPG"
            Case hvacTypeHeating.BEBO
                s = "Boilers in Existing Building - Oil"
            ' Four Warm Air Systems Cases follow, then four Radiant Heaters, three Heat Pumps, one
            ' CHP and two Electric (Primary) Heating. The prefix before the hyphen is the only
            ' grouping, because the enum itself is matched member by member.
            Case hvacTypeHeating.WASgfchwf
                s = "Warm Air Systems - gas-fired convection heater without a fan"
            Case hvacTypeHeating.WASgffafc
                s = "Warm Air Systems - gas-fired fan-assisted forced convection"
            Case hvacTypeHeating.WASdgffch
                s = "Warm Air Systems - direct gas-fired forced convection heater"
            Case hvacTypeHeating.WASoffc
                s = "Warm Air Systems - oil-fired forced convection"
            Case hvacTypeHeating.RHlu
                s = "Radiant Heaters - luminous (unflued)"
            Case hvacTypeHeating.RHnlu
                s = "Radiant Heaters - non-luminous(unflued)"
            Case hvacTypeHeating.RHnlf
                s = "Radiant Heaters - non-luminous (flued)"
            Case hvacTypeHeating.RHmbrh
                s = "Radiant Heaters - multi-burner radiant heaters"
            Case hvacTypeHeating.HPateage
                s = "Heat Pumps - all types except absorption and gas engine"
            Case hvacTypeHeating.HPahp
                s = "Heat Pumps - absorption heat pumps"
            Case hvacTypeHeating.HPgedhp
                s = "Heat Pumps - gas engine driven heat pumps"
            Case hvacTypeHeating.CHPat
                s = "CHP - all types"
            Case hvacTypeHeating.EPHb
                s = "Electric (Primary) Heating - boiler"
            Case hvacTypeHeating.EPHwa
                s = "Electric (Primary) Heating - warm air"

        End Select
        ' Example: hvacTypeHeating.HPahp returns "Heat Pumps - absorption heat pumps". The blank
        ' line before End Select holds no Case, so unmatched values still end here with the empty
        ' string.
        Return s
    End Function
    ''' <summary>
    ''' Three Direct Fired and three Indirect Fired labels cover the same three fuels in the same
    ''' order. They are followed by a single electric entry with no fuel suffix.
    ''' </summary>
    Function hvacTypeDHWToString(value As hvacTypeDHW) As String
        Dim s As String = ""
        Select Case value
            Case hvacTypeDHW.DFng
                s = "Direct Fired - natural gas"
            Case hvacTypeDHW.DFLPGf
                s = "Direct Fired - LPG-fired"
            Case hvacTypeDHW.DFof
                s = "Direct Fired - oil-fired"
            Case hvacTypeDHW.IFdhwbng
                s = "Indirect Fired (dedicated hot water boiler) - natural gas"
            Case hvacTypeDHW.IFdhwbLPGf
                s = "Indirect Fired (dedicated hot water boiler) - LPG-fired"
            Case hvacTypeDHW.IFdhwbof
                s = "Indirect Fired (dedicated hot water boiler) - oil-fired"
            Case hvacTypeDHW.EDHWH
                s = "Electric DHW Heaters"
        End Select
        Return s
    End Function
    ''' <summary>
    ''' Eight cooling types have text. The Wlhp label here is the same string hvacTypeToString
    ''' returns for hvacType.Wlhp, although the argument is a different enum.
    ''' </summary>
    Function hvacTypeCoolingToString(value As hvacTypeCooling) As String
        Dim s As String = ""
        Select Case value
            Case hvacTypeCooling.Pacsdt
                s = "Packaged air conditioners - single duct types"
            Case hvacTypeCooling.Pacot
                s = "Packaged air conditioners - other types"
            Case hvacTypeCooling.SmsaciVRF
                s = "Split and multi-split air conditioners (including VRF)"
            Case hvacTypeCooling.VCccwc
                s = "Vapour Compression cycle chillers - water cooled"
            Case hvacTypeCooling.VCccac
                s = "Vapour Compression cycle chillers - air cooled"
            Case hvacTypeCooling.Wlhp
                s = "Water loop heat pump"
            Case hvacTypeCooling.Acc
                s = "Absorption cycle chillers"
            Case hvacTypeCooling.GfVRFVRF
                s = "Gas-fired Variable Refierant Flow (VRF)"
        End Select
        Return s
    End Function
    ''' <summary>
    ''' There are twelve Cases: six New Buildings labels and six Existing Buildings labels whose
    ''' detail text matches in the same order, so the two halves differ only in their prefix. These
    ''' are the longest labels in the module, so report cells that print them need room for roughly
    ''' ninety characters.
    ''' </summary>
    Function hvacTypeFanToString(value As hvacTypeFan) As String
        Dim s As String = ""
        Select Case value
            Case hvacTypeFan.NBcmvihchr
                s = "New Buildings - central mech. ventilation including heating, cooling and heat recovery"
            Case hvacTypeFan.NBcmvhc
                s = "New Buildings - central mech. ventilation with heating and cooling"
            Case hvacTypeFan.NBaocs
                s = "New Buildings - all other central systems"
            Case hvacTypeFan.NBlvousora
                s = "New Buildings - local ventilation only units serving one room or area"
            Case hvacTypeFan.NBlvourasor
                s = "New Buildings - local ventilation only units remote from the area serving one room"
            Case hvacTypeFan.NBolufcurwa
                s = "New Buildings - other local units such as fan coil units (rating weighted average)"
            Case hvacTypeFan.EBcmvihchr
                s = "Existing Buildings - central mech. ventilation including heating, cooling and heat recovery"
            Case hvacTypeFan.EBcmvhc
                s = "Existing Buildings - central mech. ventilation with heating and cooling"
            Case hvacTypeFan.EBaocs
                s = "Existing Buildings - all other central systems"
            Case hvacTypeFan.EBlvousora
                s = "Existing Buildings - local ventilation only units serving one room or area"
            Case hvacTypeFan.EBlvourfasor
                s = "Existing Buildings - local ventilation only units remote from the area serving one room"
            Case hvacTypeFan.EBolusfcurwa
                s = "Existing Buildings - other local units such as fan coil units (rating weighted average)"
        End Select
        Return s
    End Function
    ''' <summary>
    ''' Renders ShellAssumedType as an answer: Yes gives "YES", No gives "NO" and NA gives "N/A".
    ''' </summary>
    Function ShellAssumedTypeToString(value As ShellAssumedType) As String
        ' Yes and No come back in capitals while NA gives "N/A". This casing differs from the
        ' mixed-case labels of the HVAC converters above.
        Dim s As String = ""
        Select Case value
            Case ShellAssumedType.NA
                s = "N/A"
            Case ShellAssumedType.Yes
                s = "YES"
            Case ShellAssumedType.No
                s = "NO"
        End Select
        ' Example: ShellAssumedType.No returns "NO" here, while ShellOrCoreToString turns the same
        ' value into "Core".
        Return s
    End Function
    ''' <summary>
    ''' This reads the same enum as ShellAssumedTypeToString but with different wording. Yes maps to
    ''' "Shell", No maps to "Core" and NA stays "N/A".
    ''' </summary>
    Function ShellOrCoreToString(value As ShellAssumedType) As String
        ' This function and ShellAssumedTypeToString switch on the same enum, so a member added to
        ' ShellAssumedType needs a Case in each of them. Adding it to only one leaves it blank in
        ' the other.
        Dim s As String = ""
        Select Case value
            Case ShellAssumedType.NA
                s = "N/A"
            Case ShellAssumedType.Yes
                s = "Shell"
            Case ShellAssumedType.No
                s = "Core"
        End Select
        Return s
    End Function
    ''' <summary>
    ''' Sixteen heat sources have text. The heat pumps are split by drive, electric or gas/oil, and
    ''' each drive has an air-source label and a ground-or-water-source label. These four Cases must
    ''' stay aligned if the wording changes.
    ''' </summary>
    Function hvacHeatSourceToString(value As hvacHeatSource) As String
        Dim s As String = ""
        Select Case value
            Case hvacHeatSource.LTHWb
                s = "LTHW boiler"
            Case hvacHeatSource.MTHWb
                s = "MTHW boiler"
            Case hvacHeatSource.HTHWb
                s = "HTHW boiler"
            Case hvacHeatSource.Ah
                s = "Air heater"
            Case hvacHeatSource.Ugwah
                s = "Unflued gas warm air heater"
            Case hvacHeatSource.Unitaryrh
                s = "Unitary radiant heater"
            Case hvacHeatSource.Radianth
                s = "Radiant heater"
            Case hvacHeatSource.Unfluedrh
                s = "Unflued radiant heater"
            Case hvacHeatSource.Dseh
                s = "Direct or storage electric heater"
            Case hvacHeatSource.Hpeas
                s = "Heat pump (electric): air source"
            Case hvacHeatSource.Hpegws
                s = "Heat pump (electric): ground or water source"
            Case hvacHeatSource.Roomh
                s = "Room heater"
            Case hvacHeatSource.Dh
                s = "District heating"
            Case hvacHeatSource.Dgf
                s = "Direct gas firing"
            Case hvacHeatSource.Hpgoas
                s = "Heat pump (gas/oil): air source"
            Case hvacHeatSource.Hpgogws
                s = "Heat pump (gas/oil): ground or water source"
        End Select
        Return s
    End Function

    ''' <summary>
    ''' Returns the coefficient for a demand control type. None and any type without its own Case
    ''' both return 0, so a 0 here does not show which of the two it was.
    ''' </summary>
    Function DemandControlCoeffLookup(dcType As DemandControlType) As Double
        ' Return leaves the function from inside each Case, so no local variable is needed, and
        ' the integer literal 0 widens to Double 0.0. Example: ControlGasSensor returns 0.95 and
        ' EnhancedNaturalVentilation returns 0.5.
        Select Case dcType
            Case DemandControlType.None
                Return 0
            Case DemandControlType.ControlOccupancySensor
                Return 0.85 'Should be in documentation
            Case DemandControlType.ControlGasSensor
                Return 0.95 'Should be in documentation
            Case DemandControlType.EnhancedNaturalVentilation
                Return 0.5 'Should be in documentation
            ' Unlisted types fall back to the same 0 as None rather than raising an error.
            Case Else
                Return 0
        End Select
    End Function
    ''' <summary>
    ''' The Case order differs from the lookup above. Matching is by value, so the order has no
    ''' effect on the result.
    ''' </summary>
    Function DemandControlTypeToString(type As DemandControlType) As String
        ' The four members with text here are exactly the four named in DemandControlCoeffLookup,
        ' so each of them has both a label and a coefficient. Any other member gives "" here and 0
        ' there.
        Dim s As String = ""
        Select Case type
            Case DemandControlType.None
                s = "None"
            Case DemandControlType.ControlGasSensor
                s = "Control based on gas sensor"
            ' The text for ControlOccupancySensor speaks of occupancy density, not of a sensor.
            ' Reports built from this function show that wording, not the member name.
            Case DemandControlType.ControlOccupancySensor
                s = "Control based on occupancy density"
            Case DemandControlType.EnhancedNaturalVentilation
                s = "Enhanced natural ventilation"
        End Select
        Return s
    End Function
    ''' <summary>
    ''' Only DamperControl and SpeedControl have text. Every other AirFlowRegulationType value
    ''' returns an empty string, in the same way as the other converters in this module.
    ''' </summary>
    Function AirFlowRegulationTypeToString(type As AirFlowRegulationType) As String
        Dim s As String = ""
        Select Case type
            Case AirFlowRegulationType.DamperControl
                s = "Damper Control"
            Case AirFlowRegulationType.SpeedControl
                s = "Speed Control"
        End Select
        Return s
    End Function
End Module

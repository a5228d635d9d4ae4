Imports System.Runtime.InteropServices
''' <summary>
''' Members take implicit values 0, 1 and 2 in declaration order. SerialiseEnum reads enums back
''' as the underlying integer. If this type is loaded that way, inserting or reordering members
''' changes what existing files mean.
''' </summary>
Public Enum HEPAFilterType
    HEPAFilterDefinedByActitity
    NoHEPAFilter
    HEPAFilter
End Enum

''' <summary>
''' These enumerations were taken from pump configuration list in A8
''' </summary>
Public Enum EnumPumpConfig

    ''' <summary>
    ''' Implicit values run 0 to 3 in declaration order, so CSP is 0. Add new members at the end
    ''' to keep stored integers stable.
    ''' </summary>
    CSP
    VSPSensorAcrossPump
    VSPSensorInSystem
    VSPMultipleSensorsInSystem

End Enum

''' <summary>
''' These enumerations were taken from dehumidification list in A11
''' </summary>
Public Enum DemandControlType
    None = 0
    ControlOccupancySensor = 1
    ControlGasSensor = 2
    EnhancedNaturalVentilation = 3
    ConstantVent = 4 ' 030's name
    PassiveStack = 5 ' 030's name
End Enum

Public Enum PVModuleType
    ''' <summary>
    ''' Numbering starts at 1, so a field of this type that is never assigned holds 0, which
    ''' matches no member. The same holds for PVOverShading and PVVentStrategy.
    ''' </summary>
    Unknown = 1
    MonoCrystallineSi = 2
    MultiCrystallineSi = 3
    MultiLayerThinFilmAmorphousSi = 4
    OtherThinFilmLayers = 5
    ThinFilmCuInGaSe2 = 6
    ThinFilmCdTe = 7
End Enum

Public Enum PVOverShading
    NoneOrVeryLittle = 1
    Modest = 2
    Significant = 3
    Heavy = 4
    Small = 5 ' 030's name
End Enum

Public Enum PVVentStrategy
    StrongOrForcedVent = 1
    ModerateVent = 2
    UnVent = 3
End Enum

Public Enum ResultCategoryType
    ''' <summary>
    ''' Explicit values run 0 to 18 without gaps. A new category needs the next free number, not
    ''' a reused one.
    ''' </summary>
    BoilerHeatingConsumption = 0
    CHPHeatingConsumption = 1
    CHPGeneratedElec = 2
    ChillerCoolingConsumption = 3
    HeatGroupDemand = 4
    CoolGroupDemand = 5
    DHWGroupDemand = 6
    ElecGroupDemand = 7
    PumpDemand = 8
    SHWGenerated = 9
    PVGenerated = 10
    TurbineGenerated = 11
    HeatingDemand = 12
    CoolingDemand = 13
    BoilerDHWConsumption = 14
    CHPDHWConsumption = 15
    TankTemperature = 16
    CHPCoolingConsumption = 17
    FuelGroupDemand = 18
    ResultCatFanElectricity = 19 ' 030's name
    SpaceCooling = 21 ' 043's name
    DomesticHotWater = 22 ' 043's name
    DistBoundaryHeatingPositive = 26 ' 043's name
    DistBoundaryCoolingPositive = 27 ' 043's name
    DistBoundaryDHWPositive = 28 ' 043's name
    FanGroup = 30 ' 043's name
    DHWDemand = 31 ' 043's name
    SpaceHeating = 32 ' 043's name
    DirectHeating = 33 ' 043's name
    TankStorageLoss = 34
End Enum

Public Enum enumPumpPower
    None = 0
    LTHWOnly = 1
    BothLTHWAndCHW = 2
    BATHS_CATA = 3 ' 030's name
    CENTRALSUPPLY = 4 ' 030's name
    DCV_NV = 5 ' 030's name
    LOW_PRESSURE = 6 ' 030's name
    NAV = 7 ' 030's name
    STANDARD = 8 ' 030's name
    TERMINALFAN = 9 ' 030's name
    Naturally_Ventilated = 10 ' 043's name
    Mechanically_Ventilated = 11 ' 043's name
    Mechanically_Ventilated_With_Heat_Recovery = 12 ' 043's name
End Enum

Public Enum AirFlowRegulationType
    DamperControl = 0
    SpeedControl = 1
    OnOffOrElectric = 2 ' 030's name
    constantAirFlow = 3 ' 030's name
End Enum

Public Enum TankInsulation
    UninsulatedVessel = 0
    LooseJacketOfInsulation = 1
    FactoryFittedInsulation = 2
End Enum

Public Enum ShellAssumedType
    'Not Assumed There Is Plant From DB_HVAC, The Rest Are For DefinedBySync With Construction Data
    NA = 0
    Yes = 1
    No = 2
    NonShellAssumed = 3 ' 030's name
    SAT_STANDARD_FABRIC = 4 ' 030's name
    Core = 5 ' 043's name
    Shell = 6 ' 043's name
    CoreShell = 7 ' 043's name
End Enum

Public Enum HvacType
    ''' <summary>
    ''' Only the first value is explicit and the rest count up by one. So SingleDuctVAV is 12
    ''' and ChilledCeilingOrPassiveChilledBeamsMixingVent is 28. Adding a member anywhere but
    ''' the end renumbers every later one.
    ''' </summary>
    NoHeatingOrCooling = 0
    CentralHeatingUsingWaterRadiators
    CentralHeatingUsingWaterConvectors
    CentralHeatingUsingWaterFloorHeating
    CentralHeatingUsingAirDistribution
    OtherLocalRoomHeaterFanned
    OtherLocalRoomHeaterUnfanned
    UnfluedRadiantHeater
    FluedRadiantHeater
    MultiburnerRadiantHeaters
    FluedForcedConvectionAirHeaters
    UnfluedForcedConvectionAirHeaters
    SingleDuctVAV
    DualDuctVAV
    IndoorPackagedCabinetVAV
    Fancoil
    InductionSystem
    ConstantVolumeSystemFixedFreshAirRate
    ConstantVolumeSystemVariableFreshAirRate
    MultizoneHotDeckColdDeck
    TerminalReheatConstantVolume
    DualDuctConstantVolume
    ChilledCeilingOrPassiveChilledBeamsDisplacementVent
    ActiveChilledBeams
    WaterLoopHeatPump
    SplitOrMultiSplitSystem
    SingleRoomCoolingSystem
    VariableRefrigerantFlow
    ChilledCeilingOrPassiveChilledBeamsMixingVent
    htAirHeat ' 030's name
    htElectricResistance ' 030's name
    htMEV4 ' 030's name
    htWarmAir ' 030's name
End Enum
Public Enum hvacHeatSource
    LTHWb = 0
    MTHWb = 1
    HTHWb = 2
    Ah = 3
    Ugwah = 4
    Unitaryrh = 5
    Radianth = 6
    Unfluedrh = 7
    Dseh = 8
    Hpeas = 9
    Hpegws = 10
    Roomh = 11
    Dh = 12
    Dgf = 13
    Hpgoas = 14
    Hpgogws = 15
End Enum

Public Enum hvacTypeHeating
    ''' <summary>
    ''' Values are sparse, with gaps between the listed numbers. Enum.ToObject accepts any
    ''' integer, so a number such as 4 read from a file becomes an unnamed value rather than an
    ''' error.
    ''' </summary>
    NoHeatingNoEquivalentSystem = 0
    BNBNG = 1           'Balanced-flue boiler natural gas
    BNBLPG = 2          'Balanced-flue boiler LPG
    BNBO = 3            'Balanced-flue boiler oil
    WASgffafc = 7       'Warm air supply gas-fired fan assisted flue case 81-100 kw
    WASdgffch = 9       'Warm air supply dual gas-fired fan assisted flue case 101-200
    WASoffc = 10        'Warm air supply oil-fired fan assisted flue case 56-100
    RHlu = 11           'Luminous radiant heating
    RHnlu = 12          'Non-luminous fan heating
    RHnlf = 13          'Other non luminous fanned heating systems
    RHmbrh = 14         'Multiburner radiant heating
    HPateage = 15       'Air to air electric heat pumps
    HPahp = 16          'Air to air heat pump
    HPgedhp = 17        'Ground or water source electric heat pump system
    BNBB = 48           'Balanced-flue boiler biomass
    WASLPG = 50         'Warm air supply using LPG
    ''' <summary>
    ''' -1111 and -5555 also appear in the cooling, fan, heat-recovery and hot-water enums
    ''' below.
    ''' </summary>
    NoHeatingAssociated = -1111 '  For system entirely Dhw
    NoEquivalentSystem = -5555   ' for slave systems
End Enum

Public Enum hvacTypeCooling
    NoCoolingNoEquivalentSystem = 0

    'Secondary Chiller  
    Pacsdt = 28 '(Packaged Cooling System Diluted Or Tower Cooled)
    Pacot = 29 '(Packaged Cooling System Other)
    Wlhp = 33
    Acc = 34
    'FloorVRF
    GfVRFVRF = 35

    SMSAC = 58
    VRFS = 59
    VCCCWCLessEqual750 = 60  'Ventilation Cooling Centrifugal Compressor Water Cooled Less Than Equal 750 Kw
    VCCCWCGreater750 = 61 'Ventilation Cooling Centrifugal Compressor Water Cooled Greater Than Equal 750 Kw
    VCCCACLessEqual750 = 62 'Ventilation Cooling Centrifugal Compressor Air Cooled Less Than Equal 750 Kw
    VCCCACGreater750 = 63 'Ventilation Cooling Centrifugal Compressor Air Cooled Greater Than Equal 750 Kw
    NoCoolingAssociated = -1111
    '   For slave systems
    NoEquivalentSystem = -5555
End Enum
Public Enum hvacTypeFan
    NoCentralMechVentNoEquivalentSystem = 0
    NBcmvhc = 37 'Natural Ventilation Central Mechanical ventilation Heat Pump
    NBaocs = 38 'Natural Ventilation Air Or Carbon Monoxide Sensor
    NBcmvho = 64 'Natural Ventilation Central Mechanical ventilation Heat Pump
    NoCentralMechVentAssociated = -1111
    'Not Handled Cases For LBHDHP For LCHCDHP Use The Hvac System Sets Valve
    'For Slave Systems
    NoEquivalentSystem = -5555
End Enum
Public Enum hvacTypeHeatRec
    NoHeatRecNoEquivalentSystem = 0
    PHE = 78 'Plate Heat Exchanger
    HP = 79 'Heat Pump
    TW = 80 'Thermal Wheel
    RAC = 81 'Run Around Coils
    NoHeatRecAssociated = -1111
    NoEquivalentSystem = -5555
End Enum

Public Enum hvacTypeDHW
    NoWaterHeatingNoEquivalentSys = 0
    DFng = 21 'Direct Fired In Cylinder Natural Gas
    DFLPGf = 22 'Direct Fired In Cylinder LPG
    DFof = 23 'Direct Fired In Cylinder Oil
    IFdhwbng = 24 'Indirect Fired Domestic Hot Water Boiler Natural-Gas
    IFdhwbLPGf = 25 'Indirect Fired Domestic Hot Water Boiler LPG
    IFdhwbof = 26 'Indirect Fired Domestic Hot Water Boiler Oil
    EDHWH = 27 'Electric DHW Heater
    ''' <summary>
    ''' HP is 57 here but 79 in hvacTypeHeatRec, so the two members do not share an integer.
    ''' </summary>
    HP = 57 'For Heat Pump
    ''' <summary>
    ''' Here -1111 names a specific system, unlike the "no system associated" members with the
    ''' same number in the sibling enums.
    ''' </summary>
    WHpbHVACSys = -1111 'For A System Containing Heat Pump At Primary And Pump Dhw At Secondary
    'For Slave Systems
    NoEquivalentSys = -5555
End Enum

''' <summary>
''' Unlike the other system-type enums, this one has no -1111 or -5555 member.
''' </summary>
Public Enum hvacTypeZoneFan
    NoZonalAirDistributionNoEquivalentSystem = 0
    NBlsevssa = 39       'Natural Ventilation Local Supply Extract Ventilation System Supply Air
    NBzssfrz = 40       'Natural Ventilation Zonal Supply System Flow Regulated Zone
    NBzesfrz = 65       'Natural Ventilation Zonal Extract System Flow Regulated Zone
    NBzsevsrzhhr = 66       'Natural Ventilation Zonal Supply And Extract Ventilation System Regulated Zone With Heat Recovery
    NBlsevssahhr = 67       'Natural Ventilation Local Supply And Extract Ventilation System Supply Air With Heat Recovery
    NBolvu = 68       'Natural Ventilation Openings Low Velocity Displacement Type
    NBfatVAVu = 69     'Natural Ventilation Fan Assisted Terminal Variable Air Volume Unit
    NBfcu = 70      'Natural Ventilation Fan Coil Unit
    NBzesfrzgf = 85
End Enum

''' <summary>
''' Hidden from COM even when other types in the assembly are exposed.
''' </summary>
<ComVisible(False)>
Public Interface IAddNew
    ReadOnly Property AddNew As Boolean
End Interface

''' <summary>
''' Inheriting IXmlSerialise lets fuel sources be loaded through the same Serialise calls as any
''' other model object.
''' </summary>
Public Interface IFuelSource
    Inherits IXmlSerialise

    ReadOnly Property AlreadyExported() As Boolean
    ReadOnly Property CO2Factor() As Double
    ReadOnly Property MonthlyCO2Factors As Double()
    ReadOnly Property AnnualPEFactor() As Double
    ReadOnly Property MonthlyPEFactors() As Double()
    ReadOnly Property GUID() As String
    ReadOnly Property Name() As String
    ReadOnly Property Type() As tpdxEnums.FuelType
    Property TPDObject() As TPD.FuelSource
    Property PowerFactorCorrection() As Double
    Sub Export(ByVal ec As TPD.EnergyCentre)
    Function Clone() As IFuelSource
    Sub SetCustomCO2Factor(ByVal factor As Double)
    Sub SetCustomPEFactor(ByVal factor As Double)
End Interface

''' <summary>
''' Implementations receive a wrapper whose Type says which direction is running, and
''' XmlWrapperReader reports WRType.Read. On read, a missing attribute leaves the field
''' unchanged, so defaults must be set before Serialise is called.
''' </summary>
<ComVisible(False)>
Public Interface IXmlSerialise
    Sub Serialise(ByVal node As XmlWrapper)

End Interface

''' <summary>
''' File version
''' </summary>
Public Enum FileVersionEnum

    ''' <summary>
    ''' Files older than 9.2.0; -1 keeps the stored numbers of the members below.
    ''' </summary>
    v9_0_0 = -1

    ''' <summary>
    ''' References as 9.2.0
    ''' </summary>
    v9_2_0

    ''' <summary>
    ''' References as 9.2.1
    ''' </summary>
    v9_2_1

    ''' <summary>
    ''' References as 9.2.1.1
    ''' </summary>
    v9_2_1_1

    ''' <summary>
    ''' References as 9.2.1.2
    ''' </summary>
    v9_2_1_2

    ''' <summary>
    ''' References as 9.2.4 (special non official release for Part F work)
    ''' </summary>
    v9_2_4

    ''' <summary>
    ''' References as 9.2.5
    ''' </summary>
    v9_2_5

    ''' <summary>
    ''' References as 9.4.2
    ''' </summary>
    v9_4_2

End Enum

''' <summary>
''' NCM Standard to use in calculations
''' </summary>
Public Enum NCMVersionNo
    ''' <summary>
    ''' NCM version 4.0
    ''' </summary>
    vNCM4_0

    ''' <summary>
    ''' NCM version 4.1
    ''' </summary>
    vNCM4_1
    ''' <summary>
    ''' Has no initializer, so it takes 2, one past vNCM4_1 at 1, which itself follows vNCM4_0 at 0;
    ''' a member inserted above it would change this stored number.
    ''' </summary>
    ncm70
End Enum

''' <summary>
''' Members take 0 to 4 in declaration order, so Residential is what an unset field of this type
''' holds; Industrial and IndustrialAndStorage are separate values, not aliases.
''' </summary>
Public Enum BuildingUseType
    Residential
    PlacesOfAssemblyOfficeShop
    IndustrialAndStorage
    Industrial
    Non_Res
End Enum

''' <summary>
''' Values run 0 to 15 in order: the four office types are 0 to 3 and Laboratory is 15. Dwelling (8)
''' and Dwellings (12) are distinct values, as are Hospital (6) and Hospital_Clinic (14), so a test
''' against one never matches the other.
''' </summary>
Public Enum CIBSEBuildingUseType
    OfficeType1
    OfficeType2
    OfficeType3
    OfficeType4
    Factory
    School
    Hospital
    Hotel
    Dwelling
    Library_Museums_Galleries
    Office
    Retail
    Dwellings
    PrisonLivingUnit
    Hospital_Clinic
    Laboratory
End Enum

''' <summary>
''' The first block numbers itself by position, from 0 for OfficeType1_1Storey_250m2 to 37 for
''' Dwelling_AptmtsStoreys6to10_80m2pfl, and every later member sets an explicit number in that same
''' range, so each value has two names. For example School_1Storey_500m2 and CIBSEBS_Libr_Small are
''' both 22 and compare equal; ToString or Enum.GetName on such a value may return either name, so
''' compare values rather than names.
''' </summary>
Public Enum CIBSEBuildingSizeType
    OfficeType1_1Storey_250m2
    OfficeType1_2Storey_500m2
    OfficeType1_4Storey_2000m2
    OfficeType1_6Storey_3000m2
    OfficeType2_2Storey_500m2
    OfficeType2_2Storey_1000m2
    OfficeType2_4Storey_2000m2
    OfficeType2_8Storey_4000m2
    OfficeType3_2Storey_2000m2
    OfficeType3_4Storey_4000m2
    OfficeType3_6Storey_6000m2
    OfficeType3_8Storey_8000m2
    OfficeType4_lt2Storey_1000m2pfl
    OfficeType4_lt4Storey_1000m2pfl
    OfficeType4_lt8Storey_1000m2pfl
    OfficeType4_lt12Storey_1000m2pfl
    OfficeType4_lt16Storey_1000m2pfl
    OfficeType4_lt20Storey_1000m2pfl
    Factory_500m2
    Factory_1500m2
    Factory_5000m2
    Factory_10000m2
    School_1Storey_500m2
    School_1Storey_1000m2
    School_2Storey_1000m2pfl
    School_3Storey_1000m2pfl
    Hospital_lt2Storey_500m2pfl
    Hospital_lt4Storey_1000m2pfl
    Hospital_lt8Storey_1000m2pfl
    Hospital_lt12Storey_1000m2pfl
    Hotel_1Storey_600m2pfl
    Hotel_2Storey_600m2pfl
    Hotel_5Storey_600m2pfl
    Hotel_10Storey_600m2pfl
    Dwelling_1Storey_80m2pfl
    Dwelling_2Storey_80m2pfl
    Dwelling_AptmtsStoreys1to5_80m2pfl
    Dwelling_AptmtsStoreys6to10_80m2pfl
    ' 004's names for the same 38 sizes (the rows of the air permeability table), numbered as its air permeability page lists them
    CIBSEBS_Libr_Small = 22
    CIBSEBS_Libr_MedDer = 23
    CIBSEBS_Libr_MedAbvLn_Lst = 24
    CIBSEBS_Libr_MedAbvLn_Fst = 25
    CIBSEBS_Office_NatVent = 26
    CIBSEBS_Office_DblSded = 27
    CIBSEBS_Office_Cellular = 28
    CIBSEBS_Office_OpenPlan = 29
    CIBSEBS_Retail_Shop = 30
    CIBSEBS_Retail_ExclShop = 31
    CIBSEBS_Retail_SupMarket = 32
    CIBSEBS_Retail_Storage = 33
    CIBSEBS_School_LowRise = 34
    CIBSEBS_School_HighRise = 35
    CIBSEBS_School_MMF = 36
    CIBSEBS_School_Class = 37
    ''' <summary>
    ''' Numbering restarts here at 0, so CIBSEBS_DwelDetSmall shares its value with
    ''' OfficeType1_1Storey_250m2, which is also what an unset field of this type holds.
    ''' </summary>
    CIBSEBS_DwelDetSmall = 0
    CIBSEBS_DwelDetLarge = 1
    CIBSEBS_DwelAttachedTer = 2
    CIBSEBS_DwelCorner = 3
    CIBSEBS_PrisLU_NoEntLobby = 4
    CIBSEBS_PrisLU_SinEntLobby = 5
    CIBSEBS_PrisLU_DblEntLobby = 6
    CIBSEBS_PrisLU_TwoEntLobbies = 7
    CIBSEBS_HospClin_Nur1stFloor = 8
    CIBSEBS_HospClin_NurUpperFloor = 9
    CIBSEBS_HospClin_TheatsClinics = 10
    CIBSEBS_HospClin_Diagnostic = 11
    CIBSEBS_Hotel_3Star = 12
    CIBSEBS_Hotel_3StarSuite = 13
    CIBSEBS_Hotel_5Star = 14
    CIBSEBS_Hotel_5StarSuite = 15
    CIBSEBS_Hotel_5StarFlat = 16
    CIBSEBS_Hotel_5StarRoom = 17
    CIBSEBS_Lab_OneCol = 18
    CIBSEBS_Lab_TwoCol = 19
    CIBSEBS_Lab_ThreeCol = 20
    ''' <summary>
    ''' Ends the explicit list at 21; with 22 to 37 taken above, the 38 explicit names cover each of
    ''' 0 to 37 exactly once.
    ''' </summary>
    CIBSEBS_Lab_FourCol = 21
End Enum

''' <summary>
''' Values 0 to 5 in declaration order, so Other is the default of an unset field.
''' </summary>
Public Enum BuildingCategoryType
    Other
    ShellFitOut
    Extensions
    dwelling
    office
    WS_Industrial
End Enum

''' <summary>
''' Numbered 0 to 3 in order, with EnglandAndWalesBuildingRegulationsPartL as the default.
''' </summary>
Public Enum BuildingRegulationType
    EnglandAndWalesBuildingRegulationsPartL
    ScottishBuildingRegulations
    NorthernIrelandBuildingRegulations
    RepublicOfIrelandBuildingRegulations
End Enum

''' <summary>
''' England (4) and Wales (5) are separate from EnglandAndWales (0), so a check for EnglandAndWales
''' catches neither of them; the enum is not declared as flags.
''' </summary>
Public Enum CountryType
    EnglandAndWales
    Scotland
    NorthernIreland
    RepublicOfIreland
    England
    Wales
End Enum

''' <summary>
''' Unknown is 0 and so is what a field of this type holds before it is set; the fourteen cities
''' follow as 1 to 14.
''' </summary>
Public Enum WeatherFileEnum
    Unknown
    Belfast
    Birmingham
    Cardiff
    Edinburgh
    Glasgow
    Leeds
    London
    Manchester
    Newcastle
    Norwich
    Nottingham
    Plymouth
    Southampton
    Swindon
End Enum

''' <summary>
''' APD Types, basically control types.
''' </summary>
Public Enum APDType
    ''' <summary>
    ''' None is 0, the value of an unset field, and the twelve other members follow as 1 to 12 in
    ''' declaration order.
    ''' </summary>
    None
    AutoOn_Dimmed
    AutoOn_AutoOff
    ManualOn_Dimmed
    ManualOn_AutoOff
    Basic
    HighFrequencyWindow
    ArchetypePublic
    ArchetypePublicEnhanced
    ArchetypePrivate
    doorentry
    entryexit
    walkthrough
End Enum

Public Enum BuildingElementType
    ''' <summary>
    ''' Unassigned is 0, so an element whose type was never set reads as Unassigned; the fourteen
    ''' element kinds are 1 to 14.
    ''' </summary>
    Unassigned
    ExternalWalls
    CurtainWalling
    Windows
    ExposedAndGroundFloors
    Roof
    Rooflights
    RoofWindows
    InternalWalls
    InternalWindows
    InternalFloors
    PedestrianDoors
    DisplayWindows
    VehicleAccessDoors
    HighUsageEntranceDoors
End Enum

Public Enum DemandType
    ''' <summary>
    ''' Heating to Lighting are 0 to 5 and cvhc is 6; an unset field reads as Heating, not as a
    ''' missing demand.
    ''' </summary>
    Heating
    Cooling
    DHW
    Auxiliary
    Equipment
    Lighting
    cvhc
End Enum

''' <summary>
''' LampTypes for DesignData class
''' </summary>
Public Enum ZoneLampType
    ''' <summary>
    ''' UserDefined is 0 and the default; the other thirty lamp kinds run 1 to 30 in declaration
    ''' order, so adding a member anywhere but the end renumbers those after it.
    ''' </summary>
    UserDefined
    LED
    Tungsten
    FluorCompact
    T12FluorHaloLow
    T8FluorHaloLow
    T8FluorHaloHigh
    T8FluorTriHigh
    MetalHalide
    HPMercury
    HPSodium
    T5FluorTriHigh
    FluorNoDetails
    Other
    Fluorescent
    TungstenFLV
    TungstenGLS
    TungstenHalogen
    InductionLampsLT
    LP
    OLED
    fli
    tfhf
    tfhf26
    tfhfled
    tfhfscot
    tfhfwhite
    tfhfwarm
    tfoled
    tfot
    tft8hf
End Enum

Public Enum DaylightControlType
    ''' <summary>
    ''' None is 0 and the default; the nine control kinds follow as 1 to 9.
    ''' </summary>
    None
    Manual
    PhotocellOnOff
    PhotocellDimming
    PhotoCell
    ManualSwitchingAUTO
    ManualSwitchingNONAUTO
    Daylight
    Absence
    AbsenceDaylight
End Enum

Public Enum LitType
    ''' <summary>
    ''' No_Lit is 0, Side_Lit 1 and Roof_Lit 2; ActivityData relies on these numbers when it turns
    ''' an integer argument into this type.
    ''' </summary>
    No_Lit
    Side_Lit
    Roof_Lit
End Enum

''' <summary>
''' ResultComponentType that will be owning the given resultDatum
''' </summary>
Public Enum ResultComponentType
    ''' <summary>
    ''' Unassigned is 0 and the other members take 1 to 10; the blank line does not affect
    ''' numbering, so dhwgen is 6 and solarhw is 10.
    ''' </summary>
    Unassigned
    PVPanel
    Turbine
    Pump
    Fan
    CHP

    dhwgen
    auxiliary
    gensystem
    solardhw
    solarhw
End Enum

''' <summary>
''' ResultTimeStepType for a resultDatum
''' </summary>
Public Enum ResultTimeStepType

    ''' <summary>
    ''' Hourly is 0, so an unset time step reads as hourly; the members ascend with period length up
    ''' to Annual at 4.
    ''' </summary>
    Hourly
    Daily
    Weekly
    Monthly
    Annual

End Enum

Public Enum epcBuildingEnvironment
    ''' <summary>
    ''' Numbered 0 to 5 in order, with HeatingandNaturalVentilation as the default.
    ''' </summary>
    HeatingandNaturalVentilation
    HeatingandMechanicalVentilation
    AirConditioning
    MixedModewithNaturalVentilation
    MixedModewithMechanicalVentilation
    Unconditioned
End Enum

Public Enum epcAnalysis
    ACTUAL
    NOTIONAL
    REFERENCE
    TYPICAL
End Enum

Public Enum epcContextType
    ParticularBuilding
    RepresentativeUnit
End Enum

Public Enum epcAirConInspection
    ''' <summary>
    ''' DONT_KNOW is 0 and the default, so an unset answer reads as not known rather than as no.
    ''' </summary>
    DONT_KNOW
    YES_INSPECTION_COMPLETED
    YES_INSPECTION_COMMISSIONED
    NO_INSPECTION_COMPLETED_OR_COMMISSIONED
    NOT_RELEVANT
End Enum

Public Enum epcAirConKw
    ''' <summary>
    ''' EXACT is 0 and the default; AIR_CON_KW_0 is the last value, 4.
    ''' </summary>
    EXACT
    BELOW_12KW
    BETWEEN_12KW_AND_250KW
    GREATER_THAN_250KW
    AIR_CON_KW_0
End Enum

Public Enum epcAirConInstalled
    ''' <summary>
    ''' The brackets only escape the identifier; the member is still named NO and is 0, the default,
    ''' followed by YES at 1 and UNKNOWN at 2.
    ''' </summary>
    [NO]
    YES
    UNKNOWN
End Enum

Public Enum epcType
    EnglandandWales
    Scottish
    NorthernIreland

End Enum

Public Enum epcLanguage
    ENGLISH
    WELSH
End Enum

Public Enum epcYesNo
    ''' <summary>
    ''' YES is 0, so an unset field of this type reads as YES.
    ''' </summary>
    YES
    NO
End Enum

Public Enum epcNOSLevel
    ''' <summary>
    ''' Undefined is 0, then Level3 to Level5 are 1 to 3, two below the digit in each name;
    ''' epcQualifications instead starts NOS3 at 0.
    ''' </summary>
    Undefined
    Level3
    Level4
    Level5
End Enum

Public Enum epcQualifications
    NOS3
    NOS4
    NOS5
End Enum

Public Enum epcRestrictedAccessXml
    NoRestriction
    NoAccessAllowed
End Enum

Public Enum epcPayBack
    ''' <summary>
    ''' epcLONG is 0, MEDIUM 1, epcSHORT 2 and UNKNOWN 3, so ordering by value does not follow
    ''' length.
    ''' </summary>
    epcLONG
    MEDIUM
    epcSHORT
    UNKNOWN
End Enum

Public Enum epcStandard
    Good
    Fair
    Poor
    NotApplicable
End Enum

Public Enum epcSC
    USER
    CALC
    Unknown
End Enum

Public Enum epcSave
    GOOD
    FAIR
    POOR
    UNKNOWN
End Enum

Public Enum epcTransactionType
    ''' <summary>
    ''' Each value is fixed by an initializer, so reordering these lines leaves every stored number
    ''' as it is.
    ''' </summary>
    MandatoryIssueMarketedSale = 0
    MandatoryIssueNonMarketedSale = 1
    MandatoryIssuePropertyOnConstruction = 2
    MandatoryIssuePropertyToLet = 3
    VoluntaryReIssue = 4
    Voluntary = 5
    MandatoryIssueDisplayInPublicBuilding = 6
End Enum

Public Enum epcRelPartDisc
    ''' <summary>
    ''' NOT_RELATED is 0 and the default; PREVIOUS_RELATION is 11.
    ''' </summary>
    NOT_RELATED
    RELATIVE_OF_OWNER
    RELATIVE_OF_PROFESSIONAL
    INDIRECT_RELATION
    OCCUPIER
    OWNER_OR_DIRECTOR
    EMPLOYED_BY_ORG
    FINANCIAL_INTEREST
    EMPLOYED_BY_OWNER
    CONTRACTED_FOR_ENERGY_ASSESSMENT
    CONTRACTED_FOR_OTHER
    PREVIOUS_RELATION
End Enum

Public Enum epcIndexType
    AssetRating
    OperationalRating
End Enum

Public Enum epcFuelType
    ''' <summary>
    ''' OTHER is 0 and the default, so an unset fuel reads as OTHER; DISTRICT_HEATING is 13.
    ''' </summary>
    OTHER
    NATURAL_GAS
    LPG
    BIOGAS
    OIL
    COAL
    ANTHRACITE
    SMOKELESS_FUEL
    DUAL_FUEL
    BIOMASS
    GRID_SUPPLIED_ELEC
    GRID_DISPLACED_ELEC
    WASTE_HEAT
    DISTRICT_HEATING
End Enum

Public Enum epcRenewableMain
    FROM_CALC
    OTHER_NON_CALC
End Enum

Public Enum epcRecSource
    CALC_IN
    USER_IN
    USER_OUT
    CONSULTANT
End Enum

Public Enum epcImpact
    HIGH
    MEDIUM
    LOW
    UNKNOWN
End Enum

Public Enum epcRecommendationType

    ''' <summary>
    ''' The explicit values 0 to 9 equal the numbers that position would give, but they stay fixed
    ''' if members are inserted or reordered.
    ''' </summary>
    Heating = 0
    Cooling = 1
    HotWater = 2
    Lighting = 3
    Renewables = 4
    Overheating = 5
    Envelope = 6
    FuelSwitching = 7
    Auxiliary = 8
    Other = 9

End Enum

Public Enum epcRecommendationCode
    ''' <summary>
    ''' User is 0, and the codes count on from 1 through the group comments, which add no values:
    ''' EPC_C1 is 1, EPC_W1 4, EPC_E1 8, EPC_F1 16, EPC_H1 22, EPC_L1 30, EPC_V1 37, EPC_R1 38,
    ''' oa2HuaExpand 43 and ONO 85.
    ''' </summary>
    User

    'Lighting
    EPC_C1
    EPC_C2
    EPC_C3

    'heating
    EPC_W1
    EPC_W2
    EPC_W3
    EPC_W4

    'electricity
    EPC_E1
    EPC_E2
    EPC_E3
    EPC_E4
    EPC_E5
    EPC_E6
    EPC_E7
    EPC_E8

    'Further work
    EPC_F1
    EPC_F2
    EPC_F3
    EPC_F4
    EPC_F5
    EPC_F6

    'Policy
    EPC_H1
    EPC_H2
    EPC_H3
    EPC_H4
    EPC_H5
    EPC_H6
    EPC_H7
    EPC_H8

    'low carbon
    EPC_L1
    EPC_L2
    EPC_L3
    EPC_L4
    EPC_L5
    EPC_L6
    EPC_L7

    EPC_V1

    'Renewables
    EPC_R1
    EPC_R2
    EPC_R3
    EPC_R4
    EPC_R5

    ''' <summary>
    ''' These members continue the implicit numbering at 43, so inserting a code anywhere above
    ''' shifts each of them.
    ''' </summary>
    oa2HuaExpand
    oa2bHuaZoneControl
    oa2cHeatPump
    oa2dChillerSystem
    oa2eHeatRecovery
    oa2fBoilerControls
    oa2gHeatingControls
    oa2hWarmAirControls
    oa3eChillerUpgrade
    oa3tfLodsAirCooling
    oa3ghLodsDehumidification
    oa4aLodsHeatExchange
    oa4bLodsPipeInsulation
    oa4cLodsRecirculation
    oa4dLodsAcuCooling
    oaNaSpaceHeating
    oaNaSpaceCooling
    oaNaHotWater
    oaNaLodsGen
    oaNaHighEffSpaceHeating
    oaNaHighEffSpaceCooling
    oaNaHighEffHotWater
    oa6aOtherRenewablePower
    oa6bOtherRenewableHeating
    oa6cRoofMPV
    oa6fGroundSource3zoneHP
    oa6gAirSource3zoneHP
    oa37bAuditDomesticHighTemperatures
    oa7aFloor
    oa7bExtWall
    oa7cRoof
    oa7dSkylight
    oa7eIntWall
    oa7fWall
    oa7gZeroCarbon
    oa7hZeroCarbon
    oa7iElecTariffLow
    oa7iElecTariffMedium
    oa7iElecTariffHigh
    oa7jHVACFuel
    oa7kClimate
    oa7lFuelSwitchOtherTariffs
    ONO
End Enum

Public Enum epcRefObjectType
    WHOLE_BUILDING
    HVAC_SYSTEM
    DHW_GENERATOR
    SECTION_1
End Enum

''' <summary>
''' GetProfile codes of the internal gain profiles that the generation sets.
''' </summary>
Public Enum eGains
    ''' <summary>
    ''' The numbers are explicit and not consecutive (7, 10 and 11), so a member's value is the code
    ''' itself and cannot be derived from its position.
    ''' </summary>
    eInfiltration = 7
    eAHU = 10
    eTransientVentilation = 11
End Enum

''' <summary>
''' GetProfile codes of the thermostat profiles: upper and lower limit.
''' </summary>
Public Enum eThermostatProfile
    ''' <summary>
    ''' eHTC is 1 and eCTC is 2; no member is 0, so an unset field of this type matches neither.
    ''' </summary>
    eHTC = 1
    eCTC = 2
End Enum

''' <summary>
''' GetProfile codes of the profiles that the UK regulation functions read and write.
''' </summary>
Public Enum UKBRProfileType
    ''' <summary>
    ''' Explicit codes 2, 8, 9 and 10; 0 names no member, so an unset field holds a value outside
    ''' the list.
    ''' </summary>
    UKBRProfile_InternalTemperature = 2
    UKBRProfile_Ventilation = 8
    UKBRProfile_Lighting = 9
    UKBRProfile_Occupancy = 10
End Enum

Public Enum circuitType

    ''' <summary>
    ''' Heating is 0 through CHP at 3.
    ''' </summary>
    Heating
    Cooling
    DHW
    CHP

End Enum

Public Enum enumModularYears
lessThanTwoYears
moreThanTwoYears
End Enum

Public Enum enumModularADL3_T3
''' <summary>
''' The first member is 0 and later members count up, so a higher value names an older period.
''' </summary>
postOctober2010
april2006ToSeptember2010
april2002ToMarch2006
preApril2002
End Enum

Public Enum enumElecPowerFraction
    ''' <summary>
    ''' Numbered 0 to 2, ascending with the fraction each name describes.
    ''' </summary>
    lessThanNoughtPointNine
    noughtPointNinetoNoughtPointNineFive
    greaterThanNoughtPointNineFive
End Enum

Public Enum buildingType
    ''' <summary>
    ''' Twenty-three members numbered by position, from A1A2 at 0 to OtherStand at 22.
    ''' </summary>
    A1A2
    A3A4A5
    B1
    B2B7
    B8
    C1
    C2Hosp
    C2Res
    C2Uni
    C2A
    Rs
    D1Com
    D1Lib
    D1Edu
    D1Prim
    D1Crown
    D2
    OtherPass
    OtherEmerg
    OtherTel
    OtherMisc
    OtherCar
    OtherStand
End Enum

Public Enum brStageType
    AsDesigned
    AsBuilt
End Enum

Public Enum BuildFileType
    ''' <summary>
    ''' Design is 0 and the default, Notional 1 and Reference 2.
    ''' </summary>
    Design
    Notional
    Reference
End Enum

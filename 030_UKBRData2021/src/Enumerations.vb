Imports TPDx2021
Imports EDSL.Controls


''' <summary>
''' StartDay and EndDay are both inclusive, because the weekly spread loops from one to the other.
''' </summary>
Public Structure WeekPeriod
  ''' <summary>
  ''' The start day of the week
  ''' </summary>
  Public StartDay As Integer
  ''' <summary>
  ''' The end day of the week
  ''' </summary>
  Public EndDay As Integer
End Structure

''' <summary>
''' The version number of the NCM spec
''' </summary>
Public Enum NCMVersionNo
  ''' <summary>
  ''' Values are implicit from 0, so inserting or reordering members renumbers the later ones.
  ''' </summary>
  vNCM4_0
  vNCM4_1
  vNCM5_2
  vNCM6_1
  ncm16 ' 043's name
End Enum

''' <summary>
''' Possible locations for the weather file for the building
''' </summary>
Public Enum WeatherFile

  ''' <summary>
  ''' Unknown is 0, so an unset field reads as Unknown.
  ''' </summary>
  Unknown = 0
  Belfast = 1
  Birmingham = 2
  Cardiff = 3
  Edinburgh = 4
  Glasgow = 5
  Leeds = 6
  London = 7
  Manchester = 8
  Newcastle = 9
  Norwich = 10
  Nottingham = 11
  Plymouth = 12
  Southampton = 13
  Swindon = 14

End Enum

''' <summary>
''' The weather files by their BRUKL codes, in the order of WeatherFile
''' </summary>
Public Enum WeatherFileEnum
  Unknown = 0
  BEL = 1
  BIR = 2
  CAR = 3
  EDI = 4
  GLA = 5
  LEE = 6
  LON = 7
  MAN = 8
  [NEW] = 9
  NOR = 10
  [NOT] = 11
  PLY = 12
  SOU = 13
  SWI = 14
End Enum

''' <summary>
''' The type of the timing interval to report on
''' </summary>
Public Enum ResultTimeStepType
  ''' <summary>
  ''' The auxiliary collections index 8760 slots hourly, 365 daily, 53 weekly (52 weeks plus one
  ''' day), 12 monthly and 1 annual.
  ''' </summary>
  Hourly = 0
  Daily = 1
  Weekly = 2
  Monthly = 3
  Annual = 4
  Quarter = 6 ' 043's name
End Enum

''' <summary>
''' The Primary Reference Building Type
''' </summary>
Public Enum RefBuildType
  ''' <summary>
  ''' Numbering starts at 1, so a zero-initialised field holds no named member.
  ''' </summary>
  Residential = 1
  PlacesOfAssembly = 2
  Industrial = 3
  Other = 4
End Enum

''' <summary>
''' state whether parts or a zone or buiding are lit
''' </summary>
Public Enum LitType
  No_Lit = 0
  Side_Lit = 1
  Roof_Lit = 2
End Enum

''' <summary>
''' Enum to holds the index numbers for the lighting types contained in the NCM lampType spreadsheet
''' </summary>
Public Enum ZoneLampType

  ''' <summary>
  ''' Values are explicit indexes, so existing numbers must not change when types are added.
  ''' </summary>
  UserDefined = 0
  LED = 1
  Tungsten = 2
  FluorCompact = 3
  [T12FluorHaloLow] = 4
  [T8FluorHaloLow] = 5
  [T8FluorHaloHigh] = 6
  T8FluorTriHigh = 7
  MetalHalide = 8
  HPMercury = 9
  HPSodium = 10
  [T5FluorTriHigh] = 11
  FluorNoDetails = 12

  Other = 13 ' 043's name
  TF26TriP = 14 ' 043's name
  CFL4Pin10W42 = 15 ' 043's name
  CFL4Pin13W42 = 16 ' 043's name
  CFL2Pin10W42 = 17 ' 043's name
  CFL2Pin13W42 = 18 ' 043's name
  CFLBiA19 = 19 ' 043's name
  CFLBiA21 = 20 ' 043's name
  CFLStraightInline = 21 ' 043's name
  GLS = 22 ' 043's name
  IncandescentReflector = 23 ' 043's name
  InductionLamp = 24 ' 043's name
End Enum

''' <summary>
''' Specify either as designed or as built BRUKL stages
''' </summary>
Public Enum brStageType
  AsDesigned = 0
  AsBuilt = 1
End Enum

''' <summary>
''' A type to analyse how the heating is required in a zone
''' </summary>
Public Enum circuitType
  Heating
  Cooling
  DHW
  CHP
End Enum

''' <summary>
''' designates building age for the purposes of modular buildings
''' </summary>
Public Enum enumModularYears

  lessThanTwoYears
  moreThanTwoYears

  BEFORE_MARCH_2022 ' 043's name
  THIRTY_YEARS_OR_MORE ' 043's name
End Enum

''' <summary>
''' Defines which Modular catebory to use
''' </summary>
Public Enum ModularADL3_T3
  ''' <summary>
  ''' Values are explicit and not in date order, and 0 is October2010ToApril2014, so an unset field
  ''' reads as that period. Compare by member, not by order.
  ''' </summary>
  PostJune2022 = 7        'CATEG07
  April2014ToJune2022 = 8         'CATEG08
  October2010ToApril2014 = 0        'Moved from test doc v7.2.5
  April2006ToSeptember2010 = 1
  PreApril2006 = 9        'CATEG09
  PreDec2022 = 101        'added 2020-09-15 to enable calling of PreDec category from WELVANIX outside of slection list
  PostDec2022 = 102        'added 2020-09-15 to enable calling of PostDec category from WELVANIX outside of slection list
  ENG_WALES_NEW_EXTENSION_BUILDINGS = 103 ' 043's name
  ENG_WALES_CHANGES_OF_USE = 104 ' 043's name
  NEW_RESIDENTIAL_BUILDINGS = 105 ' 043's name
  RESIDENTIAL_CHANGES_OF_USE = 106 ' 043's name
  NON_DWELLING_WITH_NO_FIXED_HEATING_SYSTEM = 107 ' 043's name
  SCT_NEW_RESIDENTIAL_BUILDINGS = 108 ' 043's name
  SCT_ALL_OTHER_BUILDINGS = 109 ' 043's name
End Enum

#Region "EPC Classifications"

''' <summary>
''' Type of EPC to produce
''' </summary>
Public Enum epcType
  England
  Scottish
  NorthernIreland
  Wales

End Enum

Public Enum epcLanguage
  ENGLISH
  WELSH
End Enum

Public Enum epcYesNo
  ''' <summary>
  ''' YES is 0, so an unset field reads as YES.
  ''' </summary>
  YES
  NO
End Enum

''' <summary>
''' NOS level for the OPR
''' </summary>
Public Enum epcNOSLevel
  Undefined
  Level3
  Level4
  Level5
  NoInput ' 043's name
End Enum

''' <summary>
''' Qualifications held by the assessor
''' </summary>
Public Enum epcQualifications
  NOS3
  NOS4
  NOS5
End Enum

Public Enum epcAirConInspection
  DONT_KNOW
  YES_INSPECTION_COMPLETED
  YES_INSPECTION_COMMISSIONED
  NO_INSPECTION_COMPLETED_OR_COMMISSIONED
  NOT_RELEVANT
End Enum

Public Enum epcAirConInstalled
  ''' <summary>
  ''' NO is 0, so an unset field reads as NO.
  ''' </summary>
  NO
  YES
  UNKNOWN
End Enum

Public Enum epcRestrictedAccessXml
  NoRestriction
  NoAccessAllowed
End Enum

Public Enum epcAirConKw
  [EXACT]
  BELOW_12KW
  BETWEEN_12KW_AND_250KW
  GREATER_THAN_250KW
  NoInput ' 043's name
End Enum

Public Enum epcPayBack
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
End Enum

Public Enum epcSave
  GOOD
  FAIR
  POOR
  UNKNOWN
End Enum

''' <summary>
''' Type of EPC Transaction
''' </summary>
Public Enum epcTransactionType
  ''' <summary>
  ''' An unset field reads as MandatoryIssueMarketedSale.
  ''' </summary>
  MandatoryIssueMarketedSale = 0
  MandatoryIssueNonMarketedSale = 1
  MandatoryIssuePropertyOnConstruction = 2
  MandatoryIssuePropertyToLet = 3
  VoluntaryReIssue = 4
  Voluntary = 5
  MandatoryIssueDisplayInPublicBuilding = 6
End Enum

Public Enum epcContextType
  ParticularBuilding = 0
  RepresentativeUnit = 1
End Enum

Public Enum epcRelPartDisc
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

Public Enum epcBuildingEnvironment
  HeatingandNaturalVentilation
  HeatingandMechanicalVentilation
  AirConditioning
  MixedModewithNaturalVentilation
  MixedModewithMechanicalVentilation
  Unconditioned
End Enum

Public Enum epcFuelType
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
End Enum

Public Enum epcImpact
  HIGH
  MEDIUM
  LOW
  UNKNOWN
End Enum

''' <summary>
''' The type of recommendation (used for published data sets)
''' </summary>
Public Enum epcRecommendationType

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
  ''' User is 0 and the rest are implicit. The group comments do not affect numbering, so inserting
  ''' a code renumbers every later one.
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

  None_OtherNBS_IT ' 043's name
End Enum

''' <summary>
''' The type of obect (generator or system) that is being described in the EPC
''' </summary>
Public Enum epcRefObjectType
  WHOLE_BUILDING
  HVAC_SYSTEM
  DHW_GENERATOR
End Enum

#End Region

<Serializable()>
Public Enum ResultComponentType

  ''' <summary>
  ''' Unassigned is 0 and is the default. The auxiliary SumResults sums only Pump and Fan items.
  ''' </summary>
  Unassigned = 0
  PVPanel
  Turbine
  Pump
  Fan
  CHP

  Heating ' 043's name
  DispChillers ' 043's name
  Direct ' 043's name
  DHW ' 043's name
  Auxiliary ' 043's name
End Enum

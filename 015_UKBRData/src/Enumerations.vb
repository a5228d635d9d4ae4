''' <summary>
''' File version
''' </summary>
Public Enum FileVersionEnum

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
End Enum

''' <summary>
''' Members take implicit values counting from 0 in declaration order. Code that stores or compares
''' the numeric value depends on this order, so new members belong at the end.
''' </summary>
Public Enum BuildingUseType
    Residential
    PlacesOfAssemblyOfficeShop
    IndustrialAndStorage
End Enum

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
End Enum

Public Enum BuildingCategoryType
    Other
    ShellFitOut
    Extensions
End Enum

Public Enum BuildingRegulationType
    EnglandAndWalesBuildingRegulationsPartL
    ScottishBuildingRegulations
    NorthernIrelandBuildingRegulations
    RepublicOfIrelandBuildingRegulations
End Enum

Public Enum CountryType
    EnglandAndWales
    Scotland
    NorthernIreland
    RepublicOfIreland
End Enum

''' <summary>
''' Unknown is first, so it is the value 0 that an unset field of this type holds.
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
    ''' None is value 0, the default for an unset field of this type.
    ''' </summary>
    None
    AutoOn_Dimmed
    AutoOn_AutoOff
    ManualOn_Dimmed
    ManualOn_AutoOff
End Enum

Public Enum BuildingElementType
    ''' <summary>
    ''' Unassigned is value 0, so an element whose type is never set reads as Unassigned.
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
    Heating
    Cooling
    DHW
    Auxiliary
    Equipment
    Lighting
End Enum

''' <summary>
''' LampTypes for DesignData class
''' </summary>
Public Enum ZoneLampType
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
End Enum

Public Enum DaylightControlType
    ''' <summary>
    ''' None is value 0, the default for an unset field of this type.
    ''' </summary>
    None
    Manual
    PhotocellOnOff
    PhotocellDimming
End Enum

''' <summary>
''' The order matters because ActivityData converts a plain Integer to this type: 0 is No_Lit, 1 is
''' Side_Lit and 2 is Roof_Lit.
''' </summary>
Public Enum LitType
    No_Lit
    Side_Lit
    Roof_Lit
End Enum

''' <summary>
''' ResultComponentType that will be owning the given resultDatum
''' </summary>
Public Enum ResultComponentType
    ''' <summary>
    ''' Unassigned is value 0, the default for a result whose owner type is never set.
    ''' </summary>
    Unassigned
    PVPanel
    Turbine
    Pump
    Fan
    CHP

End Enum

''' <summary>
''' ResultTimeStepType for a resultDatum
''' </summary>
Public Enum ResultTimeStepType

    Hourly
    Daily
    Weekly
    Monthly
    Annual

End Enum

Public Enum epcBuildingEnvironment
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
    DONT_KNOW
    YES_INSPECTION_COMPLETED
    YES_INSPECTION_COMMISSIONED
    NO_INSPECTION_COMPLETED_OR_COMMISSIONED
    NOT_RELEVANT
End Enum

Public Enum epcAirConKw
    EXACT
    BELOW_12KW
    BETWEEN_12KW_AND_250KW
    GREATER_THAN_250KW
End Enum

Public Enum epcAirConInstalled
    [NO]
    YES
    UNKNOWN
End Enum

Public Enum circuitType

    Heating
    Cooling
    DHW
    CHP

End Enum

''' <summary>
''' Only two bands exist, so every age falls in one of them.
''' </summary>
Public Enum enumModularYears
lessThanTwoYears
moreThanTwoYears
End Enum

Public Enum enumModularADL3_T3
postOctober2010
april2006ToSeptember2010
april2002ToMarch2006
preApril2002
End Enum

Public Enum enumElecPowerFraction
    lessThanNoughtPointNine
    noughtPointNinetoNoughtPointNineFive
    greaterThanNoughtPointNineFive
End Enum

Public Enum buildingType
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
    Design
    Notional
    Reference
End Enum

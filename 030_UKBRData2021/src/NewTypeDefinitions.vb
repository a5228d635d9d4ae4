Public Enum FPSEquation
    FPS1
    FPS2
    FPS3
    FPS4
    FPS5
End Enum

''' <summary>
''' Plain sequential values, starting at England = 0.
''' </summary>
Public Enum CountryType
    England
    Scotland
    NorthernIreland
    RepublicOfIreland
    Wales
End Enum

Public Enum BuildingType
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

' labels equivalent subject area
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
    CIBSE_Residential_Dwelling ' 043's name
    CIBSE_Residential_Institute ' 043's name
    CIBSE_Residential_Hotel ' 043's name
    CIBSE_Office ' 043's name
    CIBSE_Retail_General ' 043's name
    CIBSE_Retail_FoodStore ' 043's name
    CIBSE_Study_Library ' 043's name
    CIBSE_Study_LecturePostSchool ' 043's name
    CIBSE_Assembly_Place_Worship ' 043's name
End Enum

' sizes within each CIBSEBuildingUseType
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
    CIBSE_Residential_Dwelling_Avg_Area_80_Floors_1 ' 043's name
    CIBSE_Residential_Dwelling_Avg_Area_166_Floors_2 ' 043's name
    CIBSE_Residential_Dwelling_Avg_Area_369_Floors_3_To_5 ' 043's name
    CIBSE_Residential_Dwelling_Avg_Area_800_Floors_6_To_12 ' 043's name
    CIBSE_Residential_Institute_Avg_Area_250_Floors_1 ' 043's name
    CIBSE_Residential_Institute_Avg_Area_4500_Floors_2_To_4 ' 043's name
    CIBSE_Residential_Institute_Avg_Area_7552_Floors_2_To_4 ' 043's name
    CIBSE_Residential_Institute_Avg_Area_13300_Floors_5_To_11 ' 043's name
    CIBSE_Residential_Hotel_Avg_Area_489_Floors_2 ' 043's name
    CIBSE_Residential_Hotel_Avg_Area_3351_Floors_3 ' 043's name
    CIBSE_Residential_Hotel_Avg_Area_4584_Floors_4 ' 043's name
    CIBSE_Residential_Hotel_Avg_Area_5000_Floors_5 ' 043's name
    CIBSE_Office_Avg_Area_1293_Floors_1 ' 043's name
    CIBSE_Office_Avg_Area_804_Floors_2 ' 043's name
    CIBSE_Office_Avg_Area_448_Floors_3_To_5 ' 043's name
    CIBSE_Office_Avg_Area_391_Floors_6_To_12 ' 043's name
    CIBSE_Office_Avg_Area_2000_Floors_13_To_20 ' 043's name
    CIBSE_Office_Avg_Area_5000_Floors_21 ' 043's name
    CIBSE_Retail_General_Avg_Area_299_Floors_1 ' 043's name
    CIBSE_Retail_General_Avg_Area_805_Floors_2_To_4 ' 043's name
    CIBSE_Retail_General_Avg_Area_2464_Floors_5_To_7 ' 043's name
    CIBSE_Retail_General_Avg_Area_9170_Floors_8_To_11 ' 043's name
    CIBSE_Retail_FoodStore_Avg_Area_746_Floors_1 ' 043's name
    CIBSE_Retail_FoodStore_Avg_Area_847_Floors_2_To_4 ' 043's name
    CIBSE_Retail_FoodStore_Avg_Area_2345_Floors_5 ' 043's name
    CIBSE_Retail_FoodStore_Avg_Area_7861_Floors_6 ' 043's name
    CIBSE_Study_Library_Avg_Area_1949_Floors_1 ' 043's name
    CIBSE_Study_Library_Avg_Area_4601_Floors_2_To_4 ' 043's name
    CIBSE_Study_Library_Avg_Area_9860_Floors_5_To_7 ' 043's name
    CIBSE_Study_Library_Avg_Area_45000_Floors_8 ' 043's name
    CIBSE_Study_LecturePostSchool_Avg_Area_1888_Floors_1_To_2 ' 043's name
    CIBSE_Study_LecturePostSchool_Avg_Area_5169_Floors_3_To_5 ' 043's name
    CIBSE_Study_LecturePostSchool_Avg_Area_11661_Floors_6_To_12 ' 043's name
    CIBSE_Study_LecturePostSchool_Avg_Area_1381400_Floors_21 ' 043's name
    CIBSE_Assembly_Place_Worship_Avg_Area_260_Floors_1 ' 043's name
    CIBSE_Assembly_Place_Worship_Avg_Area_1826_Floors_2_To_4 ' 043's name
    CIBSE_Assembly_Place_Worship_Avg_Area_4345_Floors_5_To_7 ' 043's name
    CIBSE_Assembly_Place_Worship_Avg_Area_8346_Floors_8 ' 043's name
End Enum

Public Enum BuildingCategoryType
    Other
    ShellFitOut
    Extensions
    SCH_NCB ' 043's name
End Enum

''' <summary>
''' The values are explicit, so adding a member does not shift the existing ones.
''' </summary>
Public Enum BuildingElementType
    Unassigned = 0
    ExternalWalls = 1
    CurtainWalling = 2
    Windows = 3
    ExposedAndGroundFloors = 4
    PitchedRoof = 5
    Rooflights = 6
    RoofWindows = 7
    InternalWalls = 8
    InternalWindows = 9
    InternalFloors = 10
    PedestrianDoors = 11
    DisplayWindows = 12
    VehicleAccessDoors = 13
    HighUsageEntranceDoors = 14
    FlatRoof = 15
End Enum


''' <summary>
''' Prescriptive is 99, so the integers 4 to 98 cast to undefined members.
''' </summary>
Public Enum EPCAnalysis
    Actual = 0
    Notional = 1
    Reference = 2
    Typical = 3			' typical buildings type
    Prescriptive = 99
    Refurbishment = 100 ' 043's name
    giOwnArchetype = 101 ' 043's name
End Enum

Public Enum FoundationAreaMethod
    Calculate = 0
    Specify_Value = 1
    NumberOfStoreys = 2 ' 043's name
End Enum

''' <summary>
''' By the band comments, exactly 0.9 falls in the middle band and exactly 0.95 in the top band.
''' </summary>
Public Enum ElecPowerFraction
    LessThanNoughtPointNine  ' < 0.9
    NoughtPointNinetoNoughtPointNineFive   '(0.9 to <0.95)
    GreaterThanNoughtPointNineFive   ' >= 0.95
End Enum

Public Enum DemandType
    Heating
    Cooling
    DHW
    Auxiliary
    Equipment
    Lighting
End Enum

Public Enum DaylightControlType
    None
    Manual
    PhotocellOnOff
    PhotocellDimming
End Enum

Public Enum BuildFileType
    Design
    Notional
    Reference
    FS ' 043's name
    PS ' 043's name
    SS ' 043's name
End Enum

Public Enum BuildingRegulationType
    EnglandBuildingRegulationsPartL
    ScottishBuildingRegulations
    NorthernIrelandBuildingRegulations
    RepublicOfIrelandBuildingRegulations
    WalesBuildingRegulationsPartL
End Enum

''' <summary>
''' Used to define Warning, Critical Error, Informational type Feedback Messages
''' </summary>
''' <remarks></remarks>
Public Enum FeedbackType
    Critical
    Warning
    Information
End Enum

Public Enum APDType
    ManualOnOff
    AutoOn_Dimmed
    AutoOn_AutoOff
    ManualOn_Dimmed
    ManualOn_AutoOff
    ManualOnOff_WithAutoSweepingExtinctionSignal
    None ' 043's name
    OnOccupancy ' 043's name
    At50pc ' 043's name
    At20pc ' 043's name
    At10pc ' 043's name
    At5pc ' 043's name
End Enum

'store file version information
Public Enum FileVersionEnum ' Update values on the translation document!

    v9_2_0 ' ORIGINAL NCM FILE

    v9_2_1 ' NEW FILE VERSION AS FROM NOW -> THE BIG CHANGE!

    v9_2_1_1
    v9_2_1_2


    v9_2_4 ' no version change inc, change in NCM data only.

    v9_2_5 ' no version change inc, change in NCM data only.

    v9_3 'SK03 changes

    v9_4 'SK04 changes (no file version update, just new file data)

    v9_4_2 ' changes added to MaterialisedNotionalBuilding class to deal with SAPDefaults

    v9_4_4 ' add new programme area entries in notionalbuilding and update file version

    v9_5_4 ' get rid of islanded heat types and change heat generator reading from tbd files to NotionalHeatGeneratorDescriptions (no equiv in tiaxx)

    v9_5_6 ' changes to lighting code to allow the reading of multiple lighting circuits

    v9_5_7 ' Changes to the Notional Circulation Pump data as it is a function of two variables (Rated Flow and Rated Head)

End Enum

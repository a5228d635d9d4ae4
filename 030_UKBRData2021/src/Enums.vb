''' <summary>
''' Enumerations only, with no logic. Members without explicit values number from zero in
''' declaration order, so inserting or reordering them changes the integers that are stored or
''' compared.
''' </summary>
Public Enum BRUKLSystemType
    LowrisePassiveVentilation
    HighrisePassiveVentilation
    LowriseMechanicalVentilation
    HighriseMechanicalVentilation
    LowriseAirCon
    HighriseAirCon
    NoAirCon
    Dwelling
End Enum

Public Enum FurType
    NotFurred
    FurredVisible
    FurredNonVisible
End Enum

Public Enum BRUKLBuildingElementTypes
    ''' <summary>
    ''' Values are explicit and None is 0, so an uninitialised variable of this type reads as None.
    ''' </summary>
    None = 0
    Wall = 1
    Roof = 2
    Floor = 3
    Door = 4
    WIndow = 5
    RoofLight = 6
    Height = 7
    Vent = 8
End Enum

Public Enum UValueType
    SummerMode
    WinterMode
    CombinedMode
End Enum

Public Enum ModellingPracticeType
    GoodPractice
    TypicalPractice
End Enum

Public Enum RefBuildSheet
    Persistent
    User
End Enum


Public Enum OccQualityType
    Good
    Medium
    Poor
    Bad
End Enum


Public Enum FutureCasePath
    ''' <summary>
    ''' Numbering starts at 1, so a default-initialised variable holds 0, which matches no member.
    ''' </summary>
    Low = 1
    Medium = 2
    High = 3
End Enum

Public Enum FutureCaseDateType
    X2020s
    X2030s
    X2050s
End Enum

Public Enum NoclimVersionType
    Noclim2014
    Higuchi2007
    Threeclass1996
    GoodPractice1999
    UKCP02
End Enum


Namespace Lighting
    Public Enum LightDeltaType
        FLI_MID
        IAE_MID
        FDITHOR
        UDIFULL
        IFT_MID
        IIFTMIN_MID  'Added for Light03
        IDIMIN_MID  'Added for Light03
        SP_MID
        FLI_FP
        IAE_FP
        FLI_MP
        IAE_MP
        FLI_GR
        IAE_GR
        FLI_LECT
        IAE_LECT
        FLI_WS
        IAE_WS
        FLI_C
        IAE_C
    End Enum


End Namespace

''' <summary>
''' ActivityData casts an integer code to this enum, so the codes follow this order: A1A2 = 0
''' through Other = 15.
''' </summary>
Public Enum RefBuildType
    A1A2
    A3A4
    B1
    B2
    B8
    C1
    C2Res
    C2Hos
    C2Uni
    C2A
    Rs
    D1Com
    D1Lib
    D1Edu
    D2
    Other
End Enum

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

Public Enum ResultTimeStepType
    Annual
    Monthly
End Enum

''' <summary>
''' ActivityData casts an integer code to this enum: NotLit = 0, SideLit = 1, SideAndTopLit = 2.
''' </summary>
Public Enum LitType
    NotLit
    SideLit
    SideAndTopLit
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

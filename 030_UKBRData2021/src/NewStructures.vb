Public Enum eBuildingType
    Airport
    Healthcare
    FE
    HE
    Other
    ShellandCore

End Enum


''' <summary>
''' The values are not sequential. Casting any other integer gives an undefined member.
''' </summary>
Public Enum eSAPBuildType
    ' changes to SAP enums to deal with TCLayerType enum in TPDX (now labelled as TCLayers)
    illegal = 63
    lightweight = 75
    heavyA = 115
    heavyB = 150
    heavyC = 160
    heavyD = 215

    timber = 82
    fiftypercent = 90 'radiators use this number
    brick = 100 '70% insulated brick

End Enum

Public Enum ecsObjectType
    byFilter
    byBuilding
    byActivity
End Enum

Public Enum aeYorNType
    ayTrue
    ayFalse
    ayOnly
End Enum

Public Enum PrescriptiveVariabletype
    Window
    Roof
    Wall
    Fancoil
    Smallpower
    Display
    CO
    AC
    HC
End Enum

Public Enum PVarSubType
    Intensity
    Ventilation
    SFP
    DHW
    LPD
    Occ
    External
    Lower
End Enum

Public Enum PloadLimitType
    Area
    FFR
    Value
    MinimumFFR
    Upper
    Lower
End Enum

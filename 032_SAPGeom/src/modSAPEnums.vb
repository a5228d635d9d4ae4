''' <summary>
''' Defines the codes that classify thermal bridges, element surfaces and heat-loss element types,
''' plus Select Case lookups that turn some of them into display text, short report codes or a
''' per-bridge numeric value, and turn element display text back into an enum. Several enums give
''' two or more names to one value, so a lookup written against one name also matches its aliases
''' and returns the text or number written for that value. Each lookup handles only the values it
''' lists. The string lookups send anything else to ErrorAndExit, while the bridge value lookup
''' quietly returns 9999.0 instead. StringToEnumBEType inverts EnumToStringBEType, so the strings in
''' the two must be changed together.
''' </summary>
Module modSAPEnums

    ''' <summary>
    ''' Bridge codes are numbered in bands: E codes take 1 to 25, P codes 41 to 48, R codes 61 to
    ''' 71, status values sit in the 90s, combined cases start at 201 and special ones at 304. The
    ''' gaps between bands are unused values, and a number cast into one of them matches no name.
    ''' </summary>
    Enum sapBridgeType
        Unspecified = 0
        E1 = 1
        E2 = 2
        E3 = 3
        E4 = 4
        E5 = 5
        E6 = 6
        E7 = 7
        E8 = 8
        E9 = 9
        E10 = 10
        E11 = 11
        E12 = 12
        E13 = 13
        E14 = 14
        E15 = 15
        E16 = 16
        E17 = 17
        E18 = 18
        E19 = 19
        E20 = 20
        E21 = 21
        E22 = 22
        E23 = 23
        E24 = 24
        E25 = 25

        P1 = 41
        P2 = 42
        P3 = 43
        P4 = 44
        P5 = 45
        P6 = 46
        P7 = 47
        P8 = 48

        R1 = 61
        R2 = 62
        R3 = 63
        R4 = 64
        R5 = 65
        R6 = 66
        R7 = 67
        R8 = 68
        R9 = 69
        R10 = 70
        R11 = 71

        ''' <summary>
        ''' NotABridge, Custom, UncertainBridge and Unspecified have no case in
        ''' EnumToStringBridgeType or EnumToStringShortBridgeType, so passing them reaches
        ''' ErrorAndExit, and EnumToValueBridgePSI returns 9999.0 for them. Only Unrecognised and
        ''' Impossible among the status values have text.
        ''' </summary>
        NotABridge = 91
        Unrecognised = 98
        Impossible = 99

        'Special case bridges.
        MultiE4E4 = 201
        MultiE1R3 = 202
        MultiE1E3 = 203
        MultiR3R3 = 204
        MultiR1R2 = 205
        ''' <summary>
        ''' Like the status values, SpecialE4a, RBDTVR and the Multi values from 201 up have no case
        ''' in any of the three bridge lookups. They reach ErrorAndExit in the string functions and
        ''' give 9999.0 as a value.
        ''' </summary>
        SpecialE4a = 304
        ' Names used by the window, cleanup and export code.
        UncertainBridge = 97
        RBDTVR = 305
        Custom = 92
        ''' <summary>
        ''' E2_OtherLinearThermalBridges equals E2, and E25_WindowLintelNoInsulation equals E25, so
        ''' each lookup gives them exactly the description, short code and value written for E2 and
        ''' E25. E26 and E27 follow on from 25 but have no case anywhere, so for example
        ''' EnumToValueBridgePSI(E26_WindowLintelHalfInsulationOutside) returns 9999.0.
        ''' </summary>
        E2_OtherLinearThermalBridges = 2
        E25_WindowLintelNoInsulation = 25
        E26_WindowLintelHalfInsulationOutside = 26
        E27_WindowLintelFullInsulationOutside = 27

    End Enum

    ''' <summary>
    ''' The tens digit groups the surfaces: 1x unheated links, 2x air exposed, 3x ground, 4x
    ''' basement, 5x glazed, 6x party, 7x internal and 8x cold links handled by code, with 99 for
    ''' unrecognised.
    ''' </summary>
    Enum sapDetailedType
        Unspecified = 0
        UnheatedLinkCeiling = 11
        UnheatedLinkWall = 12
        UnheatedLinkFloor = 13
        AirExposedWall = 21
        AirExposedFlatRoof = 22
        AirExposedSlopingRoof = 23
        AirExposedFloor = 24
        AirExposedRoofWall = 25
        AirExposedSlopingRoofRoomCeiling = 26
        GroundFloor = 31
        BasementWall = 42
        BasementFloor = 43
        GlazedWall = 51
        GlazedRoof = 52
        PartyWall = 61
        PartyFloor = 62
        PartyCeiling = 63
        PartyWallRoof = 64
        PartyCeilingRoof = 65
        InternalWall = 71
        InternalFloor = 72
        InternalCeiling = 73
        ''' <summary>
        ''' Both of these share 71 with InternalWall, so all three compare equal, match the same
        ''' Case and print "Internal Wall"; code cannot tell which of the three names was used.
        ''' </summary>
        sdtDGInternalWall = 71
        sdtDGDivisionWall = 71

        'Uninsulated links handled by code.
        ColdLinkWall = 81
        ColdLinkFloor = 82
        ColdLinkCeiling = 83

        RoofWallColdLink = 84
        RoofCeilingColdLink = 85

        Unrecognised = 99
    End Enum

    ''' <summary>
    ''' The second set of names only aliases the first: Interior equals InternalToDwelling (1),
    ''' Exposed equals External (2) and GroundLinked equals Ground (5). ColdLinkNoHeatLoss is the
    ''' only extra value, 6. Code comparing against either name of a pair behaves the same.
    ''' </summary>
    Enum sapSurfType
        'Internal to dwelling
        Unspecified = 0
        InternalToDwelling = 1
        'External elements
        External = 2
        'Cold links to unheated areas
        ColdLink = 3
        'Party/separating walls
        Party = 4
        'Ground floor.
        Ground = 5
        ' Names the survey compiler sets.
        Interior = 1
        Exposed = 2
        GroundLinked = 5
        'Cold link matched to a cold area: no heat loss through it
        ColdLinkNoHeatLoss = 6
    End Enum

    ''' <summary>
    ''' e.g. window, floor etc.
    ''' </summary>
    Enum sapBEType
        ''' <summary>
        ''' Values 11 to 15 are doors and windows, 31 to 35 are opaque elements, and 91 marks an
        ''' element to ignore. EnumToStringBEType has a case for every distinct value here.
        ''' </summary>
        NoneSelected = 0
        SolidDoor = 11
        SemiGlazedDoor = 12
        Window = 13
        RoofWindow = 14
        WindowNoSill = 15
        Floor = 31
        Wall = 32
        Roof = 33
        WallRoofRoom = 34
        CeilingRoofRoom = 35
        Ignore = 91
        ' Names the window check uses for the door and window types.
        Door = 11
        ''' <summary>
        ''' These names reuse existing values: Door is SolidDoor (11), DoorInConservatory is
        ''' SemiGlazedDoor (12), WindowInConservatory is RoofWindow (14) and WindowInRoofRoom is
        ''' WindowNoSill (15). So EnumToStringBEType(WindowInConservatory) returns "Roof Window",
        ''' and feeding that back through StringToEnumBEType yields RoofWindow, which is the same
        ''' value.
        ''' </summary>
        DoorInConservatory = 12
        WindowInConservatory = 14
        WindowInRoofRoom = 15
    End Enum

    ''' <summary>
    ''' e.g. external wall, semiexposed wall, uninsulated wall
    ''' </summary>
    Enum sapHeatLossType
        ''' <summary>
        ''' Values 1 to 20 form the first set. The later names reuse many of them and add 21 to 28,
        ''' e.g. ExposedWall, external_wall and ExternalWall are all 8.
        ''' </summary>
        NotSpecified = 0

        SolidDoor = 1
        SemiGlazedDoor = 2
        Window = 3
        RoofWindow = 4
        BasementFloor = 5
        GroundFloor = 6
        ExposedFloor = 7
        ExternalWall = 8
        Roof = 9
        PartyWall = 10
        PartyFloor = 11
        PartyCeiling = 12
        InternalWall = 13
        InternalCeiling = 14
        InternalFloor = 15
        BasementWall = 16
        ColdLinkWall = 17
        ColdLinkCeiling = 18
        ColdLinkFloor = 19
        WindowNoSill = 20
        ' Names used by the window U-values, the Plan Assessor and the JPA Designer exports.
        WallDoor = 1
        WallWindowNonHorizontalGlazing = 3
        WallWindowHorizontalGlazing = 20
        ExposedWall = 8
        PitchedRoof = 9
        FlatRoof = 21
        SemiExposedFloor = 22
        door = 1
        roof_window = 4
        roof_light = 23
        ground_floor = 6
        solid_floor = 24
        exposed_floor = 7
        party_exposed_floor = 25
        party_solid_floor = 26
        external_wall = 8
        party_wall = 10
        party_floor = 11
        party_ceiling = 12
        internal_wall = 13
        pitched_roof = 9
        flat_ceiling = 27
        room_in_roof = 28
    End Enum

    ''' <summary>Heat-loss element groups of the Design SAP export, valued as the matching sapHeatLossType.</summary>
    Enum eHeatLossElementType
        ''' <summary>
        ''' Values 1 to 15 match the sapHeatLossType members of the same number, e.g. heatlossWall
        ''' (8) equals ExternalWall. The values 101 to 105 match no sapHeatLossType name, so such a
        ''' value read as sapHeatLossType falls to Case Else in EnumToStringHLType.
        ''' </summary>
        openingExternalDoor = 1
        glazing = 3
        openingRoofLight = 4
        heatlossFloorAlternative = 6
        heatlossFloorExposed = 7
        heatlossWall = 8
        heatlossRoofDwelling = 9
        heatlossParty = 10
        HeatlossPartyfloor = 11
        heatlossRoofParty = 12
        heatlossinternalWall = 13
        HeatlossInternalRoofceiling = 14
        HeatlossInternalFloor = 15
        heatlossroofDwellingRoofLights = 101
        heatlossRoofDwelling15 = 102
        heatlossRoofPartyRoofLights = 103
        heatlossRoofParty15 = 104
        heatlossRoofPartyFlat = 105
    End Enum

    ''' <summary>
    ''' The three NES enums each start at 1 and have no zero member, so a variable of these types
    ''' left at its default of 0 matches no name. The same number also means different things across
    ''' them: 1 is PITCHED, EXPOSED or BASEMENT depending on the enum.
    ''' </summary>
    Enum NES_ROOF_TYPE
        PITCHED = 1
        FLAT = 2
        Roof_window = 3
    End Enum

    Enum NES_WALL_TYPE
        EXPOSED = 1
        SEMI_EXPOSED = 2
        BASEMENT = 3
        PARTY = 4
    End Enum

    Enum NES_FLOOR_TYPE
        BASEMENT = 1
        EXPOSED = 2
        SEMI_EXPOSED = 3
        INTERNAL = 4
        PARTY = 5
    End Enum

    ''' <summary>
    ''' Convert enumerated type to string
    ''' </summary>
    Public Function EnumToStringBEType(ByVal type As sapBEType) As String
        ' Every distinct sapBEType value has a case, aliases included, so Case Else is reached
        ' only for an integer that is not a member. If ErrorAndExit returns, the caller receives
        ' "UNRECOGNISED TYPE".
        Select Case type
            Case sapBEType.NoneSelected
                Return "None Selected"
            Case sapBEType.Floor
                Return "Floor"
            Case sapBEType.Roof
                Return "Roof"
            Case sapBEType.Wall
                Return "Wall"
            Case sapBEType.RoofWindow
                Return "Roof Window"
            Case sapBEType.SemiGlazedDoor
                Return "Semi-Glazed Door"
            Case sapBEType.SolidDoor
                Return "Solid Door"
            Case sapBEType.Window
                Return "Window"
            Case sapBEType.Ignore
                Return "Ignore Element"
            Case sapBEType.WindowNoSill
                Return "Window (no sill)"
            Case sapBEType.WallRoofRoom
                Return "Wall (room in roof)"
            Case sapBEType.CeilingRoofRoom
                Return "Ceiling (room in roof)"
            Case Else
                ErrorAndExit("Data handling error: Unrecognised enum.")
                Return "UNRECOGNISED TYPE"
        End Select
    End Function

    Public Function StringToEnumBEType(ByVal mystring As String) As sapBEType
        ' Accepts exactly the twelve strings EnumToStringBEType produces, so editing a label in
        ' one function without the other breaks the round trip. Any other text, including an empty
        ' string or Nothing, falls to Case Else. If ErrorAndExit returns, that path yields
        ' NoneSelected, which the return value alone cannot distinguish from a real "None
        ' Selected".
        Select Case mystring
            Case "None Selected"
                Return sapBEType.NoneSelected
            Case "Wall"
                Return sapBEType.Wall
            Case "Floor"
                Return sapBEType.Floor
            Case "Roof"
                Return sapBEType.Roof
            Case "Roof Window"
                Return sapBEType.RoofWindow
            Case "Window"
                Return sapBEType.Window
            Case "Semi-Glazed Door"
                Return sapBEType.SemiGlazedDoor
            Case "Solid Door"
                Return sapBEType.SolidDoor
            Case "Ignore Element"
                Return sapBEType.Ignore
            Case "Window (no sill)"
                Return sapBEType.WindowNoSill
            Case "Wall (room in roof)"
                Return sapBEType.WallRoofRoom
            Case "Ceiling (room in roof)"
                Return sapBEType.CeilingRoofRoom
            Case Else
                ErrorAndExit("Data handling error: Unrecognised enum.")
                Return sapBEType.NoneSelected
        End Select
    End Function

    Public Function EnumToStringDetailedType(ByVal type As sapDetailedType) As String
        ' Unspecified, the three UnheatedLink values (11 to 13), BasementFloor (43) and
        ' Unrecognised (99) have no case and reach ErrorAndExit. InternalFloor and InternalCeiling
        ' both give "Intermediate Floor", so this text cannot be mapped back to a single value.
        Select Case type
            'Air boundary
            Case sapDetailedType.AirExposedFlatRoof
                Return "Flat Roof"
            Case sapDetailedType.AirExposedWall
                Return "External Wall"
            Case sapDetailedType.AirExposedFloor
                Return "Exposed Floor"
            Case sapDetailedType.GroundFloor
                Return "Ground Floor"
            Case sapDetailedType.AirExposedSlopingRoof
                Return "Sloping Roof"
            Case sapDetailedType.PartyWall
                Return "Party Wall"
            Case sapDetailedType.InternalFloor, sapDetailedType.InternalCeiling
                Return "Intermediate Floor"
            Case sapDetailedType.PartyFloor
                Return "Party Floor"
            Case sapDetailedType.PartyCeiling
                Return "Party Ceiling"
            Case sapDetailedType.InternalWall
                Return "Internal Wall"
            Case sapDetailedType.BasementWall
                Return "Basement Wall"
            Case sapDetailedType.ColdLinkCeiling
                Return "Ceiling to Cold Area"
            Case sapDetailedType.ColdLinkWall
                Return "Wall to Cold Area"
            Case sapDetailedType.ColdLinkFloor
                Return "Floor to Cold Area"
            Case sapDetailedType.GlazedWall
                Return "Glazed Wall"
            Case sapDetailedType.GlazedRoof
                Return "Glazed Roof"

            Case sapDetailedType.PartyWallRoof
                Return "Party Wall (roof room)"
            Case sapDetailedType.PartyCeilingRoof
                Return "Party Ceiling (roof room)"
            Case sapDetailedType.RoofCeilingColdLink
                Return "Ceiling to Cold Area (roof room)"
            Case sapDetailedType.RoofWallColdLink
                Return "Wall to Cold Area (roof room)"
            Case sapDetailedType.AirExposedRoofWall
                Return "Exposed Wall (roof room)"
            Case sapDetailedType.AirExposedSlopingRoofRoomCeiling
                Return "Sloping Roof (roof room)"
            Case Else
                ErrorAndExit("Data handling error: Unrecognised enum.")
                Return "UNRECOGNISED TYPE"
        End Select
    End Function

    Public Function EnumToStringBridgeType(ByVal type As sapBridgeType) As String
        ' Covers E1 to E25, P1 to P8, R1 to R11, Unrecognised and Impossible. Most descriptions
        ' start with their short code, but R10 and R11 do not. Every other value goes to
        ' ErrorAndExit, and if that returns, the result is an empty string rather than the
        ' "UNRECOGNISED TYPE" used elsewhere.
        Select Case type
            Case sapBridgeType.E1
                Return "E1 Steel lintel with perforated steel base plate"
            Case sapBridgeType.E2
                Return "E2 Other lintels (including other steel lintels)"
            Case sapBridgeType.E3
                Return "E3 Sill"
            Case sapBridgeType.E4
                Return "E4 Jamb"
            Case sapBridgeType.E5
                Return "E5 Ground floor (normal)"

            Case sapBridgeType.E6
                Return "E6 Intermediate floor within a dwelling"
            Case sapBridgeType.E7
                Return "E7 Intermediate floor between dwellings (in blocks of flats)"
            Case sapBridgeType.E8
                Return "E8 Balcony within a dwelling, wall insulation continues"
            Case sapBridgeType.E9
                Return "E9 Balcony between dwellings, wall insulation continues"
            Case sapBridgeType.E10
                Return "E10 Eaves (insulation at ceiling level)"
            Case sapBridgeType.E11
                Return "E11 Eaves (insulation at rafter level)"
            Case sapBridgeType.E12
                Return "E12 Gable (insulation at ceiling level)"
            Case sapBridgeType.E13
                Return "E13 Gable (insulation at rafter level)"
            Case sapBridgeType.E14
                Return "E14 Flat Roof"
            Case sapBridgeType.E15
                Return "E15 Flat Roof with parapet"
            Case sapBridgeType.E16
                Return "E16 Corner (normal)"
            Case sapBridgeType.E17
                Return "E17 Corner (inverted - internal area greater than external area)"
            Case sapBridgeType.E18
                Return "E18 Party wall between dwellings"
            Case sapBridgeType.E19
                Return "E19 Ground floor (inverted)"
            Case sapBridgeType.E20
                Return "E20 Exposed floor (normal)"
            Case sapBridgeType.E21
                Return "E21 Exposed floor (inverted)"
            Case sapBridgeType.E22
                Return "E22 Basement floor"
            Case sapBridgeType.E23
                Return "E23 Balcony within or between dwellings, balcony support penetrates wall insulation"
            Case sapBridgeType.E24
                Return "E24 Eaves (insulation at ceiling level - inverted)"
            Case sapBridgeType.E25
                Return "E25 Staggered party wall between dwellings"

            Case sapBridgeType.P1
                Return "P1 Ground floor"
            Case sapBridgeType.P2
                Return "P2 Intermediate floor within a dwelling"
            Case sapBridgeType.P3
                Return "P3 Intermediate floor between dwellings (in blocks of flats)"
            Case sapBridgeType.P4
                Return "P4 Roof (insulation at ceiling level)"
            Case sapBridgeType.P5
                Return "P5 Roof (insulation at rafter level)"
            Case sapBridgeType.P6
                Return "P6 Ground floor (inverted)"
            Case sapBridgeType.P7
                Return "P7 Exposed floor (normal)"
            Case sapBridgeType.P8
                Return "P8 Exposed floor (inverted)"

            Case sapBridgeType.R1
                Return "R1 Head of roof window"
            Case sapBridgeType.R2
                Return "R2 Sill of roof window"
            Case sapBridgeType.R3
                Return "R3 Jamb of roof window"
            Case sapBridgeType.R4
                Return "R4 Ridge (vaulted ceiling)"
            Case sapBridgeType.R5
                Return "R5 Ridge (inverted)"
            Case sapBridgeType.R6
                Return "R6 Flat ceiling"
            Case sapBridgeType.R7
                Return "R7 Flat ceiling (inverted)"
            Case sapBridgeType.R8
                Return "R8 Roof to wall (rafter)"
            Case sapBridgeType.R9
                Return "R9 Roof to wall (flat ceiling)"
            Case sapBridgeType.R10
                Return "All othe roof or room-in-roof junctions"
            Case sapBridgeType.R11
                Return "Upstands or kerbs of rooflights"

            Case sapBridgeType.Unrecognised
                Return "Unrecognised"
            Case sapBridgeType.Impossible
                Return "Impossible"
            Case Else
                ErrorAndExit("Data handling error: Unrecognised enum.")
                Return ""
        End Select
    End Function

    'Gives what we actually print in the report.
    Public Function EnumToStringShortBridgeType(ByVal type As sapBridgeType) As String
        ' Handles exactly the same set of values as EnumToStringBridgeType, so the two succeed and
        ' fail on the same inputs. The code returned is the member name, except for the two status
        ' values, which return words. For example, E2_OtherLinearThermalBridges returns "E2".
        Select Case type
            Case sapBridgeType.E1
                Return "E1"
            Case sapBridgeType.E2
                Return "E2"
            Case sapBridgeType.E3
                Return "E3"
            Case sapBridgeType.E4
                Return "E4"
            Case sapBridgeType.E5
                Return "E5"

            Case sapBridgeType.E6
                Return "E6"
            Case sapBridgeType.E7
                Return "E7"
            Case sapBridgeType.E8
                Return "E8"
            Case sapBridgeType.E9
                Return "E9"
            Case sapBridgeType.E10
                Return "E10"
            Case sapBridgeType.E11
                Return "E11"
            Case sapBridgeType.E12
                Return "E12"
            Case sapBridgeType.E13
                Return "E13"
            Case sapBridgeType.E14
                Return "E14"
            Case sapBridgeType.E15
                Return "E15"
            Case sapBridgeType.E16
                Return "E16"
            Case sapBridgeType.E17
                Return "E17"
            Case sapBridgeType.E18
                Return "E18"
            Case sapBridgeType.E19
                Return "E19"
            Case sapBridgeType.E20
                Return "E20"
            Case sapBridgeType.E21
                Return "E21"
            Case sapBridgeType.E22
                Return "E22"
            Case sapBridgeType.E23
                Return "E23"
            Case sapBridgeType.E24
                Return "E24"
            Case sapBridgeType.E25
                Return "E25"

            Case sapBridgeType.P1
                Return "P1"
            Case sapBridgeType.P2
                Return "P2"
            Case sapBridgeType.P3
                Return "P3"
            Case sapBridgeType.P4
                Return "P4"
            Case sapBridgeType.P5
                Return "P5"
            Case sapBridgeType.P6
                Return "P6"
            Case sapBridgeType.P7
                Return "P7"
            Case sapBridgeType.P8
                Return "P8"

            Case sapBridgeType.R1
                Return "R1"
            Case sapBridgeType.R2
                Return "R2"
            Case sapBridgeType.R3
                Return "R3"
            Case sapBridgeType.R4
                Return "R4"
            Case sapBridgeType.R5
                Return "R5"
            Case sapBridgeType.R6
                Return "R6"
            Case sapBridgeType.R7
                Return "R7"
            Case sapBridgeType.R8
                Return "R8"
            Case sapBridgeType.R9
                Return "R9"
            Case sapBridgeType.R10
                Return "R10"
            Case sapBridgeType.R11
                Return "R11"

            Case sapBridgeType.Unrecognised
                Return "Unrecognised"
            Case sapBridgeType.Impossible
                Return "Impossible"
            Case Else
                ErrorAndExit("Data handling error: Unrecognised enum.")
                Return ""
        End Select
    End Function

    Public Function EnumToStringHLType(ByVal type As sapHeatLossType) As String
        ' Covers every value from 0 to 19; aliases print the text of the first name with their
        ' value. For example, pitched_roof (9) returns "Roof" and ExposedWall (8) returns
        ' "External Wall". WindowNoSill (20) and every value from 21 to 28 reach ErrorAndExit, and
        ' if that returns, the caller gets "Not Specified", the same text as a genuine
        ' NotSpecified.
        Select Case type
            Case sapHeatLossType.BasementFloor
                Return "Basement Floor"

            Case sapHeatLossType.ExposedFloor
                Return "Exposed Floor"

            Case sapHeatLossType.ExternalWall
                Return "External Wall"

            Case sapHeatLossType.GroundFloor
                Return "Ground Floor"

            Case sapHeatLossType.InternalCeiling
                Return "Internal Ceiling"

            Case sapHeatLossType.InternalWall
                Return "Internal Wall"

            Case sapHeatLossType.NotSpecified
                Return "Not Specified"

            Case sapHeatLossType.PartyCeiling
                Return "Party Ceiling"

            Case sapHeatLossType.PartyFloor
                Return "Party Floor"

            Case sapHeatLossType.PartyWall
                Return "Party Wall"

            Case sapHeatLossType.Roof
                Return "Roof"

            Case sapHeatLossType.RoofWindow
                Return "Roof Window"

            Case sapHeatLossType.SemiGlazedDoor
                Return "Semi-Glazed Door"

            Case sapHeatLossType.SolidDoor
                Return "Solid Door"

            Case sapHeatLossType.Window
                Return "Window"

            Case sapHeatLossType.InternalFloor
                Return "Internal Floor"

            Case sapHeatLossType.BasementWall
                Return "Basement Wall"

            Case sapHeatLossType.ColdLinkCeiling
                Return "Ceiling to Cold Area"

            Case sapHeatLossType.ColdLinkWall
                Return "Wall to Cold Area"

            Case sapHeatLossType.ColdLinkFloor
                Return "Floor to Cold Area"

            Case Else
                ErrorAndExit("Data handling error: Unrecognised enum.")
                Return "Not Specified"
        End Select
    End Function

    Public Function EnumToValueBridgePSI(ByVal type As sapBridgeType) As Single
        ' Returns a Single per bridge code. The listed values run from 0.0 (E17, P2, P3) up to 1.0
        ' (E1, E2, E23). Aliases share their target's number, e.g. E25_WindowLintelNoInsulation
        ' gives E25's 0.24.
        Select Case type
            Case sapBridgeType.E1
                Return 1.0

            Case sapBridgeType.E2
                Return 1.0

            Case sapBridgeType.E3
                Return 0.1

            Case sapBridgeType.E4
                Return 0.1

            Case sapBridgeType.E5
                Return 0.32

            Case sapBridgeType.E6
                Return 0.14

            Case sapBridgeType.E7
                Return 0.28

            Case sapBridgeType.E8
                Return 0.1

            Case sapBridgeType.E9
                Return 0.15

            Case sapBridgeType.E10
                Return 0.12

            Case sapBridgeType.E11
                Return 0.15

            Case sapBridgeType.E12
                Return 0.25

            Case sapBridgeType.E13
                Return 0.25

            Case sapBridgeType.E14
                Return 0.16

            Case sapBridgeType.E15
                Return 0.3

            Case sapBridgeType.E16
                Return 0.18

            Case sapBridgeType.E17
                Return 0.0

            Case sapBridgeType.E18
                Return 0.24

            Case sapBridgeType.E19
                Return 0.1

            Case sapBridgeType.E20
                Return 0.32

            Case sapBridgeType.E21
                Return 0.32

            Case sapBridgeType.E22
                Return 0.22

            Case sapBridgeType.E23
                Return 1.0

            Case sapBridgeType.E24
                Return 0.15

            Case sapBridgeType.E25
                Return 0.24

            Case sapBridgeType.P1
                Return 0.32

            Case sapBridgeType.P2
                Return 0.0

            Case sapBridgeType.P3
                Return 0.0

            Case sapBridgeType.P4
                Return 0.48

            Case sapBridgeType.P5
                Return 0.48

            Case sapBridgeType.P6
                Return 0.32

            Case sapBridgeType.P7
                Return 0.48

            Case sapBridgeType.P8
                Return 0.48

            Case sapBridgeType.R1
                Return 0.24

            Case sapBridgeType.R2
                Return 0.24

            Case sapBridgeType.R3
                Return 0.24

            Case sapBridgeType.R4
                Return 0.12

            Case sapBridgeType.R5
                Return 0.12

            Case sapBridgeType.R6
                Return 0.12

            Case sapBridgeType.R7
                Return 0.12

            Case sapBridgeType.R8
                Return 0.12

            Case sapBridgeType.R9
                Return 0.32

            Case sapBridgeType.R10
                Return 0.32

            Case sapBridgeType.R11
                Return 0.24

            Case Else
                ' Unlike the string lookups, an unlisted type does not call ErrorAndExit here.
                ' Unspecified, the status values, the Multi and special values, E26 and E27 all
                ' come back as 9999.0, far outside the 0.0 to 1.0 of the listed cases.
                Return 9999.0
        End Select
    End Function
End Module

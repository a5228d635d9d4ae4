' Converts one dwelling model into an XML document built from the NES6 types and writes it to
' disk, using the URN as the file name. ExportPlanAssessorXML seeds the document's Items with a
' setup block, job details and a dwelling summary. The DoNES routines then each build one group
' (storeys, roofs, walls, floors, openings, then thermal bridges with thermal mass) and append it
' through AddObjectToNES6, so the call order fixes the element order in the output. Roof, wall and
' floor export all read the same heat-loss element list by index and filter it by type.
' LivingAreaDetails holds the name, area and heat-loss type entries that the dwelling summary and
' floor export look up.
Imports System.IO
Imports System.Xml.Serialization
Friend Module modPlanAssessorXML
    ''' <summary>
    ''' Builds the whole document in memory and touches the disk only at the end, so an exception in
    ''' any DoNES routine leaves no file behind. When CreateSubdirectory is True the output goes
    ''' into an NHER folder beneath directorypath. The target folder is created if absent, and a
    ''' file named URN plus .xml is created or overwritten there.
    ''' </summary>
    Public Sub ExportPlanAssessorXML(ByVal directorypath As String, ByVal URN As String, ByVal myDwelling As clsSGDwelling, ByVal CreateSubdirectory As Boolean)

        Dim nes As New NES6

        ' Three slots, indices 0 to 2, hold the setup, job and dwelling blocks. After the array is
        ' assigned to Items, each DoNES routine extends it by one slot.
        Dim myArray(2) As Object

        Dim setup As New NESSetup6
        setup.Product = "NHER Plan Assessor"
        setup.Version = 6.1

        Dim job As New NESJobDetails6
        job = NewNESJobDetails6(URN)

        Dim thisdwel As New NESDwelling6

        With thisdwel
            ' Most dwelling fields are written as fixed constants rather than read from
            ' myDwelling. Within this block, only LivingNonHeatLossArea and URN come from the
            ' input.
            .DegreeDayRegion = -1
            .FlatType = -1
            .HabitableRooms = 0
            .HeatedRooms = 0
            .HeightAboveSeaLevel = -1
            .LivingNonHeatLossArea = 0

            ' Sums Rnd2 of the area of each LivingDetails entry whose HeatLossType is 15, applying
            ' Rnd2 per entry before adding. With no matching entries the total stays 0.
            For Each area In myDwelling.LivingDetails
                If area.HeatLossType = 15 Then
                    .LivingNonHeatLossArea += Rnd2(area.Area)
                End If
            Next

            .PropertyType = -1
            .Region = -1
            .ShelteredSides = -1
            .Storeys = -1
            .SummerOverheating = 1
            .Tariff = -1
            .Terrain = -1
            .URN = URN
            .Version = 1
            .WindSpeed = -1
        End With

        myArray(0) = setup
        myArray(1) = job
        myArray(2) = thisdwel

        nes.Items = myArray

        ' Each routine appends its group after those already in Items. The XML therefore lists the
        ' three seed blocks, then storeys, roofs, walls, floors, openings and finally the bridge
        ' and thermal-mass block.
        DoNESStoreys(nes, myDwelling)
        DoNESRoofs(nes, myDwelling)
        DoNESWalls(nes, myDwelling)
        DoNESFloors(nes, myDwelling)
        DoNESOpenings(nes, myDwelling)
        DoNESBridges(nes, myDwelling)

        Dim x As New XmlSerializer(GetType(NES6))
        Dim writer As TextWriter
        If CreateSubdirectory = True Then
            ' Path.Combine supplies the separator, so directorypath works with or without a
            ' trailing one.
            directorypath = System.IO.Path.Combine(directorypath, "NHER")
        End If
        ' CreateDirectory also creates any missing parent folders on the way.
        If Directory.Exists(directorypath) = False Then
            Directory.CreateDirectory(directorypath)
        End If

        'Open file for serialisation
        writer = New StreamWriter(System.IO.Path.Combine(directorypath, URN & ".xml"))

        'Serialize data and close file
        x.Serialize(writer, nes)
        ' Closing flushes the StreamWriter's buffered text to the file; without it the XML on disk
        ' could be left incomplete.
        writer.Close()

    End Sub

    ''' <summary>
    ''' Returns a job record whose text fields are empty strings and whose numeric fields are fixed
    ''' constants, with only URN taken from the caller. Created and LastModified each read the clock
    ''' separately, so they can differ slightly.
    ''' </summary>
    Public Function NewNESJobDetails6(ByVal URN As String) As NESJobDetails6

        '#######################################################
        'Job Details
        '#######################################################

        Dim thisjob As New NESJobDetails6

        With thisjob
            .AssessorNumber = -1
            .BatchID = -1
            .BlockHouseName = ""
            .Client = ""
            .County = ""
            .Created = Now
            .Description = ""
            .DesignReference = ""
            .DwellingCategory = 0
            .FlatLetterNo = ""
            .HouseNo = ""
            .LastModified = Now
            .Locality = ""
            .Postcode = ""
            .SAPVersion = "9.81"
            .Status = 0
            .Street = ""
            .SubmissionRef = ""
            .SurveyComplete = -1
            .Town = ""
            .URN = URN
            .Version = 1
        End With

        Return thisjob

    End Function

    ''' <summary>
    ''' Copies each storey's floor area, mean ceiling height and vertical index into one storeys
    ''' group. Storeys is indexed from 0 to NumStoreys - 1, so it must hold at least NumStoreys
    ''' entries. With zero storeys an empty group is still appended to the document.
    ''' </summary>
    Public Sub DoNESStoreys(ByRef NES As NES6, ByVal myDwelling As clsSGDwelling)

        Dim numstoreys As Integer = myDwelling.NumStoreys
        Dim count As Integer = 0

        Dim NS As New NESStoreysGroup6

        Do Until count >= numstoreys
            Dim astorey As clsSGStorey = myDwelling.Storeys(count)
            Dim nstorey As New NESStoreys6
            nstorey.Area = Rnd2(astorey.FloorArea)
            nstorey.Height = Rnd3(astorey.MeanCeilHt)
            nstorey.StoreyNumber = astorey.VerticalIndex
            AddStoreyToStoreyGrp6(NS, nstorey)
            count += 1
        Loop

        AddObjectToNES6(NES, NS)

    End Sub

    ''' <summary>
    ''' Walks every heat-loss element by index and turns flat roofs, pitched roofs and roof windows
    ''' into roof records; other types pass through the Select unmatched. Area is gross minus
    ''' openings before Rnd2, while GrossArea keeps the full figure: 50 gross with 6 of openings
    ''' gives Area from 44. The description is the first 18 characters of the name plus a
    ''' two-character type suffix, so it never exceeds 20 characters.
    ''' </summary>
    Public Sub DoNESRoofs(ByRef NES As NES6, ByVal myDwelling As clsSGDwelling)

        Dim numHLE As Integer = myDwelling.NumHLElements
        Dim count As Integer = 0

        Dim NR As New NESRoofsGroup6

        Do Until count >= numHLE

            Dim thisHLE As clsSGHeatLossElement = myDwelling.HLElements(count)

            Select Case thisHLE.HLType
                Case modSAPEnums.sapHeatLossType.FlatRoof, modSAPEnums.sapHeatLossType.PitchedRoof,
                      modSAPEnums.sapHeatLossType.RoofWindow

                    Dim thisRoof As New NESRoofs6

                    With thisRoof
                        .Area = Rnd2(thisHLE.GrossArea - thisHLE.OpeningArea)
                        .Description = Strings.Left(thisHLE.Name, 18)
                        .GrossArea = Rnd2(thisHLE.GrossArea)
                        If thisHLE.HLType = modSAPEnums.sapHeatLossType.FlatRoof Then
                            .Type = NES_ROOF_TYPE.FLAT
                            .Description = .Description & "-R"
                        ElseIf thisHLE.HLType = modSAPEnums.sapHeatLossType.RoofWindow Then
                            .Type = NES_ROOF_TYPE.Roof_window
                            .Description = .Description & "-I"
                        Else
                            .Type = NES_ROOF_TYPE.PITCHED
                            .Description = .Description & "-P"
                        End If
                        .UValue = Rnd3(thisHLE.UValue)
                    End With

                    AddRoofToRoofsGrp6(NR, thisRoof)

            End Select
            ' The increment sits outside the Select so that elements of unmatched types still
            ' advance the loop.
            count += 1
        Loop

        AddObjectToNES6(NES, NR)

    End Sub

    ''' <summary>
    ''' Emits one opening record per WindowDetails entry, in list order. Ref is the zero-based
    ''' position in that order, so it is unique within the group. Door and non-door openings are
    ''' told apart only by IsDoor and inclination.
    ''' </summary>
    Public Sub DoNESOpenings(ByRef NES As NES6, ByVal myDwelling As clsSGDwelling)

        Dim NO As New NESOpeningsGroup6
        Dim count As Integer = 0

        For Each wind As clsWindowDetails In myDwelling.WindowDetails

            Dim thisOpening As New NESOpenings6

            With thisOpening
                ' Description keeps up to 12 characters of the name. LocationDescription keeps up
                ' to 18 and always gains -E, so it tops out at 20.
                .Description = Strings.Left(wind.Name, 12)
                .DraughtProofing = -1
                .FrameFactor = wind.FractionPane
                .GlazingType = -1
                .Height = Rnd3(wind.Height)
                .LocationDescription = Strings.Left(wind.LocationDescription, 18) & "-E"
                ' Doors get type 2 whatever their pitch. Other openings get 5 below 80 degrees of
                ' inclination and 4 from 80 up, so 45 gives 5 and 90 gives 4.
                If wind.IsDoor = True Then
                    .OpeningType = 2
                Else
                    If wind.Inclination < 80 Then
                        .OpeningType = 5
                    Else
                        .OpeningType = 4
                    End If
                End If
                ' Openings with inclination under 10 get orientation 9 and their bearing is
                ' ignored; all others go through SectorFromOrient.
                If wind.Inclination < 10 Then
                    .Orientation = 9
                Else
                    .Orientation = SectorFromOrient(wind.Orientation)
                End If
                .OverhangDepth = -1
                .OverhangWidth = -1
                .Overshading = 1
                .Pitch = wind.Inclination
                .Ref = count
                .Source = 2
                .TransmittanceFactor = wind.GValue
                ' Weights frame and pane U-values by FractionPane and passes the result through
                ' Rnd3; the next line then adds 0.04 to its reciprocal. For FractionPane 0.7,
                ' frame 2.0 and pane 1.4 the mix is 0.3*2.0 + 0.7*1.4 = 1.58. If Rnd3 keeps 1.58,
                ' the stored value is 1/(1/1.58 + 0.04) ≈ 1.486.
                .UValue = Rnd3((1 - wind.FractionPane) * wind.FrameUValue + wind.FractionPane * wind.PaneUValue)
                ' This adjusted value is stored as computed, with no further Rnd3 applied.
                .UValue = 1 / ((1 / .UValue) + 0.04)
                .Width = Rnd3(wind.Width)
            End With

            AddOpeningToOpeningsGrp6(NO, thisOpening)
            count += 1
        Next

        AddObjectToNES6(NES, NO)

    End Sub

    ''' <summary>
    ''' Exports ground, exposed and internal floor elements, with Area net of openings and the same
    ''' 18-character-plus-suffix description as roofs and walls. Every other heat-loss type falls to
    ''' the empty Case Else and produces no floor record.
    ''' </summary>
    Public Sub DoNESFloors(ByRef NES As NES6, ByVal myDwelling As clsSGDwelling)

        Dim numHLE As Integer = myDwelling.NumHLElements
        Dim count As Integer = 0

        Dim NF As New NESFloorsGroup6

        Do Until count >= numHLE

            Dim thisHLE As clsSGHeatLossElement = myDwelling.HLElements(count)

            Select Case thisHLE.HLType
                Case modSAPEnums.sapHeatLossType.GroundFloor, modSAPEnums.sapHeatLossType.ExposedFloor, modSAPEnums.sapHeatLossType.InternalFloor

                    Dim thisFloor As New NESFloors6

                    With thisFloor
                        .Area = Rnd2(thisHLE.GrossArea - thisHLE.OpeningArea)
                        .Construction = -1
                        .Description = Strings.Left(thisHLE.Name, 18)
                        If thisHLE.HLType = modSAPEnums.sapHeatLossType.GroundFloor Then
                            .Type = NES_FLOOR_TYPE.BASEMENT
                            .Description = .Description & "-B"
                        ElseIf thisHLE.HLType = modSAPEnums.sapHeatLossType.ExposedFloor Then
                            .Type = NES_FLOOR_TYPE.EXPOSED
                            .Description = .Description & "-G"
                        ElseIf thisHLE.HLType = modSAPEnums.sapHeatLossType.InternalFloor Then
                            .Type = NES_FLOOR_TYPE.INTERNAL
                            .Description = .Description & "-E"
                        ElseIf thisHLE.HLType = modSAPEnums.sapHeatLossType.SemiExposedFloor _
                                Or thisHLE.HLType = modSAPEnums.sapHeatLossType.PartyFloor Then
                            .Type = NES_FLOOR_TYPE.PARTY
                            .Description = .Description & "-P"
                        Else
                            .Type = NES_FLOOR_TYPE.SEMI_EXPOSED
                            .Description = .Description & "-I"
                        End If
                        .UValue = Rnd3(thisHLE.UValue)

                        ' LivingArea comes from the first LivingDetails entry whose name and
                        ' heat-loss type both equal this element's; the type is compared by its
                        ' integer value. With no match, LivingArea keeps whatever a new NESFloors6
                        ' starts with.
                        For Each area In myDwelling.LivingDetails
                            If area.Name = thisHLE.Name _
                                    And area.HeatLossType = thisHLE.HLType Then
                                .LivingArea = Rnd2(area.Area)
                                Exit For
                            End If
                        Next

                    End With

                    AddFloorToFloorsGrp6(NF, thisFloor)
                Case Else

            End Select

            count += 1
        Loop

        AddObjectToNES6(NES, NF)

    End Sub

    ''' <summary>
    ''' Exports exposed, basement, internal and party walls. Internal and party walls both become
    ''' the PARTY type with a -P suffix, so the output cannot tell them apart. As for roofs, Area is
    ''' net of openings and GrossArea is the full area.
    ''' </summary>
    Public Sub DoNESWalls(ByRef NES As NES6, ByVal myDwelling As clsSGDwelling)

        Dim numHLE As Integer = myDwelling.NumHLElements
        Dim count As Integer = 0

        Dim NW As New NESWallsGroup6

        Do Until count >= numHLE

            Dim thisHLE As clsSGHeatLossElement = myDwelling.HLElements(count)

            Select Case thisHLE.HLType
                Case modSAPEnums.sapHeatLossType.ExposedWall, modSAPEnums.sapHeatLossType.BasementWall, _
                     modSAPEnums.sapHeatLossType.InternalWall, modSAPEnums.sapHeatLossType.PartyWall

                    Dim thisWall As New NESWalls6

                    With thisWall
                        .Area = Rnd2(thisHLE.GrossArea - thisHLE.OpeningArea)
                        .Construction = -1
                        .Description = Strings.Left(thisHLE.Name, 18)
                        .GrossArea = Rnd2(thisHLE.GrossArea)
                        If thisHLE.HLType = modSAPEnums.sapHeatLossType.ExposedWall Then
                            .Type = NES_WALL_TYPE.EXPOSED
                            .Description = .Description & "-E"
                        ElseIf thisHLE.HLType = modSAPEnums.sapHeatLossType.BasementWall Then
                            .Type = NES_WALL_TYPE.BASEMENT
                            .Description = .Description & "-B"
                        ElseIf thisHLE.HLType = modSAPEnums.sapHeatLossType.InternalWall _
                                Or thisHLE.HLType = modSAPEnums.sapHeatLossType.PartyWall Then
                            .Type = NES_WALL_TYPE.PARTY
                            .Description = .Description & "-P"
                        Else
                            .Type = NES_WALL_TYPE.SEMI_EXPOSED
                            .Description = .Description & "-I"
                        End If
                        .UValue = Rnd3(thisHLE.UValue)
                    End With

                    AddWallToWallsGrp6(NW, thisWall)
                Case Else

            End Select

            count += 1
        Loop

        AddObjectToNES6(NES, NW)

    End Sub

    ''' <summary>
    ''' Builds the single "other" block: fixed thermal-mass settings, the dwelling's thermal mass
    ''' parameter, and one thermal-bridge record per exported junction. Bridges flagged Ignore, and
    ''' those of types P7, Custom, R6 and R7, are left out. The block is appended even when it holds
    ''' no bridges.
    ''' </summary>
    Public Sub DoNESBridges(ByRef NES As NES6, ByVal myDwelling As clsSGDwelling)

        Dim numBridges As Integer = myDwelling.NumBridges
        Dim count As Integer = 0

        Dim NOther As New NESOther6
        With NOther
            .AutoPopulateThermalBridgeOpenings = 0
            .ThermalMass = 3
            ' GetThermalMassParameter computes this over all heat-loss elements and storeys, and
            ' the result then passes through Rnd3.
            .ThermalMassParameter = Rnd3(GetThermalMassParameter(myDwelling))
            .ThermalBridgingSpecification = 0
        End With

        Do Until count >= numBridges

            Dim thisBridge As clsSGBridge = myDwelling.Bridges(count)

            ' Every branch of this If and Select advances count itself. Any branch added later
            ' must do the same, or the loop never ends.
            If thisBridge.Ignore = True Then

                count += 1

            Else

                Select Case thisBridge.BridgeType
                    Case modSAPEnums.sapBridgeType.P7, modSAPEnums.sapBridgeType.Custom, _
                            modSAPEnums.sapBridgeType.R6, modSAPEnums.sapBridgeType.R7

                        count += 1

                    Case Else

                        Dim newItem As New NESThermalBridges6

                        With newItem
                            ' The psi value is the type's value from EnumToValueBridgePSI, not a
                            ' per-bridge figure, and PsiValueType is fixed at 0.
                            .JunctionName = GetNHERJunctionName(thisBridge.BridgeType)
                            .Length = Rnd3(thisBridge.Length)
                            .PsiValue = Rnd3(EnumToValueBridgePSI(thisBridge.BridgeType))
                            .PsiValueType = 0
                            ' Result multiplies the Rnd3 forms of Length and PsiValue, both of
                            ' which have already been through Rnd3. For length 12 and psi 0.05 it
                            ' is 0.6, provided Rnd3 leaves both unchanged.
                            .Result = Rnd3(.Length) * Rnd3(.PsiValue)
                            .ThermalBridgeTypeID = GetNHERBridgeID(thisBridge.BridgeType)
                        End With

                        AddBridgeToOther6(NOther, newItem)
                        count += 1

                End Select

            End If
        Loop

        AddObjectToNES6(NES, NOther)

    End Sub

    ''' <summary>
    ''' Maps a bearing in degrees to one of eight 45-degree sectors numbered 1 to 8, with sector 1
    ''' spanning 0/360. Every test is strictly greater-than, so a boundary value belongs to the
    ''' lower sector: 22.5 gives 1, 22.6 gives 2, 45 gives 2 and 350 gives 1. Negative bearings fall
    ''' to Case Else and give 1, and bearings above 360 also give 1.
    ''' </summary>
    Public Function SectorFromOrient(ByVal orient As Single) As Integer

        Select Case orient
            Case Is > 337.5
                Return 1
            Case Is > 292.5
                Return 8
            Case Is > 247.5
                Return 7
            Case Is > 202.5
                Return 6
            Case Is > 157.5
                Return 5
            Case Is > 112.5
                Return 4
            Case Is > 67.5
                Return 3
            Case Is > 22.5
                Return 2
            Case Else
                Return 1
        End Select

    End Function

    ''' <summary>
    ''' Returns the display text for a junction type. Several types share text, such as E3 and R2
    ''' both giving Sill and E4 and R3 both giving Jamb. Any type not listed, such as Custom, R6 or
    ''' R7, returns Unknown.
    ''' </summary>
    Public Function GetNHERJunctionName(ByVal type As modSAPEnums.sapBridgeType) As String

        Select Case type
            Case modSAPEnums.sapBridgeType.E1
                Return "Steel lintel with perforated steel base plate"
            Case modSAPEnums.sapBridgeType.E2
                Return "Other lintels (including other steel lintels)"
            Case modSAPEnums.sapBridgeType.E3
                Return "Sill"
            Case modSAPEnums.sapBridgeType.E4
                Return "Jamb"
            Case modSAPEnums.sapBridgeType.E5
                Return "Ground floor"
            Case modSAPEnums.sapBridgeType.E6
                Return "Intermediate floor within a dwelling"
            Case modSAPEnums.sapBridgeType.E7
                Return "Party floor between dwellings (in blocks of flats)"
            Case modSAPEnums.sapBridgeType.E8
                Return "Balcony within a dwelling"
            Case modSAPEnums.sapBridgeType.E9
                Return "Balcony between dwelling"
            Case modSAPEnums.sapBridgeType.E10
                Return "Eaves (insulation at ceiling level)"
            Case modSAPEnums.sapBridgeType.E11
                Return "Eaves (insulation at rafter level)"
            Case modSAPEnums.sapBridgeType.E12
                Return "Gable (insulation at ceiling level)"
            Case modSAPEnums.sapBridgeType.E13
                Return "Gable (insulation at rafter level)"
            Case modSAPEnums.sapBridgeType.E14
                Return "Flat Roof"
            Case modSAPEnums.sapBridgeType.E15
                Return "Flat Roof with parapet"
            Case modSAPEnums.sapBridgeType.E16
                Return "Corner (normal)"
            Case modSAPEnums.sapBridgeType.E17
                Return "Corner (inverted - internal area greater than external area)"
            Case modSAPEnums.sapBridgeType.E18
                Return "Party wall between dwellings"
            Case modSAPEnums.sapBridgeType.E19
                Return "Ground floor (inverted)"
            Case modSAPEnums.sapBridgeType.E20
                Return "Exposed floor (normal)"
            Case modSAPEnums.sapBridgeType.E21
                Return "Exposed floor (inverted)"
            Case modSAPEnums.sapBridgeType.E22
                Return "Basement floor"
            Case modSAPEnums.sapBridgeType.E23
                Return "Balcony within or between dwellings, balcony support penetrates wall insulation"
            Case modSAPEnums.sapBridgeType.E24
                Return "Eaves (insulation at ceiling level - inverted)"
            Case modSAPEnums.sapBridgeType.E25
                Return "Staggered party wall between dwellings"


            Case modSAPEnums.sapBridgeType.P1
                Return "Ground Floor"
            Case modSAPEnums.sapBridgeType.P2
                Return "Intermediate floor within a dwelling"
            Case modSAPEnums.sapBridgeType.P3
                Return "Party floor between dwellings (in flats)"
            Case modSAPEnums.sapBridgeType.P4
                Return "Roof (insulation at ceiling level)"
            Case modSAPEnums.sapBridgeType.P5
                Return "Roof (insulation at rafter level)"
            Case modSAPEnums.sapBridgeType.P6
                Return "Ground Floor (inverted)"
            Case modSAPEnums.sapBridgeType.P7
                Return "Exposed floor (normal)"
            Case modSAPEnums.sapBridgeType.P8
                Return "Exposed floor (inverted)"

            Case modSAPEnums.sapBridgeType.R1
                Return "Head"
            Case modSAPEnums.sapBridgeType.R2
                Return "Sill"
            Case modSAPEnums.sapBridgeType.R3
                Return "Jamb"
            Case modSAPEnums.sapBridgeType.R4
                Return "Ridge (vaulted ceiling)"
            Case modSAPEnums.sapBridgeType.R5
                Return "Ridge (inverted)"
            Case modSAPEnums.sapBridgeType.R8
                Return "Roof wall (rafter)"
            Case Else
                Return "Unknown"
        End Select

    End Function

    ''' <summary>
    ''' Maps a junction type to the number written as ThermalBridgeTypeID, and the numbers do not
    ''' follow enum order. E19 to E22 take 5 to 8 while E6 starts at 9, and P6 takes 26, between P1
    ''' at 25 and P2 at 27. Any type not listed returns 0.
    ''' </summary>
    Public Function GetNHERBridgeID(ByVal type As modSAPEnums.sapBridgeType) As Integer

        Select Case type
            Case modSAPEnums.sapBridgeType.E1
                Return 0
            Case modSAPEnums.sapBridgeType.E2
                Return 1
            Case modSAPEnums.sapBridgeType.E3
                Return 2
            Case modSAPEnums.sapBridgeType.E4
                Return 3
            Case modSAPEnums.sapBridgeType.E5
                Return 4
            Case modSAPEnums.sapBridgeType.E6
                Return 9
            Case modSAPEnums.sapBridgeType.E7
                Return 10
            Case modSAPEnums.sapBridgeType.E8
                Return 11
            Case modSAPEnums.sapBridgeType.E9
                Return 12
            Case modSAPEnums.sapBridgeType.E10
                Return 14
            Case modSAPEnums.sapBridgeType.E11
                Return 16
            Case modSAPEnums.sapBridgeType.E12
                Return 17
            Case modSAPEnums.sapBridgeType.E13
                Return 18
            Case modSAPEnums.sapBridgeType.E14
                Return 19
            Case modSAPEnums.sapBridgeType.E15
                Return 20
            Case modSAPEnums.sapBridgeType.E16
                Return 21
            Case modSAPEnums.sapBridgeType.E17
                Return 22
            Case modSAPEnums.sapBridgeType.E18
                Return 23
            Case modSAPEnums.sapBridgeType.E19
                Return 5
            Case modSAPEnums.sapBridgeType.E20
                Return 6
            Case modSAPEnums.sapBridgeType.E21
                Return 7
            Case modSAPEnums.sapBridgeType.E22
                Return 8
            Case modSAPEnums.sapBridgeType.E23
                Return 13
            Case modSAPEnums.sapBridgeType.E24
                Return 15
            Case modSAPEnums.sapBridgeType.E25
                Return 24

            Case modSAPEnums.sapBridgeType.P1
                Return 25
            Case modSAPEnums.sapBridgeType.P2
                Return 27
            Case modSAPEnums.sapBridgeType.P3
                Return 28
            Case modSAPEnums.sapBridgeType.P4
                Return 31
            Case modSAPEnums.sapBridgeType.P5
                Return 32
            Case modSAPEnums.sapBridgeType.P6
                Return 26
            Case modSAPEnums.sapBridgeType.P7
                Return 29
            Case modSAPEnums.sapBridgeType.P8
                Return 30

            Case modSAPEnums.sapBridgeType.R1
                Return 33
            Case modSAPEnums.sapBridgeType.R2
                Return 34
            Case modSAPEnums.sapBridgeType.R3
                Return 35
            Case modSAPEnums.sapBridgeType.R4
                Return 36
            Case modSAPEnums.sapBridgeType.R5
                Return 37
            Case modSAPEnums.sapBridgeType.R8
                Return 40
            Case Else
                Return 0
        End Select

    End Function

    ''' <summary>
    ''' Sums kappa times net area (gross minus openings) over every heat-loss element, then divides
    ''' by the total floor area of all storeys. One element with kappa 100, gross 20 and openings 4,
    ''' over two storeys of 40, gives 100*16/80 = 20. With no storeys the divisor is 0, and Double
    ''' division then yields infinity or NaN rather than throwing. No return type is declared, so
    ''' the Double is returned as Object.
    ''' </summary>
    Public Function GetThermalMassParameter(ByVal myDwel As clsSGDwelling)

        Dim ThermalMass As Double = 0
        Dim area As Double = 0

        Dim count As Integer = 0
        Dim numHLE As Integer = myDwel.NumHLElements

        Do Until count >= numHLE

            Dim thisHLE As clsSGHeatLossElement = myDwel.HLElements(count)

            thisHLE = myDwel.HLElements(count)
            ThermalMass = ThermalMass + (thisHLE.KappaValue * (thisHLE.GrossArea - thisHLE.OpeningArea))

            count = count + 1

        Loop

        Dim numstoreys As Integer = myDwel.NumStoreys
        count = 0

        Do Until count >= numstoreys

            Dim astorey As clsSGStorey = myDwel.Storeys(count)
            area = area + astorey.FloorArea
            count += 1
        Loop

        Return (ThermalMass / area)

    End Function

    ''' <summary>
    ''' Appends one object to the document's Items. ReDim Preserve to the old Length raises the
    ''' upper bound by one, so three items (0 to 2) become four with the new one at index 3. A
    ''' Nothing array starts as a single slot. The grown array is a new copy on each call, and the
    ''' append only takes effect because it is assigned back to Items.
    ''' </summary>
    Public Sub AddObjectToNES6(ByRef _NES As NES6, ByRef _Object As Object)
        Dim strArray() As Object = _NES.Items

        If Not (strArray Is Nothing) Then
            ReDim Preserve strArray(strArray.Length)
        Else
            ReDim strArray(0)
        End If

        strArray(UBound(strArray)) = _Object

        _NES.Items = strArray
    End Sub

    ''' <summary>
    ''' Uses the same grow-by-one append as AddObjectToNES6, applied to a storeys group's Items.
    ''' </summary>
    Public Sub AddStoreyToStoreyGrp6(ByRef _SG As NESStoreysGroup6, ByRef _Object As Object)
        Dim strArray() As Object = _SG.Items

        If Not (strArray Is Nothing) Then
            ReDim Preserve strArray(strArray.Length)
        Else
            ReDim strArray(0)
        End If

        strArray(UBound(strArray)) = _Object

        _SG.Items = strArray
    End Sub

    ''' <summary>
    ''' Appends one roof record to the roofs group, growing Items by one slot and writing the array
    ''' back.
    ''' </summary>
    Private Sub AddRoofToRoofsGrp6(ByRef _RG As NESRoofsGroup6, ByRef _Object As Object)

        Dim strArray() As Object = _RG.Items

        If Not (strArray Is Nothing) Then
            ReDim Preserve strArray(strArray.Length)
        Else
            ReDim strArray(0)
        End If

        strArray(UBound(strArray)) = _Object

        _RG.Items = strArray

    End Sub

    ''' <summary>
    ''' Appends one wall record to the walls group, growing Items by one slot and writing the array
    ''' back.
    ''' </summary>
    Private Sub AddWallToWallsGrp6(ByRef _WG As NESWallsGroup6, ByRef _Object As Object)

        Dim strArray() As Object = _WG.Items

        If Not (strArray Is Nothing) Then
            ReDim Preserve strArray(strArray.Length)
        Else
            ReDim strArray(0)
        End If

        strArray(UBound(strArray)) = _Object

        _WG.Items = strArray

    End Sub

    ''' <summary>
    ''' Appends one floor record to the floors group, growing Items by one slot and writing the
    ''' array back.
    ''' </summary>
    Private Sub AddFloorToFloorsGrp6(ByRef _FG As NESFloorsGroup6, ByRef _Object As Object)

        Dim strArray() As Object = _FG.Items

        If Not (strArray Is Nothing) Then
            ReDim Preserve strArray(strArray.Length)
        Else
            ReDim strArray(0)
        End If

        strArray(UBound(strArray)) = _Object

        _FG.Items = strArray

    End Sub

    ''' <summary>
    ''' Appends one opening record to the openings group, growing Items by one slot and writing the
    ''' array back.
    ''' </summary>
    Private Sub AddOpeningToOpeningsGrp6(ByRef _OG As NESOpeningsGroup6, ByRef _Object As Object)

        Dim strArray() As Object = _OG.Items

        If Not (strArray Is Nothing) Then
            ReDim Preserve strArray(strArray.Length)
        Else
            ReDim strArray(0)
        End If

        strArray(UBound(strArray)) = _Object

        _OG.Items = strArray

    End Sub

    ''' <summary>
    ''' Appends one thermal-bridge record to the other block's Items, so bridges appear in the order
    ''' DoNESBridges accepts them.
    ''' </summary>
    Private Sub AddBridgeToOther6(ByRef _OG As NESOther6, ByRef _Object As Object)

        Dim strArray() As Object = _OG.Items

        If Not (strArray Is Nothing) Then
            ReDim Preserve strArray(strArray.Length)
        Else
            ReDim strArray(0)
        End If

        strArray(UBound(strArray)) = _Object

        _OG.Items = strArray

    End Sub


End Module

''' <summary>
''' Holds one living-area entry: a name, an area and a heat-loss type. The export matches entries to
''' floor elements on name plus type, and sums the areas of entries with type 15 into the dwelling
''' record.
''' </summary>
Public Class LivingAreaDetails

    Private NameField As String
    Private AreaField As Single
    Private HeatLossTypeField As modSAPEnums.sapHeatLossType

    Public Property Name() As String
        Get
            Return NameField
        End Get
        Set(value As String)
            NameField = value
        End Set
    End Property

    Public Property Area() As Single
        Get
            Return AreaField
        End Get
        Set(value As Single)
            AreaField = value
        End Set
    End Property

    ''' <summary>
    ''' Exposed as Integer but stored as the sapHeatLossType enum, so reads and writes convert
    ''' between the two implicitly. This conversion is what lets callers compare it both with the
    ''' literal 15 and with an element's HLType.
    ''' </summary>
    Public Property HeatLossType() As Integer
        Get
            Return HeatLossTypeField
        End Get
        Set(value As Integer)
            HeatLossTypeField = value
        End Set
    End Property

End Class

' Builds a JPADesigner object graph from a clsSGDwelling and writes it with XmlSerializer to an
' XML file named after the dwelling. ExportJPADesignerXML fills a fixed report header and
' assessment date, then DoSAP10Data hands off to DoPropertyDetails. That method builds the
' openings from the window details first and then the single building part: thermal bridges,
' walls, roofs and floor dimensions. One HLECounter is passed through the wall and roof builders
' and records element names in the order they are written. Afterwards each opening whose Location
' matches a recorded name is renamed to the numbered JPA label, such as "Walls (2)".
#Region "Imports"

Imports System.Xml.Serialization

#End Region

Module modJPADesignerXML

#Region "HLECounter"

    ''' <summary>
    ''' Per-category tallies plus parallel name lists. Each increment is paired with an Add, so a
    ''' name's list position + 1 equals the number in its generated label.
    ''' </summary>
    Private Class HLECounter

        ''' <summary>
        ''' The wall, internal wall and roof counts supply the n in "Walls (n)", "Internal wall (n)"
        ''' and "Roof (n)". The party counts only tally, because party labels carry no number.
        ''' </summary>
        Public intwallcount As Integer = 0
        Public partyceilingcount As Integer = 0
        Public partywallcount As Integer = 0
        Public roofcount As Integer = 0
        Public wallcount As Integer = 0

        ''' <summary>
        ''' Source element names in the order their JPA entries were created. DoPropertyDetails
        ''' searches these after DoBuildingPart has run, so they are empty before then.
        ''' </summary>
        Public intWallsNamesOld As New List(Of String)
        Public partyCeilingsNamesOld As New List(Of String)
        Public partyWallsNamesOld As New List(Of String)
        Public roofsNamesOld As New List(Of String)
        Public wallsNamesOld As New List(Of String)

    End Class

#End Region 'HLECounter

#Region "Public Methods"

    ''' <summary>
    ''' Writes to directoryPath\&lt;dwelling name&gt;.xml, or to directoryPath\JPA\&lt;dwelling
    ''' name&gt;.xml when CreateSubdirectory is True. The directory is created if absent, and an
    ''' existing file of the same name is overwritten by the StreamWriter.
    ''' </summary>
    Public Sub ExportJPADesignerXML(ByVal directoryPath As String,
                                    ByVal myDwelling As clsSGDwelling,
                                    ByVal CreateSubdirectory As Boolean)

        Dim jpaDes As New JPADesigner()
        'End user can not change SAP and SAP Data versions
        jpaDes.SAPVersion = "10.2"
        jpaDes.SAPDataVersion = "10.2"
        DoReportHeader(jpaDes)
        Dim ass As New JPASAPEnergyAssessment()
        ' Uses the local date in ISO year-month-day form, the same format the report header dates
        ' use.
        ass.AssessmentDate = Today().ToString("yyyy-MM-dd")
        jpaDes.EnergyAssessment = ass
        DoSAP10Data(jpaDes, myDwelling)

        'Save the data to a file
        Dim writer As XmlSerializer = New XmlSerializer(GetType(JPADesigner))
        ' The subdirectory is appended before the existence check, so the JPA folder itself is
        ' what gets created when needed.
        If CreateSubdirectory Then
            directoryPath = System.IO.Path.Combine(directoryPath, "JPA")
        End If
        If Not System.IO.Directory.Exists(directoryPath) Then System.IO.Directory.CreateDirectory(directoryPath)
        ' The file name is taken straight from the dwelling's Name, so two dwellings with the same
        ' name write to the same file.
        Dim file As System.IO.TextWriter = New System.IO.StreamWriter(System.IO.Path.Combine(directoryPath, myDwelling.Name & ".xml"))
        writer.Serialize(file, jpaDes)
        file.Close()

    End Sub

    ''' <summary>
    ''' Fills a placeholder header with fixed codes, today's date for all three dates and an empty
    ''' RRN GUID. The address fields are set to empty strings rather than left as Nothing, so their
    ''' elements are present in the output.
    ''' </summary>
    Sub DoReportHeader(jpad As JPADesigner)

        'This data gets replaced with real values on import but must be included to start with
        Dim rep As New JPASAPReportHeader()
        rep.RRN = System.Guid.Empty
        With rep
            .InspectionDate = Today().ToString("yyyy-MM-dd")
            .ReportType = 3
            .CompletionDate = Today().ToString("yyyy-MM-dd")
            .RegistrationDate = Today().ToString("yyyy-MM-dd")
            .Status = "entered"
            .LanguageCode = 1
            .Tenure = "ND"
            .TransactionType = 6
            .SellerCommissionReport = "N"
            .PropertyType = 2
            .RegionCode = 1
            .CountryCode = "ENG"
            Dim prop As New JPASAPProperty
            prop.UPRN = ""
            Dim add As New JPASAPAddress
            add.AddressLine1 = ""
            add.AddressLine2 = ""
            add.AddressLine3 = ""
            add.PostTown = ""
            add.Postcode = ""
            prop.Address = add
            .PropertyProp = prop
        End With

        jpad.ReportHeader = rep

    End Sub

    ''' <summary>
    ''' Wraps the property details in a SAP10Data node with DataType 1 and attaches it to the
    ''' designer object.
    ''' </summary>
    Sub DoSAP10Data(jpad As JPADesigner,
                     ByVal dwel As clsSGDwelling)

        Dim d As New JPASAP10Data
        d.DataType = 1
        DoPropertyDetails(d, dwel)
        jpad.SAP10Data = d

    End Sub

    ''' <summary>
    ''' The order here matters. Openings are created before the building part and attached to jpBP
    ''' first, so they lead its Items. Their Location values can only be rewritten after
    ''' DoBuildingPart has filled hlec's name lists.
    ''' </summary>
    Sub DoPropertyDetails(sttd As JPASAP10Data, ByVal dwel As clsSGDwelling)

        Dim p As New JPASAPPropertyDetails
        p.PropertyType = 2
        ' Only the living area is taken from the dwelling; the orientation and overshading codes
        ' are fixed.
        p.LivingArea = Rnd3(dwel.LivingAreaArea)
        p.Orientation = 1
        p.WindowsOvershading = 1

        Dim sheat As New JPASAPHeating
        Dim md As New JPAMainHeatingDetails
        Dim mh As New JPAMainHeating
        ' A single main heating system with category 2 and a fraction of 1, meaning it supplies
        ' all the heating.
        mh.MainHeatingNumber = 1
        mh.MainHeatingCategory = 2
        mh.MainHeatingFraction = 1
        md.MainHeating = mh
        sheat.MainHeatingDetails = md
        p.SAPHeating = sheat

        Dim es As New JPASAPEnergySource
        es.ElectricityTariff = 1
        p.SAPEnergySource = es

        Dim bp As New JPASAPBuildingParts
        Dim jpBP As New JPASAPBuildingPart
        Dim ots As New JPASAPOpeningTypes
        Dim sos As New JPASAPOpenings 'this should not be null
        Dim hlec As New HLECounter
        ' Fills ots and sos from the dwelling's windows; each opening's Location still holds the
        ' window's location description at this point.
        DoOpeningTypesAndSapOpenings(ots, sos, dwel)
        'Build openings list and fix the Location to match the names used in the wall list
        If sos.Items IsNot Nothing AndAlso sos.Items.Count > 0 Then AddObjectToBuildingPart(jpBP, sos)
        p.SAPOpeningTypes = ots

        ' Builds the walls, roofs, floors and bridges, and records the element names in hlec as
        ' they are emitted.
        DoBuildingPart(jpBP, dwel, hlec)
        bp.SAPBuildingPart = {jpBP}
        p.SAPBuildingParts = bp

        'Loop through each opening, finding the matching element name in the doc, and then changing the opening
        'Location to match the element name in JPA. We label the openings 1, 2, 3 etc.
        If sos.Items IsNot Nothing AndAlso sos.Items.Count > 0 Then
            ' For each opening, the lists are searched in this order: walls, roofs, internal
            ' walls, party walls, party ceilings. The first exact match wins. For example, a
            ' window located on the third external wall emitted becomes "Walls (3)". An opening
            ' whose Location matches no name keeps its original text.
            For Each op As JPASAPOpening In sos.Items
                Dim found As Boolean = False
                'We have to make this struggle easier by changing requirement for walls group to be in sequence then type
                'e.g. 1 ext, 1 int, 2 ext, 2 int and not 1 ext, 2 ext, 1 int, 2 int order
                For Each w As String In hlec.wallsNamesOld
                    If w = op.Location Then
                        found = True
                        ' IndexOf returns the first occurrence, so if two elements share a name
                        ' every opening on either one maps to the lower number.
                        op.Location = $"Walls ({hlec.wallsNamesOld.IndexOf(w) + 1})"
                        Exit For
                    End If
                Next
                If Not found Then
                    For Each r As String In hlec.roofsNamesOld
                        If r = op.Location Then
                            found = True
                            op.Location = $"Roof ({hlec.roofsNamesOld.IndexOf(r) + 1})"
                            Exit For
                        End If
                    Next
                End If
                If Not found Then
                    For Each iw As String In hlec.intWallsNamesOld
                        If iw = op.Location Then
                            found = True
                            ' Internal walls are numbered independently of external walls, so
                            ' "Internal wall (1)" and "Walls (1)" can both exist.
                            op.Location = $"Internal wall ({hlec.intWallsNamesOld.IndexOf(iw) + 1})"
                            Exit For
                        End If
                    Next
                End If
                If Not found Then
                    For Each par As String In hlec.partyWallsNamesOld
                        If par = op.Location Then
                            found = True
                            ' Party walls and party floors all share the unnumbered label, so no
                            ' index is needed.
                            op.Location = "Party wall"
                            Exit For
                        End If
                    Next
                End If
                If Not found Then
                    For Each pac As String In hlec.partyCeilingsNamesOld
                        If pac = op.Location Then
                            found = True
                            op.Location = "Party ceiling"
                            Exit For
                        End If
                    Next
                End If
            Next
        End If

        ' All flue, chimney and fan counts are written as zero; only the pressure test code (2) is
        ' set to something else.
        Dim v As New JPASAPVentilation
        v.ClosedFluesCount = 0
        v.BoilersFluesCount = 0
        v.OtherFluesCount = 0
        v.OpenChimneysCount = 0
        v.BlockedChimneysCount = 0
        v.OpenFluesCount = 0
        v.ExtractFansCount = 0
        v.PSVCount = 0
        v.FluelessGasFiresCount = 0
        v.PressureTest = 2
        p.SAPVentilation = v

        sttd.SAPPropertyDetails = p

    End Sub

    ''' <summary>
    ''' Creates one opening type and one opening per window, in collection order. Each pair shares
    ''' the same Name, so the opening can refer to its type by that name.
    ''' </summary>
    Sub DoOpeningTypesAndSapOpenings(ots As JPASAPOpeningTypes, sos As JPASAPOpenings, dwel As clsSGDwelling)

        'Create the openings types and openings from the window collection
        Dim OTCount As Integer = 0 'Tracks the number off openings so we can name them 1, 2, 3 etc.
        For Each w As clsWindowDetails In dwel.WindowDetails
            Dim ot As New JPASAPOpeningType()
            Dim so As New JPASAPOpening()
            With ot
                ' OTCount starts at 0, so the third window with LocationDescription "South wall"
                ' is named "2 South wall". The prefix keeps names unique when several windows
                ' share a location.
                .Name = OTCount & " " & w.LocationDescription
                .DataSource = 3
                ' Type codes: 2 for doors, 5 for anything inclined below 90 degrees (roof lights),
                ' and 4 otherwise. An inclination of exactly 90 therefore counts as a vertical
                ' window.
                If w.IsDoor Then
                    .Type = 2
                ElseIf w.Inclination < 90 Then
                    .Type = 5
                Else
                    .Type = 4
                End If
                ' Glazing type, gap, argon fill and frame type are fixed; only g-value, frame
                ' factor and U-value come from the window.
                .GlazingType = 12
                .GlazingGap = 3
                .IsArgonFilled = True
                .FrameType = 1
                .SolarTransmittance = Rnd3(w.GValue)
                .FrameFactor = Rnd3(w.FractionPane)
                .UValue = Rnd3(w.PaneUValue)
            End With
            With so
                ' Type is set to the opening type's Name, which is how this opening is linked to
                ' the type created above.
                .Name = ot.Name 'see below
                'Lut can not be indexed because the XML requires String, but JPA uses numbers as values in the list!! I will use name.
                'So set RoofLights openings type as "5" and roof light. In the end in spite of XML specifying a string you
                'can only refer by the number, even though you have to surround the number by double quote like a string
                .Type = ot.Name
                .Location = w.LocationDescription
                ' The same inclination test as the type code decides both the orientation and the
                ' pitch. Roof lights get orientation 9 and their inclination as a string pitch;
                ' other openings get the compass sector and no pitch.
                If w.Inclination < 90 Then
                    'JPA considers roof lights exposed
                    .Orientation = 9
                Else
                    .Orientation = SectorFromOrient(w.Orientation)
                End If
                .Width = Rnd3(w.Width)
                .Height = Rnd3(w.Height)
                If w.Inclination < 90 Then
                    .Pitch = CStr(Rnd3(w.Inclination))
                Else
                    .Pitch = Nothing
                End If
            End With
            ' Incremented after naming, so numbering is zero-based.
            OTCount += 1
            AddObjectToOpeningTypes(ots, ot)
            AddObjectToSAPOpenings(sos, so)
        Next

    End Sub

    ''' <summary>Add a number of individual HLE's to a building part. There
    ''' may by only three building parts in a JPA XML file.</summary>
    Private Sub DoBuildingPart(sbp As JPASAPBuildingPart, ByVal dwel As clsSGDwelling, counter As HLECounter)

        ' One building part with a fixed number, construction year and overshading code,
        ' identified by the dwelling's name.
        With sbp
            .BuildingPartNumber = 1
            .Identifier = dwel.Name
            .ConstructionYear = 2018
            .Overshading = 2

            ' Walks the bridges by index up to NumBridges. Bridges flagged Ignore are skipped, and
            ' so are the four lintel and other-linear types. Every remaining bridge gets its short
            ' type string, rounded length, a psi value looked up from its type, and source code 4.
            Dim bCount As Integer = dwel.NumBridges
            Dim bCounter As Integer = 0
            Dim tb As New JPASAPThermalBridges()
            tb.ThermalBridgeCode = 5 'Unknown JF Values

            While bCounter < bCount

                Dim br As clsSGBridge = dwel.Bridges(bCounter)

                ' The counter must be advanced before Continue While, or the loop would revisit
                ' the same bridge forever.
                If br.Ignore Then
                    bCounter += 1
                    Continue While
                End If

                Select Case br.BridgeType
                    Case sapBridgeType.E2_OtherLinearThermalBridges,
                                            sapBridgeType.E25_WindowLintelNoInsulation,
                                            sapBridgeType.E26_WindowLintelHalfInsulationOutside,
                                            sapBridgeType.E27_WindowLintelFullInsulationOutside
                        'Do nothing wit these four
                    Case Else

                        Dim thb As New JPASAPThermalBridge()

                        thb.ThermalBridgeType = EnumToStringShortBridgeType(br.BridgeType)
                        thb.Length = Rnd3(br.Length)
                        thb.PsiValue = EnumToValueBridgePSI(br.BridgeType)
                        thb.PsiValueSource = 4

                        AddObjectToThermalBridges(tb, thb)

                End Select

                bCounter += 1

            End While

            ' The element count bounds both passes below, which index HLElements from 0 to hlcount
            ' - 1.
            Dim hlcount As Integer = dwel.NumHLElements
            Dim hcounter As Integer = 0
            Dim wgroup As New JPASAPWallsGroup()
            Dim rgroup As New JPASAPRoofsGroup()
            ' Each floor dimension built below receives the same storeyHeight. For a one-storey
            ' dwelling it is the storey's Volume / FloorArea (250 / 100 = 2.5); otherwise it stays
            ' 0.
            Dim fdgroup As New JPASAPFloorDimensionsGroup()

            'storeyHeight is for floor areas, which need an average storeyheight for a zone of differing storey heights
            Dim storeyHeight As Single = 0
            'Only used for a one-storey house. Multi-storey houses would have 4 / 4+ dwellings each with their own storeyheight
            If dwel.NumStoreys = 1 Then storeyHeight = dwel.Storeys(0).Volume / dwel.Storeys(0).FloorArea

            'We do this differently than the other programs because changes in ordering and content in different version of JPA
            'The required lists:
            'Walls
            '   Internal Wall
            '   Party Wall
            '   Walls
            'Roofs
            '   Roof
            '   Party ceiling
            'Floors
            '   All floor types go to Floor dimensions list
            'Openings
            '   Windows, Doors, Rooflights

            'Get the required elements in the required order
            Dim hlesInScope As New List(Of clsSGHeatLossElement)
            ' First pass keeps only the five wall-like types and preserves their order in
            ' HLElements, which the per-type queries below rely on.
            For hleIndex As Integer = 0 To hlcount - 1 'Zero based
                Dim hle As clsSGHeatLossElement = dwel.HLElements(hleIndex)
                Select Case hle.HLType
                    Case sapHeatLossType.internal_wall,
                         sapHeatLossType.party_wall,
                         sapHeatLossType.external_wall,
                         sapHeatLossType.room_in_roof,
                         sapHeatLossType.party_floor
                        hlesInScope.Add(hle)
                End Select
            Next

            Dim selHLEs As New List(Of clsSGHeatLossElement)

            'All external walls
            selHLEs = (From hle As clsSGHeatLossElement In hlesInScope
                       Where hle.HLType = sapHeatLossType.external_wall
                       Select hle).ToList
            ' The wall groups are emitted in a fixed sequence: external walls, room-in-roof, party
            ' floors, party walls, then internal walls. This sequence sets the numbering, so two
            ' external walls and one room-in-roof element become Walls (1), Walls (2) and Walls
            ' (3).
            For Each hle As clsSGHeatLossElement In selHLEs
                Dim thewall As New JPASAPWall()
                WallDetailsFromHLE(thewall, hle, counter)
                AddObjectToWallsGroup(wgroup, thewall)
            Next
            'All room in roof walls
            selHLEs = (From hle As clsSGHeatLossElement In hlesInScope
                       Where hle.HLType = sapHeatLossType.room_in_roof
                       Select hle).ToList
            ' Room-in-roof elements fall into the external wall branch of WallDetailsFromHLE, so
            ' they continue the "Walls (n)" numbering.
            For Each hle As clsSGHeatLossElement In selHLEs
                Dim thewall As New JPASAPWall()
                WallDetailsFromHLE(thewall, hle, counter)
                AddObjectToWallsGroup(wgroup, thewall)
            Next
            'All party floors
            selHLEs = (From hle As clsSGHeatLossElement In hlesInScope
                       Where hle.HLType = sapHeatLossType.party_floor
                       Select hle).ToList
            ' Party floors are written as walls labelled "Party wall".
            For Each hle As clsSGHeatLossElement In selHLEs
                Dim thewall As New JPASAPWall()
                WallDetailsFromHLE(thewall, hle, counter)
                AddObjectToWallsGroup(wgroup, thewall)
            Next
            'All party walls
            selHLEs = (From hle As clsSGHeatLossElement In hlesInScope
                       Where hle.HLType = sapHeatLossType.party_wall
                       Select hle).ToList
            For Each hle As clsSGHeatLossElement In selHLEs
                Dim thewall As New JPASAPWall()
                WallDetailsFromHLE(thewall, hle, counter)
                AddObjectToWallsGroup(wgroup, thewall)
            Next
            'All internal walls
            selHLEs = (From hle As clsSGHeatLossElement In hlesInScope
                       Where hle.HLType = sapHeatLossType.internal_wall
                       Select hle).ToList
            ' Internal walls come last and have their own counter, starting at 1.
            For Each hle As clsSGHeatLossElement In selHLEs
                Dim thewall As New JPASAPWall()
                WallDetailsFromHLE(thewall, hle, counter)
                AddObjectToWallsGroup(wgroup, thewall)
            Next

            'All roofs and floors
            'Windows, Doors, Rooflights are done in openngs code
            'Loop through the hle collection grabbing floors, ceilings and roofs and processing them to the group objects
            'We don't deal with openings here. They need to go into a separate list, but it is a list of ALL openings. So create it prior to the buildingpart
            hcounter = 0
            ' Second pass over every element, in original order. Pitched roofs and party or flat
            ' ceilings go to the roofs group, and the four floor types go to the floor dimensions
            ' group. Types already handled or excluded fall through the first Case. Any other type
            ' triggers the debug message and is dropped.
            While hcounter < hlcount

                Dim hle As clsSGHeatLossElement = dwel.HLElements(hcounter)
                Select Case hle.HLType

                    'Walls have been handled above, openings are done elsewhere
                    Case sapHeatLossType.window,
                             sapHeatLossType.door,
                             sapHeatLossType.roof_window,
                             sapHeatLossType.exposed_floor,
                             sapHeatLossType.external_wall,
                             sapHeatLossType.party_wall,
                             sapHeatLossType.internal_wall,
                             sapHeatLossType.roof_light,
                             sapHeatLossType.roof,
                             sapHeatLossType.room_in_roof,
                             sapHeatLossType.party_floor

                        'Ignore these
                    Case sapHeatLossType.pitched_roof,
                             sapHeatLossType.party_ceiling,
                             sapHeatLossType.flat_ceiling
                        Dim theroof As New JPASAPRoof()
                        RoofDetailsFromHLE(theroof, hle, counter)
                        AddObjectToRoofsGroup(rgroup, theroof)
                    Case sapHeatLossType.solid_floor,
                             sapHeatLossType.ground_floor,
                             sapHeatLossType.party_solid_floor,
                             sapHeatLossType.party_exposed_floor
                        Dim thefloor As New JPASAPFloorDimension()
                        FloorDimensionDetailsFromHLE(thefloor, hle, storeyHeight)
                        AddObjectToFloorDimensionsGroup(fdgroup, thefloor)
                    Case Else
                        DBGVITAL("SOMETHING IS MISSING")
                End Select

                'Go around the loop again
                hcounter += 1

            End While
            ' Empty groups are not attached. Items end up ordered as openings, floor dimensions,
            ' roofs, thermal bridges, walls.
            If fdgroup.Items IsNot Nothing AndAlso fdgroup.Items.Count > 0 Then AddObjectToBuildingPart(sbp, fdgroup)

            'Test for roofs has to be here because we need to add under bp
            If rgroup.Items IsNot Nothing AndAlso rgroup.Items.Count > 0 Then AddObjectToBuildingPart(sbp, rgroup)
            If tb.Items IsNot Nothing AndAlso tb.Items.Count > 0 Then AddObjectToBuildingPart(sbp, tb)

            If wgroup.Items IsNot Nothing AndAlso wgroup.Items.Count > 0 Then AddObjectToBuildingPart(sbp, wgroup)

        End With

    End Sub

#End Region 'Public Methods

#Region "Next Level Private Methods"

    ''' <summary>
    ''' Roofs are numbered in HLElements order. Flat ceilings are treated like party ceilings: they
    ''' share the unnumbered "Party ceiling" label and the party ceiling name list.
    ''' </summary>
    Private Sub RoofDetailsFromHLE(r As JPASAPRoof, hle As clsSGHeatLossElement, counter As HLECounter)

        Dim rName As String
        Select Case hle.HLType
            Case sapHeatLossType.party_ceiling, sapHeatLossType.flat_ceiling
                counter.partyceilingcount += 1
                counter.partyCeilingsNamesOld.Add(hle.Name)
                rName = "Party ceiling"
            Case Else
                counter.roofcount += 1
                counter.roofsNamesOld.Add(hle.Name)
                rName = $"Roof ({counter.roofcount})"
        End Select
        r.Name = rName
        ' The description combines the source name with the element type text, so the original
        ' identity survives the renaming to numbered labels.
        r.Description = hle.Name & " " & EnumToStringHLType(hle.HLType)
        r.RoofType = JPASurfaceType(hle.HLType)
        r.TotalRoofArea = Rnd3(hle.GrossArea)
        r.UValue = Rnd3(hle.UValue)
        r.KappaValue = Rnd3(hle.KappaValue)

    End Sub

    ''' <summary>
    ''' Storey is always 0. The heat loss area equals the gross area for solid, ground, exposed and
    ''' party exposed floors and is 0 for the others, so a party solid floor contributes floor area
    ''' but no heat loss area.
    ''' </summary>
    Public Sub FloorDimensionDetailsFromHLE(fd As JPASAPFloorDimension, hle As clsSGHeatLossElement, storeyHeight As Single)

        With fd
            .Storey = 0
            .Description = hle.Name
            .FloorType = JPASurfaceType(hle.HLType)
            .TotalFloorArea = Rnd3(hle.GrossArea)
            .StoreyHeight = Rnd3(storeyHeight)
            Select Case hle.HLType
                Case sapHeatLossType.solid_floor, sapHeatLossType.ground_floor, sapHeatLossType.exposed_floor,
                        sapHeatLossType.party_exposed_floor
                    .HeatLossArea = Rnd3(hle.GrossArea)
                Case Else
                    .HeatLossArea = 0
            End Select
            .UValue = Rnd3(hle.UValue)
            .KappaValue = Rnd3(hle.KappaValue)
        End With

    End Sub

    ''' <summary>
    ''' Labels and records one wall. Any type other than internal wall, party wall or party floor
    ''' (external walls and room-in-roof here) takes the numbered "Walls (n)" branch.
    ''' </summary>
    Private Sub WallDetailsFromHLE(w As JPASAPWall, hle As clsSGHeatLossElement,
                                        counter As HLECounter)

        Dim wname As String
        Select Case hle.HLType
            Case sapHeatLossType.internal_wall
                counter.intwallcount += 1
                counter.intWallsNamesOld.Add(hle.Name)
                wname = $"Internal wall ({counter.intwallcount})"
            Case sapHeatLossType.party_wall, sapHeatLossType.party_floor
                counter.partywallcount += 1
                counter.partyWallsNamesOld.Add(hle.Name)
                ' The count still increments even though the label has no number.
                wname = $"Party wall"
            Case Else
                counter.wallcount += 1
                counter.wallsNamesOld.Add(hle.Name)
                wname = $"Walls ({counter.wallcount})"
        End Select

        w.Name = wname
        w.Description = hle.Name & " " & EnumToStringHLType(hle.HLType)
        w.WallType = JPASurfaceType(hle.HLType)
        w.TotalWallArea = Rnd3(hle.GrossArea)
        w.UValue = Rnd3(hle.UValue)
        ' Curtain walling is never set; the area, U-value and kappa are rounded copies of the
        ' element's values.
        w.IsCurtainWalling = False
        w.KappaValue = Rnd3(hle.KappaValue)

    End Sub

#End Region 'Next Level Private Methods

#Region "Utilities"


    ''' <summary>Return the SurfaceType enum required by JPA according
    ''' to the SAP wall type.</summary>
    Public Function JPASurfaceType(sgWallType As Integer) As Object

        ' Returns a boxed Integer code: 1 for solid floors and room-in-roof; 2 for ground floors,
        ' external walls and pitched roofs; 4 for all party types and flat ceilings; 5 for
        ' internal walls. Unlisted types log the debug message and fall back to 2.
        Select Case sgWallType

            Case sapHeatLossType.solid_floor, sapHeatLossType.room_in_roof
                Return 1

            Case sapHeatLossType.ground_floor, sapHeatLossType.external_wall, sapHeatLossType.pitched_roof
                Return 2

            Case sapHeatLossType.party_wall, sapHeatLossType.party_solid_floor, sapHeatLossType.party_ceiling,
                    sapHeatLossType.party_floor, sapHeatLossType.flat_ceiling, sapHeatLossType.party_exposed_floor
                Return 4

            Case sapHeatLossType.internal_wall
                Return 5

            Case Else

                DBGVITAL("SOMETHING IS MISSING")
                Return 2

        End Select

    End Function

    ''' <summary>
    ''' Appends by growing the Items array by one. When Items is Nothing, Array.Resize creates a new
    ''' one-element array, so the first add needs no prior initialisation. Each add copies the whole
    ''' array, so n adds cost O(n²) copies.
    ''' </summary>
    Public Sub AddObjectToSAPOpenings(ByRef _so As JPASAPOpenings, ByRef _Object As Object)

        Dim iCurrentSize As Object() = _so.Items
        If iCurrentSize IsNot Nothing Then
            Array.Resize(iCurrentSize, iCurrentSize.Length + 1)
        Else
            Array.Resize(iCurrentSize, 1)
        End If
        iCurrentSize(UBound(iCurrentSize)) = _Object
        _so.Items = iCurrentSize

    End Sub

    ''' <summary>
    ''' Same grow-by-one append as for openings, applied to the opening types list.
    ''' </summary>
    Public Sub AddObjectToOpeningTypes(ByRef _ot As JPASAPOpeningTypes, ByRef _Object As Object)

        Dim iCurrentSize As Object() = _ot.Items
        If iCurrentSize IsNot Nothing Then
            Array.Resize(iCurrentSize, iCurrentSize.Length + 1)
        Else
            Array.Resize(iCurrentSize, 1)
        End If
        iCurrentSize(UBound(iCurrentSize)) = _Object
        _ot.Items = iCurrentSize

    End Sub

    ''' <summary>
    ''' Same grow-by-one append, used for every wall, room-in-roof, party floor, party wall and
    ''' internal wall entry.
    ''' </summary>
    Public Sub AddObjectToWallsGroup(ByRef _wg As JPASAPWallsGroup, ByRef _Object As Object)

        Dim iCurrentSize As Object() = _wg.Items
        If iCurrentSize IsNot Nothing Then
            Array.Resize(iCurrentSize, iCurrentSize.Length + 1)
        Else
            Array.Resize(iCurrentSize, 1)
        End If
        iCurrentSize(UBound(iCurrentSize)) = _Object
        _wg.Items = iCurrentSize

    End Sub

    ''' <summary>
    ''' Same grow-by-one append for roofs and ceilings, kept in HLElements order.
    ''' </summary>
    Public Sub AddObjectToRoofsGroup(ByRef _rg As JPASAPRoofsGroup, ByRef _Object As Object)

        Dim iCurrentSize As Object() = _rg.Items
        If iCurrentSize IsNot Nothing Then
            Array.Resize(iCurrentSize, iCurrentSize.Length + 1)
        Else
            Array.Resize(iCurrentSize, 1)
        End If
        iCurrentSize(UBound(iCurrentSize)) = _Object
        _rg.Items = iCurrentSize

    End Sub

    ''' <summary>
    ''' Same grow-by-one append for floor dimension entries.
    ''' </summary>
    Public Sub AddObjectToFloorDimensionsGroup(ByRef _fdg As JPASAPFloorDimensionsGroup, ByRef _Object As Object)

        Dim iCurrentSize As Object() = _fdg.Items
        If iCurrentSize IsNot Nothing Then
            Array.Resize(iCurrentSize, iCurrentSize.Length + 1)
        Else
            Array.Resize(iCurrentSize, 1)
        End If
        iCurrentSize(UBound(iCurrentSize)) = _Object
        _fdg.Items = iCurrentSize

    End Sub

    ''' <summary>
    ''' The order of calls to this method is the order of the building part's Items, and therefore
    ''' the order in which the groups are serialized.
    ''' </summary>
    Public Sub AddObjectToBuildingPart(ByRef _bp As JPASAPBuildingPart, ByRef _Object As Object)

        Dim iCurrentSize As Object() = _bp.Items
        If iCurrentSize IsNot Nothing Then
            Array.Resize(iCurrentSize, iCurrentSize.Length + 1)
        Else
            Array.Resize(iCurrentSize, 1)
        End If
        iCurrentSize(UBound(iCurrentSize)) = _Object
        _bp.Items = iCurrentSize

    End Sub

    ''' <summary>
    ''' Same grow-by-one append for thermal bridges. The group is attached to the building part only
    ''' if at least one bridge was added.
    ''' </summary>
    Public Sub AddObjectToThermalBridges(ByRef _tb As JPASAPThermalBridges, ByRef _Object As Object)

        Dim iCurrentSize As Object() = _tb.Items
        If iCurrentSize IsNot Nothing Then
            Array.Resize(iCurrentSize, iCurrentSize.Length + 1)
        Else
            Array.Resize(iCurrentSize, 1)
        End If
        iCurrentSize(UBound(iCurrentSize)) = _Object
        _tb.Items = iCurrentSize

    End Sub

#End Region 'Utilities

End Module

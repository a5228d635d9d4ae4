''' <summary>
''' Builds an object tree from the in-memory dwelling data in mySGData and serializes it to an XML
''' file called test.xml in the given directory. ExportDesignSAPXML creates the root and hands one
''' properties group to DoDesignSAPPropertyRecs, which walks the dwellings, skips cold areas and
''' gives each remaining dwelling a property record. Each record holds a property plus a surveys
''' group with one survey, which in turn holds one building parts group. That group has a single
''' building part whose nine element groups are filled by sorting the dwelling's heat-loss elements
''' by type. Most fields get fixed defaults; only names, living area, U-values and areas come from
''' the source data, and the AddObjectTo helpers share one grow-by-one append over each group's
''' Items array.
''' </summary>
Module modDesignSAPXML

    Public Sub ExportDesignSAPXML(directoryPath As String)


        Dim myDS As New DesignSAP()


        ' Product and Version are fixed literals, not read from any setting, and are written into
        ' the output as they stand.
        myDS.Product = "Sap 2012 Desktop"
        myDS.Version = "4.04r11"

        Dim myDSPG As New DesignSAPPropertiesGroup()

        DoDesignSAPPropertyRecs(myDSPG)

        ' ReDim with upper bound 0 gives a one-element array, so the root always carries exactly
        ' one entry, the properties group filled above.
        ReDim myDS.Items(0)

        myDS.Items(0) = myDSPG


        Dim myXMLSerializer As System.Xml.Serialization.XmlSerializer


        ' The serializer is built for the root type only, so every concrete type placed into an
        ' Object-typed Items array must be declared to the serializer, or Serialize throws
        ' InvalidOperationException.
        myXMLSerializer = New System.Xml.Serialization.XmlSerializer(GetType(DesignSAP))

        ' Writing the file requires a TextWriter.
        Dim writer As IO.TextWriter = New IO.StreamWriter(IO.Path.Combine(directoryPath, "test.xml"))

        ' The file name is fixed and StreamWriter(path) opens without appending, so each export
        ' replaces any earlier test.xml in that directory.
        myXMLSerializer.Serialize(writer, myDS)

        ' Close the file
        writer.Close()


    End Sub

    ''' <summary>
    ''' Visits dwelling indexes 0 to NumDwellings minus 1 and appends one property record for each
    ''' dwelling whose ColdArea is False, keeping source order; for example, with three dwellings
    ''' where index 1 is cold, the group ends with two records, for dwellings 0 and 2. If there are
    ''' no dwellings, or all are cold, nothing is appended.
    ''' </summary>
    Public Sub DoDesignSAPPropertyRecs(ByRef myDSPG As DesignSAPPropertiesGroup)

        Dim NumDwellingsAll As Integer = mySGData.NumDwellings()

        Dim i As Integer = 0

        Do While i < NumDwellingsAll

            Dim myDwel As clsSGDwelling = mySGData.Dwelling(i)

            If Not myDwel.ColdArea Then

                Dim myDSPR As New DesignSAPPropertyRec()
                ' Upper bound 1 gives two slots: the property goes in slot 0 and the surveys group
                ' in slot 1, and this array order is the order the serializer writes them.
                ReDim myDSPR.Items(1)
                Dim myDSP As New DesignSAPProperty()
                PropertyDetailsFromDwelling(myDSP, myDwel)
                Dim myDSSG As New DesignSAPSurveysGroup()
                ' Each property gets a single survey built from the same dwelling, which matches
                ' the SurveyCount of 1 set in PropertyDetailsFromDwelling.
                ReDim myDSSG.Items(0)
                Dim DS As New DesignSAPSurvey
                SurveyDetailsFromDwelling(DS, myDwel)
                myDSSG.Items(0) = DS

                myDSPR.Items(0) = myDSP
                myDSPR.Items(1) = myDSSG

                AddObjectToPropertiesGroup(myDSPG, myDSPR)

            End If
            i += 1
        Loop

    End Sub
    ''' <summary>
    ''' Fills a survey almost entirely with fixed defaults, with the same tenure and empty
    ''' transaction type for every dwelling. Only LivingArea is read from the dwelling directly; the
    ''' geometry arrives through BuildingPartsGroupFromDwelling.
    ''' </summary>
    Public Sub SurveyDetailsFromDwelling(ByRef Details As DesignSAPSurvey, myDwel As clsSGDwelling)

        Dim myTenure As New DesignSAPTenure()

        myTenure.Code = "ND"
        myTenure.Text = "Unknown"

        Dim myTransactionType As New DesignSAPTransactionType()

        myTransactionType.Code = ""
        myTransactionType.Text = ""

        With Details

            ' Assigning Nothing gives the property type's default value: null for a reference
            ' type, or zero or the type's default for a value type.
            .Status = Nothing
            .SurveyID = 0
            .SurveyorID = 0
            .Guid = ""
            ' Now is evaluated separately at each assignment, so LastModif, Created and
            ' AmendmentDate can differ slightly, and they change on every export.
            .LastModif = Now
            .IsPrimary = False
            .Surveyor = ""
            .UserReference = 0
            .DwellingOrientation = ""
            .CalculationType = ""
            .Tenure = myTenure
            .TransactionType = myTransactionType
            .SimpleComplianceScotland = False
            .Created = Now
            .AmendmentDate = Now
            .ReportIssueDate = Nothing
            .EpcLodgementDate = Nothing
            .LastMassUpdateChange = Nothing
            .Notes = ""
            .PropertyType1 = ""
            .PropertyType2 = ""
            .PositionOfFlat = ""
            .FlatWhichFloor = 0
            .FlatFloorsAbove = 0
            .NumberOfStoreys = 1
            .DateBuilt = 0
            .ShelteredSides = 0
            .SunlightShade = "AverageOrUnknown"
            .LivingArea = myDwel.LivingAreaArea
            .ThermalMass = ""
            .ThermalMassSimple = ""
            .ThermalMassValue = 0
            .ThermalBridgesCalculation = ""
            ' A fixed literal applied to every dwelling; nothing in the dwelling data feeds it.
            .ThermalBridgesYvalue = 0.056
            .ThermalBridgesDescription = ""
            .CalculateOverheating = False
            .WindowsInHotWeather = ""
            .CrossVentilation = False
            .NightVentilation = False
            .AirChangeRate = 0.0
            .ChimneysMHS = 0
            .ChimneysSHS = 0
            .ChimneysOther = 0
            .OpenFluesMHS = 0
            .OpenFluesSHS = 0
            .OpenFluesOther = 0
            .IntermittentFans = 0
            .PassiveVents = 0
            .FluelessGasFires = 0
            .LightFittings = 0
            .LELFittings = 0
            .ExternalLightsFitted = False
            .ExternalLELsFitted = False
            .ElectricityTariff = "Standard"
            .SolarPanelPresent = False
            .PressureTest = False
            .DesignedQ50 = 0.0
            .AsBuiltQ50 = 0.0
            .PropertyTested = False
            .SmokeControlArea = "Unknown"
            .ThermallySeparated = ""
            .DraughtProofing = 0.0
            .DraughtLobby = False
            .TerrainType = ""
            .Floor1AreaCalculated = False
            .PhotovoltaicUnitApportionedEnergy = 0.0
            .PhotovoltaicUnitType = "None"

            ' BuildingParts holds exactly one group, and all of the dwelling's elements end up
            ' inside it.
            ReDim .BuildingParts(0)

            Dim myDSBPG As New DesignSAPBuildingPartsGroup()

            BuildingPartsGroupFromDwelling(myDSBPG, myDwel)

            .BuildingParts(0) = myDSBPG


        End With

    End Sub
    ''' <summary>
    ''' Wraps one building part in a one-element group; the dwelling is never split into several
    ''' parts.
    ''' </summary>
    Public Sub BuildingPartsGroupFromDwelling(ByRef DSBPG As DesignSAPBuildingPartsGroup, myDwel As clsSGDwelling)

        ReDim DSBPG.Items(0)

        Dim myDSBP As New DesignSAPBuildingPart()

        BuildingPartFromDwelling(myDSBP, myDwel)

        DSBPG.Items(0) = myDSBP


    End Sub
    ''' <summary>
    ''' Creates all nine element groups up front, routes each heat-loss element into one of them by
    ''' its HLType, then stores all nine in Items whether filled or not. For example, two external
    ''' walls, one party wall and one exposed floor give DSEWG two records, DSPWG one and DSHFG one,
    ''' while the other six groups keep whatever Items their constructors set.
    ''' </summary>
    Public Sub BuildingPartFromDwelling(ByRef DSBP As DesignSAPBuildingPart, myDwel As clsSGDwelling)

        Dim j As Integer = 0

        Dim NumEls As Integer = myDwel.NumHLElements


        Dim DSEWG As New DesignSAPExternalWallsGroup
        Dim DSPWG As New DesignSAPPartyWallsGroup
        Dim DSIWG As New DesignSAPInternalWallsGroup
        Dim DSERG As New DesignSAPExternalRoofsGroup
        Dim DSPRG As New DesignSAPPartyRoofsGroup
        Dim DSICG As New DesignSAPInternalCeilingsGroup
        Dim DSHFG As New DesignSAPHeatlossFloorsGroup
        Dim DSPFG As New DesignSAPPartyFloorsGroup
        Dim DSIFG As New DesignSAPInternalFloorsGroup

        Do While j < NumEls

            Dim myHLE As clsSGHeatLossElement = myDwel.HLElements(j)

            Select Case myHLE.HLType

                ' Glazing, external doors and roof lights produce no record of their own here.
                Case eHeatLossElementType.glazing, eHeatLossElementType.openingExternalDoor, eHeatLossElementType.openingRoofLight
                    ' IGNORE THESE (may have IDs higher than those for HEs)

                Case eHeatLossElementType.heatlossWall
                    Dim myDSWR As New DesignSAPWallRec()
                    WallRecDetailsFromHeatLossElement(myDSWR, myHLE)
                    AddObjectToExternalWalls(DSEWG, myDSWR)
                Case eHeatLossElementType.heatlossParty
                    Dim myDSWR As New DesignSAPWallRec()
                    WallRecDetailsFromHeatLossElement(myDSWR, myHLE)
                    AddObjectToPartyWalls(DSPWG, myDSWR)
                Case eHeatLossElementType.heatlossinternalWall
                    Dim myDSWR As New DesignSAPWallRec()
                    WallRecDetailsFromHeatLossElement(myDSWR, myHLE)
                    AddObjectToInternalWalls(DSIWG, myDSWR)
                ' All three dwelling-roof variants are merged into the one external roofs group,
                ' and their variant is not recorded in the output.
                Case eHeatLossElementType.heatlossroofDwellingRoofLights, eHeatLossElementType.heatlossRoofDwelling15, eHeatLossElementType.heatlossRoofDwelling
                    Dim myDSRR As New DesignSAPRoofRec()
                    RoofRecDetailsFromHeatLossElement(myDSRR, myHLE)
                    AddObjectToExternalRoofs(DSERG, myDSRR)
                ' The four party-roof variants, including the flat one, all go into the party
                ' roofs group.
                Case eHeatLossElementType.heatlossRoofPartyRoofLights, eHeatLossElementType.heatlossRoofParty15, eHeatLossElementType.heatlossRoofParty, eHeatLossElementType.heatlossRoofPartyFlat
                    Dim myDSRR As New DesignSAPRoofRec()
                    RoofRecDetailsFromHeatLossElement(myDSRR, myHLE)
                    AddObjectToPartyRoofs(DSPRG, myDSRR)
                Case eHeatLossElementType.HeatlossInternalRoofceiling
                    Dim myDSRR As New DesignSAPRoofRec()
                    RoofRecDetailsFromHeatLossElement(myDSRR, myHLE)
                    AddObjectToInternalCeilings(DSICG, myDSRR)
                ' Alternative and exposed floors both become heat-loss floor records and cannot be
                ' told apart in the output.
                Case eHeatLossElementType.heatlossFloorAlternative, eHeatLossElementType.heatlossFloorExposed ' NOTE: Assuming that both of these count as Floors for SAP
                    Dim myDSFR As New DesignSAPFloorRec()
                    FloorRecDetailsFromHeatLossElement(myDSFR, myHLE)
                    AddObjectToHeatlossFloors(DSHFG, myDSFR)

                Case eHeatLossElementType.HeatlossPartyfloor
                    Dim myDSFR As New DesignSAPFloorRec()
                    FloorRecDetailsFromHeatLossElement(myDSFR, myHLE)
                    AddObjectToPartyFloors(DSPFG, myDSFR)

                Case eHeatLossElementType.HeatlossInternalFloor
                    Dim myDSFR As New DesignSAPFloorRec()
                    FloorRecDetailsFromHeatLossElement(myDSFR, myHLE)
                    AddObjectToInternalFloors(DSIFG, myDSFR)
                ' Any other type is reported through DBGVITAL and then skipped, so an element of
                ' an unhandled type never reaches the output.
                Case Else
                    DBGVITAL("SOMETHING IS MISSING")
            End Select

            j += 1
        Loop

        ' Upper bound 8 gives nine fixed slots, and the slot order here sets the order of the
        ' groups in the serialized building part.
        ReDim DSBP.Items(8)
        DSBP.Items(0) = DSEWG
        DSBP.Items(1) = DSPWG
        DSBP.Items(2) = DSIWG
        DSBP.Items(3) = DSERG
        DSBP.Items(4) = DSPRG
        DSBP.Items(5) = DSICG
        DSBP.Items(6) = DSHFG
        DSBP.Items(7) = DSPFG
        DSBP.Items(8) = DSIFG

    End Sub
    ''' <summary>
    ''' Copies the name, U-value, gross area and opening area, and leaves the remaining fields as
    ''' constants. NettArea is gross minus openings: 20.0 gross with 3.5 of openings gives 16.5. If
    ''' OpeningArea exceeds GrossArea, the negative difference is written unchanged.
    ''' </summary>
    Public Sub WallRecDetailsFromHeatLossElement(ByRef Details As DesignSAPWallRec, myHLE As clsSGHeatLossElement)


        With Details

            .Description = myHLE.Name
            .Type = 0
            .Construction = ""
            .Uvalue = myHLE.UValue
            .UValueCalculated = 0.0
            .UValueCalculationID = 0
            .ShelterFactor = 0
            .ShelterCode = Nothing
            .Kappa = 0
            .AreaCalculationType = ""
            .Area = myHLE.GrossArea
            .OpeningsArea = myHLE.OpeningArea
            .NettArea = myHLE.GrossArea - myHLE.OpeningArea

        End With

    End Sub
    ''' <summary>
    ''' Uses the same mapping and net-area subtraction as WallRecDetailsFromHeatLossElement, and
    ''' also places every roof on storey index 0.
    ''' </summary>
    Public Sub RoofRecDetailsFromHeatLossElement(ByRef Details As DesignSAPRoofRec, myHLE As clsSGHeatLossElement)

        With Details

            .Description = myHLE.Name
            .Type = 0
            .StoreyIndex = 0
            .Construction = ""
            .Uvalue = myHLE.UValue
            .UValueCalculated = 0.0
            .UValueCalculationID = 0
            .ShelterFactor = 0
            .ShelterCode = Nothing
            .Kappa = 0
            .AreaCalculationType = ""
            .Area = myHLE.GrossArea
            .OpeningsArea = myHLE.OpeningArea
            .NettArea = myHLE.GrossArea - myHLE.OpeningArea

        End With


    End Sub
    ''' <summary>
    ''' Floors carry no openings or net area; Area is the element's gross area, and every floor is
    ''' put on storey 0 and marked as not a sealed timber floor.
    ''' </summary>
    Public Sub FloorRecDetailsFromHeatLossElement(ByRef Details As DesignSAPFloorRec, myHLE As clsSGHeatLossElement)

        With Details


            .Description = myHLE.Name
            .Type = 0
            .StoreyIndex = 0
            .Construction = ""
            .Uvalue = myHLE.UValue
            .UValueCalculated = 0.0
            .UValueCalculationID = 0
            .ShelterFactor = 0
            .ShelterCode = Nothing
            .Kappa = 0
            .Area = myHLE.GrossArea
            .StoreyIndex = 0
            .TimberFloorSealed = False

        End With

    End Sub
    ''' <summary>
    ''' Only UserReference comes from the dwelling (its Name); the address and identifier fields are
    ''' blanks or zeros, and Created and LastModif take the current time.
    ''' </summary>
    Public Sub PropertyDetailsFromDwelling(ByRef Details As DesignSAPProperty, myDwel As clsSGDwelling)


        With Details

            .UserReference = myDwel.Name
            .TypeReference = ""
            .HouseName = ""
            .HouseNumber = 0
            .Street = ""
            .Locality = ""
            .Town = ""
            .County = ""
            .Postcode = ""
            .Multiplier = 1
            .Created = Now()
            .PropertyID = 0
            .BlockID = Nothing
            .Region = 0
            .RegsRegion = 0
            .ClientID = Nothing
            .LastModif = Now
            .Guid = ""
            .EpcLanguage = 0
            .CfSHVersion = Nothing
            .ProjectID = 0
            .Uprn = ""
            .AddressLine1 = ""
            .AddressLine2 = ""
            .AddressLine3 = ""
            .ContainsLodgedSurvey = False
            .SiteID = Nothing
            ' Kept at 1 because DoDesignSAPPropertyRecs attaches exactly one survey to each
            ' property.
            .SurveyCount = 1

        End With


    End Sub

    ''' <summary>
    ''' Appends by growing the array one slot with ReDim Preserve, which copies the existing entries
    ''' each time, so n appends make roughly n squared over two element copies. When Items is
    ''' Nothing, a one-element array is created instead.
    ''' </summary>
    Public Sub AddObjectToPropertiesGroup(ByRef _DSPG As DesignSAPPropertiesGroup, ByRef _Object As Object)

        If _DSPG.Items IsNot Nothing Then
            ReDim Preserve _DSPG.Items(UBound(_DSPG.Items) + 1)
        Else
            ReDim _DSPG.Items(0)
        End If

        ' After either branch, UBound is the index of the slot just added; for example, two
        ' existing items (UBound 1) grow to UBound 2, and the object goes in at index 2.
        _DSPG.Items(UBound(_DSPG.Items)) = _Object


    End Sub

    ''' <summary>
    ''' Uses the same grow-by-one append as AddObjectToPropertiesGroup; each of the nine
    ''' element-group helpers differs only in the group type it accepts.
    ''' </summary>
    Public Sub AddObjectToExternalWalls(ByRef _DSEWG As DesignSAPExternalWallsGroup, ByRef _Object As Object)

        If _DSEWG.Items IsNot Nothing Then
            ReDim Preserve _DSEWG.Items(UBound(_DSEWG.Items) + 1)
        Else
            ReDim _DSEWG.Items(0)
        End If

        _DSEWG.Items(UBound(_DSEWG.Items)) = _Object

    End Sub

    ''' <summary>
    ''' Receives only internal wall records from BuildingPartFromDwelling.
    ''' </summary>
    Public Sub AddObjectToInternalWalls(ByRef _DSIWG As DesignSAPInternalWallsGroup, ByRef _Object As Object)

        If _DSIWG.Items IsNot Nothing Then
            ReDim Preserve _DSIWG.Items(UBound(_DSIWG.Items) + 1)
        Else
            ReDim _DSIWG.Items(0)
        End If

        _DSIWG.Items(UBound(_DSIWG.Items)) = _Object

    End Sub

    ''' <summary>
    ''' Receives only party wall records.
    ''' </summary>
    Public Sub AddObjectToPartyWalls(ByRef _DSPWG As DesignSAPPartyWallsGroup, ByRef _Object As Object)

        If _DSPWG.Items IsNot Nothing Then
            ReDim Preserve _DSPWG.Items(UBound(_DSPWG.Items) + 1)
        Else
            ReDim _DSPWG.Items(0)
        End If

        _DSPWG.Items(UBound(_DSPWG.Items)) = _Object

    End Sub

    ''' <summary>
    ''' Receives the records from all three dwelling-roof variants.
    ''' </summary>
    Public Sub AddObjectToExternalRoofs(ByRef _DSERG As DesignSAPExternalRoofsGroup, ByRef _Object As Object)

        If _DSERG.Items IsNot Nothing Then
            ReDim Preserve _DSERG.Items(UBound(_DSERG.Items) + 1)
        Else
            ReDim _DSERG.Items(0)
        End If

        _DSERG.Items(UBound(_DSERG.Items)) = _Object

    End Sub

    ''' <summary>
    ''' Receives the records from all four party-roof variants.
    ''' </summary>
    Public Sub AddObjectToPartyRoofs(ByRef _DSPRG As DesignSAPPartyRoofsGroup, ByRef _Object As Object)

        If _DSPRG.Items IsNot Nothing Then
            ReDim Preserve _DSPRG.Items(UBound(_DSPRG.Items) + 1)
        Else
            ReDim _DSPRG.Items(0)
        End If

        _DSPRG.Items(UBound(_DSPRG.Items)) = _Object

    End Sub

    ''' <summary>
    ''' Receives records for internal roof-ceilings only.
    ''' </summary>
    Public Sub AddObjectToInternalCeilings(ByRef _DSICG As DesignSAPInternalCeilingsGroup, ByRef _Object As Object)

        If _DSICG.Items IsNot Nothing Then
            ReDim Preserve _DSICG.Items(UBound(_DSICG.Items) + 1)
        Else
            ReDim _DSICG.Items(0)
        End If

        _DSICG.Items(UBound(_DSICG.Items)) = _Object

    End Sub

    ''' <summary>
    ''' Receives both alternative and exposed floor records.
    ''' </summary>
    Public Sub AddObjectToHeatlossFloors(ByRef _DSHFG As DesignSAPHeatlossFloorsGroup, ByRef _Object As Object)

        If _DSHFG.Items IsNot Nothing Then
            ReDim Preserve _DSHFG.Items(UBound(_DSHFG.Items) + 1)
        Else
            ReDim _DSHFG.Items(0)
        End If

        _DSHFG.Items(UBound(_DSHFG.Items)) = _Object

    End Sub

    ''' <summary>
    ''' Receives party floor records only.
    ''' </summary>
    Public Sub AddObjectToPartyFloors(ByRef _DSPFG As DesignSAPPartyFloorsGroup, ByRef _Object As Object)

        If _DSPFG.Items IsNot Nothing Then
            ReDim Preserve _DSPFG.Items(UBound(_DSPFG.Items) + 1)
        Else
            ReDim _DSPFG.Items(0)
        End If

        _DSPFG.Items(UBound(_DSPFG.Items)) = _Object

    End Sub

    ''' <summary>
    ''' Receives internal floor records only; like the other helpers, it keeps insertion order, so
    ''' records appear in the order of the dwelling's HLElements.
    ''' </summary>
    Public Sub AddObjectToInternalFloors(ByRef _DSIFG As DesignSAPInternalFloorsGroup, ByRef _Object As Object)

        If _DSIFG.Items IsNot Nothing Then
            ReDim Preserve _DSIFG.Items(UBound(_DSIFG.Items) + 1)
        Else
            ReDim _DSIFG.Items(0)
        End If

        _DSIFG.Items(UBound(_DSIFG.Items)) = _Object

    End Sub

End Module

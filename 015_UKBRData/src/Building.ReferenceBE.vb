' Builds the reference version of a building model in place. It adds fourteen named, coloured
' reference building elements and moves existing zone surfaces onto them by source element type,
' surface type and inclination. It then adds glazing and frame child surfaces sized from a target
' glazing ratio. The passes run in a fixed order: source-typed surfaces first, then the remaining
' external surfaces (folding pane and frame surfaces back into their parents), then a
' whole-building wall and glazing area count, then child surface creation. Last, under a counter
' shared by callers, it opens the database at TCDPath read-only and copies matching reference
' constructions and their materials onto the new elements.
Imports TPDx
Imports EDSL.Controls

Partial Public Class Building

    ''' <summary>
    ''' Works only by changing tbdBuilding; mySourceSet supplies each element's type, looked up by
    ''' GUID, and the building use type. Later passes compare surfaces' elements with these local
    ''' reference elements by object identity (Is), so the same local variables must be used
    ''' throughout rather than lookups by name.
    ''' </summary>
    Private Sub ReferenceBE(ByVal tbdBuilding As TBD.Building, ByVal mySourceSet As SourceSet)

        ' Holds the construction most recently created in the library copy step; it stays Nothing
        ' until a library construction name matches.
        Dim viFoundConstruction As TBD.Construction = Nothing

        ' Each AddBuildingElement call adds a new element to the building, so calling this method
        ' twice adds two full sets of reference elements.
        Dim tbdBuildingElementReferenceGroundFloor As TBD.buildingElement = tbdBuilding.AddBuildingElement()
        Dim tbdBuildingElementReferenceFloor As TBD.buildingElement = tbdBuilding.AddBuildingElement()
        Dim tbdBuildingElementReferenceExtWall As TBD.buildingElement = tbdBuilding.AddBuildingElement()
        Dim tbdBuildingElementReferenceIntWall As TBD.buildingElement = tbdBuilding.AddBuildingElement()
        Dim tbdBuildingElementReferenceIntWindow As TBD.buildingElement = tbdBuilding.AddBuildingElement()
        Dim tbdBuildingElementReferenceIntFloor As TBD.buildingElement = tbdBuilding.AddBuildingElement()
        Dim tbdBuildingElementReferenceFrame As TBD.buildingElement = tbdBuilding.AddBuildingElement()
        Dim tbdBuildingElementReferenceRoof As TBD.buildingElement = tbdBuilding.AddBuildingElement()
        Dim tbdBuildingElementReferencePedDoor As TBD.buildingElement = tbdBuilding.AddBuildingElement()
        Dim tbdBuildingElementReferenceVehDoor As TBD.buildingElement = tbdBuilding.AddBuildingElement()
        Dim tbdBuildingElementReferenceDisplay As TBD.buildingElement = tbdBuilding.AddBuildingElement()
        Dim tbdBuildingElementReferenceGlazing1 As TBD.buildingElement = tbdBuilding.AddBuildingElement()
        Dim tbdBuildingElementReferenceGlazing2 As TBD.buildingElement = tbdBuilding.AddBuildingElement()
        Dim tbdBuildingElementReferenceGlazing3 As TBD.buildingElement = tbdBuilding.AddBuildingElement()

        ' The library step matches constructions by their own library names, not by these element
        ' names, so renaming an element here does not change which construction it receives.
        tbdBuildingElementReferenceGroundFloor.name = "Reference Ground Floor"
        tbdBuildingElementReferenceFloor.name = "Reference Floor"
        tbdBuildingElementReferenceExtWall.name = "Reference External Wall"
        tbdBuildingElementReferenceIntWall.name = "Reference Internal Wall"
        tbdBuildingElementReferenceIntWindow.name = "Reference Internal Window"
        tbdBuildingElementReferenceIntFloor.name = "Reference Internal Floor"
        tbdBuildingElementReferenceFrame.name = "Reference Frame"
        tbdBuildingElementReferenceRoof.name = "Reference Roof"
        tbdBuildingElementReferencePedDoor.name = "Reference Pedestrian Door"
        tbdBuildingElementReferenceVehDoor.name = "Reference Vehicle Access Door"
        tbdBuildingElementReferenceDisplay.name = "Reference Display Windows"
        tbdBuildingElementReferenceGlazing1.name = "Reference Glazing 1"
        tbdBuildingElementReferenceGlazing2.name = "Reference Glazing 2"
        tbdBuildingElementReferenceGlazing3.name = "Reference Glazing 3"

        ' Colours are RGB values; nothing in this method reads them back.
        tbdBuildingElementReferenceGroundFloor.colour = RGB(64, 128, 128)
        tbdBuildingElementReferenceFloor.colour = RGB(128, 255, 255)
        tbdBuildingElementReferenceExtWall.colour = RGB(255, 180, 0)
        tbdBuildingElementReferenceIntWall.colour = RGB(125, 125, 125)
        tbdBuildingElementReferenceIntWindow.colour = RGB(0, 0, 255)
        tbdBuildingElementReferenceIntFloor.colour = RGB(128, 255, 255) 'Turquoise;
        tbdBuildingElementReferenceFrame.colour = RGB(125, 125, 125) 'Dark grey;
        tbdBuildingElementReferenceRoof.colour = RGB(255, 128, 128) 'Red;
        tbdBuildingElementReferencePedDoor.colour = RGB(120, 120, 60)
        tbdBuildingElementReferenceVehDoor.colour = RGB(120, 120, 60)
        tbdBuildingElementReferenceDisplay.colour = RGB(0, 0, 255)
        tbdBuildingElementReferenceGlazing1.colour = RGB(0, 0, 255)
        tbdBuildingElementReferenceGlazing2.colour = RGB(0, 0, 255)
        tbdBuildingElementReferenceGlazing3.colour = RGB(0, 0, 255)

        Dim c As Integer
        Dim i As Integer
        Dim oSurface As TBD.zoneSurface
        Dim oBuildingElement As TBD.buildingElement
        c = 0
        ' First pass walks the building's elements by zero-based index until the first Nothing. An
        ' element with no entry for its GUID in mySourceSet is left alone, and the reference
        ' elements added above are in this list too.
        Do Until tbdBuilding.GetBuildingElement(c) Is Nothing
            oBuildingElement = tbdBuilding.GetBuildingElement(c)
            'set zone surfaces to relevant base construction
            If mySourceSet.BEByGUID(oBuildingElement.GUID) Is Nothing Then
                'external details, not needed for calcs
            Else
                ' Only the seven listed types are handled here; surfaces of other elements are
                ' left for the next pass, which touches only type 1 surfaces.
                Select Case mySourceSet.BEByGUID(oBuildingElement.GUID).BEType
                    Case BuildingElementType.PedestrianDoors
                        ' i advances only when a surface is skipped. After a reassignment it stays
                        ' put, because the loop relies on the moved surface leaving this element's
                        ' zoneSurfaces list so the next surface drops into slot i; if it did not
                        ' leave, the loop would not end. The same pattern repeats in every case
                        ' below.
                        i = 1 '!!! important loop start value (1)
                        Do Until oBuildingElement.zoneSurfaces(i) Is Nothing
                            oSurface = oBuildingElement.zoneSurfaces(i)
                            ' Only type 1 surfaces, the type the later pass treats as external,
                            ' become reference pedestrian doors; other surface types are stepped
                            ' over and keep this element.
                            If oSurface.type = 1 Then
                                oSurface.buildingElement = tbdBuildingElementReferencePedDoor
                            Else
                                i = i + 1
                            End If
                        Loop
                    Case BuildingElementType.VehicleAccessDoors
                        i = 1 '!!! important loop start value (1)
                        Do Until oBuildingElement.zoneSurfaces(i) Is Nothing
                            oSurface = oBuildingElement.zoneSurfaces(i)
                            ' Same rule as pedestrian doors: only type 1 surfaces move, onto the
                            ' reference vehicle access door.
                            If oSurface.type = 1 Then
                                oSurface.buildingElement = tbdBuildingElementReferenceVehDoor
                            Else
                                i = i + 1
                            End If
                        Loop
                    Case BuildingElementType.DisplayWindows
                        i = 1 '!!! important loop start value (1)
                        Do Until oBuildingElement.zoneSurfaces(i) Is Nothing
                            oSurface = oBuildingElement.zoneSurfaces(i)
                            ' Type 1 surfaces of display window elements go to the reference
                            ' display element, which the next two passes then leave alone and
                            ' count as existing glazing.
                            If oSurface.type = 1 Then
                                oSurface.buildingElement = tbdBuildingElementReferenceDisplay
                            Else
                                i = i + 1
                            End If
                        Loop
                    Case BuildingElementType.ExposedAndGroundFloors
                        i = 1 '!!! important loop start value (1)
                        Do Until oBuildingElement.zoneSurfaces(i) Is Nothing
                            oSurface = oBuildingElement.zoneSurfaces(i)
                            ' One source floor element can feed two reference elements: type 0
                            ' surfaces become the reference ground floor, type 1 the reference
                            ' floor, and any other type stays.
                            If oSurface.type = 0 Then
                                oSurface.buildingElement = tbdBuildingElementReferenceGroundFloor
                            ElseIf oSurface.type = 1 Then
                                oSurface.buildingElement = tbdBuildingElementReferenceFloor
                            Else
                                i = i + 1
                            End If
                        Loop
                    Case BuildingElementType.InternalFloors
                        i = 1 '!!! important loop start value (1)
                        Do Until oBuildingElement.zoneSurfaces(i) Is Nothing
                            oSurface = oBuildingElement.zoneSurfaces(i)
                            ' Types 2, 3 and 4 all map to the one reference internal floor; type 0
                            ' and 1 surfaces of this element are skipped here.
                            If oSurface.type = 2 Or _
                                oSurface.type = 3 Or _
                                oSurface.type = 4 Then
                                oSurface.buildingElement = tbdBuildingElementReferenceIntFloor
                            Else
                                i = i + 1
                            End If
                        Loop
                    Case BuildingElementType.InternalWalls
                        i = 1 '!!! important loop start value (1)
                        Do Until oBuildingElement.zoneSurfaces(i) Is Nothing
                            oSurface = oBuildingElement.zoneSurfaces(i)
                            ' Same type 2, 3 and 4 test as internal floors, sending those surfaces
                            ' to the reference internal wall.
                            If oSurface.type = 2 Or _
                                oSurface.type = 3 Or _
                                oSurface.type = 4 Then
                                oSurface.buildingElement = tbdBuildingElementReferenceIntWall 'essentially internal walls
                            Else
                                i = i + 1
                            End If
                        Loop
                    Case BuildingElementType.InternalWindows
                        i = 1 '!!! important loop start value (1)
                        Do Until oBuildingElement.zoneSurfaces(i) Is Nothing
                            oSurface = oBuildingElement.zoneSurfaces(i)
                            ' Same test again for internal windows; external (type 1) surfaces of
                            ' such elements are left for the next pass.
                            If oSurface.type = 2 Or _
                                oSurface.type = 3 Or _
                                oSurface.type = 4 Then
                                oSurface.buildingElement = tbdBuildingElementReferenceIntWindow
                            Else
                                i = i + 1
                            End If
                        Loop
                End Select
            End If
            c = c + 1
        Loop

        'then make all other surfaces reference elements unless they are not exposed
        Dim z As Integer
        Dim s As Integer
        Dim oZone As TBD.zone
        Dim sFrameTest As String
        z = 0
        ' Second pass reads every zone's surfaces by zero-based index until GetSurface returns
        ' Nothing. s is not advanced when a surface is deleted, or when a pane or frame surface
        ' with no parent is relabelled, so the same index is read again.
        Do Until tbdBuilding.GetZone(z) Is Nothing
            oZone = tbdBuilding.GetZone(z)
            s = 0
            oSurface = oZone.GetSurface(s)
            Do Until oSurface Is Nothing
                oBuildingElement = oSurface.buildingElement
                sFrameTest = oBuildingElement.name
                ' Picks out external (type 1) pane and frame surfaces by the suffix of their
                ' element's name, leaving surfaces already on the door or display references
                ' alone. Example: an element named "W1-pane" on a type 1 surface enters this
                ' branch; "W1-panel" does not match either suffix.
                If (Right(sFrameTest, 5) = "-pane" Or Right(sFrameTest, 6) = "-frame") And oSurface.type = 1 And Not oBuildingElement Is tbdBuildingElementReferencePedDoor And Not oBuildingElement Is tbdBuildingElementReferenceVehDoor And Not oBuildingElement Is tbdBuildingElementReferenceDisplay Then 'external windowframe
                    ' A pane or frame whose first room surface has a parent is folded back into
                    ' it, so the wall or roof it sat in is counted whole before reference glazing
                    ' is cut from it in the last pass.
                    If Not oSurface.GetRoomSurface(0).parentSurface Is Nothing Then
                        Dim oParentRoomSurface As TBD.RoomSurface = oSurface.GetRoomSurface(0).parentSurface
                        If Not oParentRoomSurface Is Nothing Then
                            'combine
                            Dim oParentZoneSurface As TBD.zoneSurface = oParentRoomSurface.zoneSurface
                            ' Area goes to the parent zone surface and internal area to the parent
                            ' room surface, keeping the two measures apart.
                            oParentZoneSurface.area = oParentZoneSurface.area + oSurface.area
                            oParentRoomSurface.area = oParentRoomSurface.area + oSurface.internalArea
                            oSurface = Nothing
                            ' Deleting shifts the following surface into index s, which is why s
                            ' is not incremented in this branch.
                            oZone.DeleteSurface(s)
                        Else
                            'don't populate this surface, should be populated by glazing product
                            s = s + 1
                        End If
                    ElseIf oSurface.inclination >= 70 Then
                        ' With no parent the surface is relabelled as wall or roof without
                        ' advancing s. On the re-read its element now has a reference name, so it
                        ' falls to the Else branch, receives the same element again and s moves
                        ' on.
                        oSurface.buildingElement = tbdBuildingElementReferenceExtWall
                    Else
                        oSurface.buildingElement = tbdBuildingElementReferenceRoof
                    End If
                Else
                    ' Any other external surface not on a door or display reference becomes wall
                    ' or roof by inclination: 90 or exactly 70 gives the external wall, 45 or 0
                    ' gives the roof. Surfaces of other types keep whatever element they already
                    ' have.
                    If oSurface.type = 1 And Not oBuildingElement Is tbdBuildingElementReferencePedDoor And Not oBuildingElement Is tbdBuildingElementReferenceVehDoor And Not oBuildingElement Is tbdBuildingElementReferenceDisplay Then
                        'external surface, which is not a door or other non-exposed type of external surface
                        If oSurface.inclination >= 70 Then
                            oSurface.buildingElement = tbdBuildingElementReferenceExtWall
                        Else
                            oSurface.buildingElement = tbdBuildingElementReferenceRoof
                        End If
                    End If
                    s = s + 1
                End If
                oSurface = oZone.GetSurface(s)
            Loop
            z = z + 1
        Loop

        Dim frameFraction As Single = 0.1 'share of a wall window taken by frame
        Dim glassFraction As Single = 0.9 'share of a wall window taken by glass
        Dim roofFrameFraction As Single = 0.3 'share of a roof light taken by frame
        Dim roofGlassFraction As Single = 0.7 'share of a roof light taken by glass
        Dim amountOfGlazing As Single 'glazing area / wall area
        ' Wall and glazing totals accumulate over all eligible zones, giving one ratio for the
        ' whole building rather than one per zone.
        Dim areaWall As Single = 0
        Dim areaGlaz As Single = 0
        Dim areaTotal As Single
        ' Stays 0 for any building use type not listed below; when there is any wall or door area,
        ' the subtraction then goes to 0 or less and no wall glazing is added.
        Dim GlazToWallRatio As Single = 0
        'reference is 30% in residential, 40% in other buildings, 15% in industrial and storage

        z = 0
        ' Third pass counts areas only in zones that pass ZoneOKToImport and have a System in
        ' TPDxSource; z advances in both branches.
        Do Until tbdBuilding.GetZone(z) Is Nothing
            oZone = tbdBuilding.GetZone(z)
            If Not ZoneOKToImport(oZone) Then
                z = z + 1
            Else
                If Not TPDxSource.ZoneByGUID(oZone.GUID).System Is Nothing Then
                    'calc area of exposed walls
                    'problem is, if area of this zone is greater than one space, assuming that all exposed wall can be used is wrong
                    s = 0
                    Do Until oZone.GetSurface(s) Is Nothing
                        oSurface = oZone.GetSurface(s)
                        oBuildingElement = oSurface.buildingElement
                        sFrameTest = oBuildingElement.name

                        ' Counts internal area of external surfaces now on the reference wall,
                        ' leaving out those at inclination 170 or more; the same limit gates wall
                        ' glazing in the last pass.
                        If oSurface.type = 1 And oBuildingElement Is tbdBuildingElementReferenceExtWall And oSurface.inclination < 170 Then
                            areaWall = areaWall + oSurface.internalArea
                        End If
                        ' Door and display surfaces count as glazing already present; they sit on
                        ' these reference elements only because the first pass put them there.
                        If oSurface.type = 1 And (oBuildingElement Is tbdBuildingElementReferencePedDoor Or oBuildingElement Is tbdBuildingElementReferenceVehDoor Or oBuildingElement Is tbdBuildingElementReferenceDisplay) Then
                            areaGlaz = areaGlaz + oSurface.internalArea
                        End If
                        s = s + 1
                    Loop
                End If
                z = z + 1
            End If
        Loop

        areaTotal = areaGlaz + areaWall

        Select Case mySourceSet.BuildingType
            Case BuildingUseType.Residential
                GlazToWallRatio = 30
            Case BuildingUseType.IndustrialAndStorage
                GlazToWallRatio = 15
            Case BuildingUseType.PlacesOfAssemblyOfficeShop
                GlazToWallRatio = 40
        End Select

        'doors and display windows count towards the reference glazing
        GlazToWallRatio = GlazToWallRatio - areaGlaz / areaTotal * 100
        ' The door and display share has been taken off the target in percent. Example: an
        ' office-type use with wall area 900 and door area 100 gives 40 − 100 / 1000 × 100 = 30,
        ' so amountOfGlazing is 0.3. If doors reach the target or leave under 0.01 percent, the
        ' ratio becomes 0 and walls get no glazing.
        If GlazToWallRatio < 0.01 Then
            GlazToWallRatio = 0
        End If
        amountOfGlazing = GlazToWallRatio / 100

        z = 0
        ' Fourth pass uses the same zone filter as the area count, so children are added only to
        ' surfaces whose areas were counted.
        Do Until tbdBuilding.GetZone(z) Is Nothing
            oZone = tbdBuilding.GetZone(z)
            If Not ZoneOKToImport(oZone) Then
                z = z + 1
            Else
                If Not TPDxSource.ZoneByGUID(oZone.GUID).System Is Nothing Then
                    s = 0
                    Do Until oZone.GetSurface(s) Is Nothing
                        oSurface = oZone.GetSurface(s)

                        ' Only external surfaces with internal area above 0.05 receive child
                        ' surfaces; smaller ones are passed over.
                        If oSurface.type = 1 And oSurface.internalArea > 0.05 Then
                            oBuildingElement = oSurface.buildingElement
                            Dim RoofGlass As Boolean = True
                            ' RoofGlass is always True, so comparing it with an expression is the
                            ' same as testing that expression: this branch runs for surfaces on
                            ' the reference roof, and the ElseIf for surfaces meeting all three of
                            ' its wall conditions.
                            If RoofGlass = (oBuildingElement Is tbdBuildingElementReferenceRoof) Then 'add glazing for roof lights
                                ' Roof lights take 20 percent of the roof: glass 0.7 × 0.2 = 14
                                ' percent and frame 0.3 × 0.2 = 6 percent. Example: internal area
                                ' 100 asks for a glass child of 14.
                                Dim oChildSurface As TBD.zoneSurface = oSurface.AddChildSurface(oSurface.internalArea * roofGlassFraction * 0.2)
                                Dim TotalParentRoomSurfaceArea As Single = oSurface.internalArea
                                i = 0
                                ' Each of the parent's room surfaces with positive area gives up
                                ' part of the child's internal area in proportion to its share of
                                ' the parent's internal area. Example: a room surface of 60 on a
                                ' parent of 100 loses 14 × 0.6 = 8.4. oChildRoomSurface is that
                                ' parent room surface itself, not a new one.
                                Do Until oSurface.GetRoomSurface(i) Is Nothing
                                    Dim oParentRoomSurface As TBD.RoomSurface = oSurface.GetRoomSurface(i)
                                    If oParentRoomSurface.area > 0 Then
                                        Dim oChildRoomSurface As TBD.RoomSurface = oParentRoomSurface
                                        oChildRoomSurface.area = oChildRoomSurface.area - oChildSurface.internalArea * (oParentRoomSurface.area / TotalParentRoomSurfaceArea)
                                    End If
                                    i = i + 1
                                Loop
                                ' Roof glass always uses Reference Glazing 3, whatever the
                                ' orientation; the element is set only after the room surfaces
                                ' have been reduced.
                                oChildSurface.buildingElement = tbdBuildingElementReferenceGlazing3
                                ' The parent's internal area is read again after the glass child
                                ' is added, and both the frame request and the proportional shares
                                ' use that fresh value.
                                oChildSurface = oSurface.AddChildSurface(oSurface.internalArea * roofFrameFraction * 0.2)
                                TotalParentRoomSurfaceArea = oSurface.internalArea
                                i = 0
                                Do Until oSurface.GetRoomSurface(i) Is Nothing
                                    Dim oParentRoomSurface As TBD.RoomSurface = oSurface.GetRoomSurface(i)
                                    If oParentRoomSurface.area > 0 Then
                                        Dim oChildRoomSurface As TBD.RoomSurface = oParentRoomSurface
                                        oChildRoomSurface.area = oChildRoomSurface.area - oChildSurface.internalArea * (oParentRoomSurface.area / TotalParentRoomSurfaceArea)
                                    End If
                                    i = i + 1
                                Loop
                                oChildSurface.buildingElement = tbdBuildingElementReferenceFrame
                            ElseIf RoofGlass = (oBuildingElement Is tbdBuildingElementReferenceExtWall And oSurface.inclination < 170 And Not amountOfGlazing = 0) Then
                                Dim oChildSurface As TBD.zoneSurface
                                Dim oChildElement As TBD.buildingElement = Nothing
                                ' Select Case takes the first matching case, so a boundary value
                                ' goes to the earlier one: 67.5 is NE and gets Glazing 1, 157.5 is
                                ' SE and gets Glazing 2, 337.5 hits the first case and gets
                                ' Glazing 1. Values below 0 or from 360 up also hit the first
                                ' case, so oChildElement is always set.
                                Select Case oSurface.orientation
                                    Case Is >= 337.5, Is < 22.5
                                        'N
                                        oChildElement = tbdBuildingElementReferenceGlazing1
                                    Case 22.5 To 67.5
                                        'NE
                                        oChildElement = tbdBuildingElementReferenceGlazing1
                                    Case 67.5 To 112.5
                                        'E
                                        oChildElement = tbdBuildingElementReferenceGlazing2
                                    Case 112.5 To 157.5
                                        'SE
                                        oChildElement = tbdBuildingElementReferenceGlazing2
                                    Case 157.5 To 202.5
                                        'S
                                        oChildElement = tbdBuildingElementReferenceGlazing1
                                    Case 202.5 To 247.5
                                        'SW
                                        oChildElement = tbdBuildingElementReferenceGlazing2
                                    Case 247.5 To 292.5
                                        'W
                                        oChildElement = tbdBuildingElementReferenceGlazing2
                                    Case 292.5 To 337.5
                                        'NW
                                        oChildElement = tbdBuildingElementReferenceGlazing1
                                End Select
                                ' Glass is glassFraction of the wanted glazing share of the wall.
                                ' Example: internal area 50 with amountOfGlazing 0.3 asks for 50 ×
                                ' 0.9 × 0.3 = 13.5 of glass; the frame then asks for 0.1 × 0.3 of
                                ' the area as read again.
                                oChildSurface = oSurface.AddChildSurface(oSurface.internalArea * glassFraction * amountOfGlazing)
                                Dim TotalParentRoomSurfaceArea As Single = oSurface.internalArea
                                i = 0
                                ' Same proportional reduction of the parent's room surfaces as for
                                ' roof lights, using the area read just before.
                                Do Until oSurface.GetRoomSurface(i) Is Nothing
                                    Dim oParentRoomSurface As TBD.RoomSurface = oSurface.GetRoomSurface(i)
                                    If oParentRoomSurface.area > 0 Then
                                        Dim oChildRoomSurface As TBD.RoomSurface = oParentRoomSurface
                                        oChildRoomSurface.area = oChildRoomSurface.area - oChildSurface.internalArea * (oParentRoomSurface.area / TotalParentRoomSurfaceArea)
                                    End If
                                    i = i + 1
                                Loop
                                oChildSurface.buildingElement = oChildElement

                                oChildSurface = oSurface.AddChildSurface(oSurface.internalArea * frameFraction * amountOfGlazing)
                                TotalParentRoomSurfaceArea = oSurface.internalArea
                                i = 0
                                Do Until oSurface.GetRoomSurface(i) Is Nothing
                                    Dim oParentRoomSurface As TBD.RoomSurface = oSurface.GetRoomSurface(i)
                                    If oParentRoomSurface.area > 0 Then
                                        Dim oChildRoomSurface As TBD.RoomSurface = oParentRoomSurface
                                        oChildRoomSurface.area = oChildRoomSurface.area - oChildSurface.internalArea * (oParentRoomSurface.area / TotalParentRoomSurfaceArea)
                                    End If
                                    i = i + 1
                                Loop
                                oChildSurface.buildingElement = tbdBuildingElementReferenceFrame
                            End If
                        End If
                        s = s + 1
                    Loop
                End If
                z = z + 1
            End If
        Loop

        ' Reading the database is taken in turns across callers: each entry raises TCDThreads
        ' under a lock on the project building, and a caller that is not alone waits on TCDAccess.
        ' Every exit path lowers the count under the same lock and releases TCDAccess once if
        ' callers remain, handing the turn to one waiter.
        Dim bWait As Boolean
        SyncLock Me.Project.Building
            Me.Project.Building.TCDThreads += 1
            bWait = Me.Project.Building.TCDThreads > 1
        End SyncLock
        If bWait Then
            ' The wait happens outside the lock, so a leaving caller can still take the lock to
            ' lower the count and release.
            Me.Project.Building.TCDAccess.WaitOne()
        End If

        Dim iTCD As TCD.Document
        iTCD = Nothing
        Try
        ' The document is created through Retry.RetryAction; an exception escaping it reaches the
        ' Catch below, which lowers the count.
        Retry.RetryAction(Sub()
                              iTCD = New TCD.Document
                          End Sub, 5, 100)
        ' If the file cannot be opened read-only the method ends with no message, and the
        ' reference elements built above keep no library constructions.
        If Not FileAccess.TryOpenFileReadOnly(TCDPath, False) Then
            iTCD.close()
            FileAccess.ClearCOMObject(iTCD)
            iTCD = Nothing
            ' Exit Sub inside the Try skips the Catch, so each early exit must close the document
            ' and lower the count itself, as here.
            SyncLock Me.Project.Building
                Me.Project.Building.TCDThreads -= 1
                If Me.Project.Building.TCDThreads > 0 Then
                    Me.Project.Building.TCDAccess.Release(1)
                End If
            End SyncLock
            Exit Sub
        Else
            ' Unlike the file check above, failure of the document's own read-only open is
            ' reported to the user.
            If Not iTCD.openReadOnly(TCDPath) Then
                iTCD.close()
                FileAccess.ClearCOMObject(iTCD)
                iTCD = Nothing
                SyncLock Me.Project.Building
                    Me.Project.Building.TCDThreads -= 1
                    If Me.Project.Building.TCDThreads > 0 Then
                        Me.Project.Building.TCDAccess.Release(1)
                    End If
                End SyncLock
                MsgBox("Unable to open selected tcd file.", , "Error")
                Exit Sub
            End If

            Dim folders As TCD.ConstructionFolder
            Dim constructions As TCD.Construction

            Dim tcdFolderRoot As TCD.ConstructionFolder
            tcdFolderRoot = iTCD.constructionRoot
            Dim i2 As Integer
            ' Library collections start at index 1, unlike the zero-based building lists above. i
            ' is reused as the folder index, and every folder named "Reference Constructions" is
            ' searched, not just the first.
            i = 1
            Do Until tcdFolderRoot.childFolders(i) Is Nothing
                folders = iTCD.constructionRoot.childFolders(i)
                If folders.name = "Reference Constructions" Then
                    i2 = 1
                    Do Until folders.constructions(i2) Is Nothing
                        constructions = folders.constructions(i2)
                        ' Each library construction is checked against all fourteen names; at most
                        ' one can match. A second library entry with the same name adds another
                        ' construction and reassigns the element, so the last one read wins.
                        Dim constructionFound As Boolean = False
                        If constructions.name = "Reference External Wall" Then
                            viFoundConstruction = tbdBuilding.AddConstruction(Nothing)
                            tbdBuildingElementReferenceExtWall.AssignConstruction(viFoundConstruction)
                            constructionFound = True
                        End If
                        If constructions.name = "Reference Ground Floor" Then
                            viFoundConstruction = tbdBuilding.AddConstruction(Nothing)
                            tbdBuildingElementReferenceGroundFloor.AssignConstruction(viFoundConstruction)
                            constructionFound = True
                        End If
                        If constructions.name = "Reference Floor" Then
                            viFoundConstruction = tbdBuilding.AddConstruction(Nothing)
                            tbdBuildingElementReferenceFloor.AssignConstruction(viFoundConstruction)
                            constructionFound = True
                        End If
                        If constructions.name = "Reference Frame" Then
                            viFoundConstruction = tbdBuilding.AddConstruction(Nothing)
                            tbdBuildingElementReferenceFrame.AssignConstruction(viFoundConstruction)
                            constructionFound = True
                        End If
                        If constructions.name = "Reference Glazing 1" Then
                            viFoundConstruction = tbdBuilding.AddConstruction(Nothing)
                            tbdBuildingElementReferenceGlazing1.AssignConstruction(viFoundConstruction)
                            constructionFound = True
                        End If
                        If constructions.name = "Reference Glazing 2" Then
                            viFoundConstruction = tbdBuilding.AddConstruction(Nothing)
                            tbdBuildingElementReferenceGlazing2.AssignConstruction(viFoundConstruction)
                            constructionFound = True
                        End If
                        If constructions.name = "Reference Glazing 3" Then
                            viFoundConstruction = tbdBuilding.AddConstruction(Nothing)
                            tbdBuildingElementReferenceGlazing3.AssignConstruction(viFoundConstruction)
                            constructionFound = True
                        End If
                        If constructions.name = "Reference Internal Floor" Then
                            viFoundConstruction = tbdBuilding.AddConstruction(Nothing)
                            tbdBuildingElementReferenceIntFloor.AssignConstruction(viFoundConstruction)
                            constructionFound = True
                        End If
                        If constructions.name = "Reference Internal Wall" Then
                            viFoundConstruction = tbdBuilding.AddConstruction(Nothing)
                            tbdBuildingElementReferenceIntWall.AssignConstruction(viFoundConstruction)
                            constructionFound = True
                        End If
                        If constructions.name = "Reference Internal Window" Then
                            viFoundConstruction = tbdBuilding.AddConstruction(Nothing)
                            tbdBuildingElementReferenceIntWindow.AssignConstruction(viFoundConstruction)
                            constructionFound = True
                        End If
                        If constructions.name = "Reference Pedestrian Door" Then
                            viFoundConstruction = tbdBuilding.AddConstruction(Nothing)
                            tbdBuildingElementReferencePedDoor.AssignConstruction(viFoundConstruction)
                            constructionFound = True
                        End If
                        If constructions.name = "Reference Roof" Then
                            viFoundConstruction = tbdBuilding.AddConstruction(Nothing)
                            tbdBuildingElementReferenceRoof.AssignConstruction(viFoundConstruction)
                            constructionFound = True
                        End If
                        If constructions.name = "Reference Vehicle Access Door" Then
                            viFoundConstruction = tbdBuilding.AddConstruction(Nothing)
                            tbdBuildingElementReferenceVehDoor.AssignConstruction(viFoundConstruction)
                            constructionFound = True
                        End If
                        ' The library name looked for is "Reference Display Window", while the
                        ' element is named "Reference Display Windows"; the copied construction
                        ' takes the library name.
                        If constructions.name = "Reference Display Window" Then
                            viFoundConstruction = tbdBuilding.AddConstruction(Nothing)
                            tbdBuildingElementReferenceDisplay.AssignConstruction(viFoundConstruction)
                            constructionFound = True
                        End If
                        If constructionFound Then
                            ' Name and description both take the library construction's name; its
                            ' description is not copied.
                            viFoundConstruction.name = constructions.name
                            viFoundConstruction.description = constructions.name

                            ' Construction-level values are copied one by one; the existing note
                            ' below says they may not hold for openings in surfaces.
                            viFoundConstruction.type = constructions.type
                            viFoundConstruction.conductance = constructions.conductance
                            viFoundConstruction.externalBlind = constructions.externalBlind
                            viFoundConstruction.externalEmissivity = constructions.externalEmissivity
                            viFoundConstruction.externalSolarAbsorptanceExtSurf = constructions.externalSolarAbsorptanceExtSurf
                            viFoundConstruction.externalSolarAbsorptanceIntSurf = constructions.externalSolarAbsorptanceIntSurf
                            viFoundConstruction.internalBlind = constructions.internalBlind
                            viFoundConstruction.internalEmissivity = constructions.internalEmissivity
                            viFoundConstruction.internalSolarAbsorptanceExtSurf = constructions.internalSolarAbsorptanceExtSurf
                            viFoundConstruction.internalSolarAbsorptanceIntSurf = constructions.internalSolarAbsorptanceIntSurf
                            viFoundConstruction.lightTransmittance = constructions.lightTransmittance
                            viFoundConstruction.solarTransmittance = constructions.solarTransmittance
                            viFoundConstruction.timeConstant = constructions.timeConstant
                            viFoundConstruction.additionalHeatTransfer = constructions.additionalHeatTransfer
                            viFoundConstruction.FFactor = constructions.FFactor
                            'these construction properties may be incorrect, depending on whether the tcd has a construction referencing method for openings in surfaces.
                            Dim i5 As Integer
                            ' Materials are appended in library order from index 1, and each layer
                            ' width is copied at the same index, so layer i5 of the copy lines up
                            ' with layer i5 of the source.
                            i5 = 1
                            Do Until constructions.materials(i5) Is Nothing
                                Dim im As TBD.material
                                im = viFoundConstruction.AddMaterial
                                Dim mFound As TCD.material
                                mFound = constructions.materials(i5)
                                im.name = mFound.name
                                im.description = mFound.description
                                im.type = mFound.type
                                im.width = mFound.width

                                im.conductivity = mFound.conductivity
                                im.convectionCoefficient = mFound.convectionCoefficient
                                im.density = mFound.density
                                im.externalEmissivity = mFound.externalEmissivity
                                im.externalLightReflectance = mFound.externalLightReflectance
                                im.externalSolarReflectance = mFound.externalSolarReflectance
                                im.internalEmissivity = mFound.internalEmissivity
                                im.internalLightReflectance = mFound.internalLightReflectance
                                im.internalSolarReflectance = mFound.internalSolarReflectance
                                im.isBlind = mFound.isBlind
                                im.lightTransmittance = mFound.lightTransmittance
                                im.solarTransmittance = mFound.solarTransmittance
                                im.specificHeat = mFound.specificHeat
                                im.vapourDiffusionFactor = mFound.vapourDiffusionFactor
                                viFoundConstruction.materialWidth(i5) = constructions.materialWidth(i5)
                                i5 = i5 + 1
                            Loop
                        End If
                        i2 = i2 + 1
                    Loop
                End If
                i = i + 1
            Loop

            ' Normal exit: close and clear the document, then lower the count and pass the turn to
            ' a waiter, just as the early exits do.
            iTCD.close()
            FileAccess.ClearCOMObject(iTCD)
            iTCD = Nothing
            SyncLock Me.Project.Building
                Me.Project.Building.TCDThreads -= 1
                If Me.Project.Building.TCDThreads > 0 Then
                    Me.Project.Building.TCDAccess.Release(1)
                End If
            End SyncLock
        End If
        Catch
            ' A step that throws still closes the database and lowers the count, so waiting
            ' callers are released.
            Try
                ' iTCD is Nothing when the failure came before the document was created.
                If iTCD IsNot Nothing Then
                    iTCD.close()
                    FileAccess.ClearCOMObject(iTCD)
                    iTCD = Nothing
                End If
            Finally
                ' Placed in Finally so the count drops and a waiter is released even if closing
                ' the document throws.
                SyncLock Me.Project.Building
                    Me.Project.Building.TCDThreads -= 1
                    If Me.Project.Building.TCDThreads > 0 Then
                        Me.Project.Building.TCDAccess.Release(1)
                    End If
                End SyncLock
            End Try
            ' Throw with no operand rethrows the original exception after cleanup.
            Throw
        End Try

    End Sub

End Class

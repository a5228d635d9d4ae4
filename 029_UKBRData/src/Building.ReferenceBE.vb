' Replaces the surface assignments of an imported TBD building with a fixed set of reference
' building elements, then gives those elements constructions copied from the TCD construction
' database. ReferenceBE first creates the reference elements. It moves surfaces onto them
' according to each source element's type, and turns the remaining exposed surfaces into walls or
' roofs by inclination, folding pane and frame surfaces back into their parents. Next it totals
' wall and door areas for each reference building type, derives a glazing proportion from them,
' and adds glazing and frame child surfaces to roofs and walls. Last, it opens the TCD file under
' a counter and wait handle shared on Project.Building, so that callers take turns reading it.
Partial Public Class Building
    Implements TPDx.IXmlSerialise


#Region "References"

    ''' <summary>
    ''' The steps must run in this order. Surfaces have to be on the reference elements before the
    ''' area totals are taken, because the totals and the child-surface pass recognise walls, roofs
    ''' and doors by object identity with the elements created here. tbdBuilding is changed in
    ''' place; mySourceSet is only read, to classify the original elements by GUID.
    ''' </summary>
    Private Sub ReferenceBE(tbdBuilding As TBD.Building, mySourceSet As SourceSet)
        Dim myTCDDoc As TCD.Document
        ' Set by whichever name case matches during the construction copy, and read only when
        ' bFound shows that a case matched on the same pass.
        Dim myTBDConstruction As TBD.Construction = Nothing

        ' All fifteen reference elements are appended to the building before any surface is moved,
        ' so the element loop below visits them as well. There they are acted on only if BEByGUID
        ' finds their GUID in mySourceSet.
        Dim myReferenceGroundFloor As TBD.buildingElement = tbdBuilding.AddBuildingElement
        Dim myReferenceFloor As TBD.buildingElement = tbdBuilding.AddBuildingElement
        Dim myReferenceExternalWall As TBD.buildingElement = tbdBuilding.AddBuildingElement
        Dim myReferenceInternalWall As TBD.buildingElement = tbdBuilding.AddBuildingElement
        Dim myReferenceInternalWindow As TBD.buildingElement = tbdBuilding.AddBuildingElement
        Dim myReferenceInternalFloor As TBD.buildingElement = tbdBuilding.AddBuildingElement
        Dim myReferenceFrame As TBD.buildingElement = tbdBuilding.AddBuildingElement
        Dim myReferenceRoof As TBD.buildingElement = tbdBuilding.AddBuildingElement
        Dim myReferencePedestrianDoor As TBD.buildingElement = tbdBuilding.AddBuildingElement
        Dim myReferenceVehicleAccessDoor As TBD.buildingElement = tbdBuilding.AddBuildingElement
        Dim myReferenceDisplayWindow As TBD.buildingElement = tbdBuilding.AddBuildingElement
        Dim myReferenceGlazing1 As TBD.buildingElement = tbdBuilding.AddBuildingElement
        Dim myReferenceGlazing2 As TBD.buildingElement = tbdBuilding.AddBuildingElement
        Dim myReferenceGlazing3Flat As TBD.buildingElement = tbdBuilding.AddBuildingElement
        Dim myReferenceGlazing3Pitched As TBD.buildingElement = tbdBuilding.AddBuildingElement


        ' None of these names ends in -pane or -frame, so surfaces moved onto them are never
        ' caught by the pane and frame test in the zone pass below.
        myReferenceGroundFloor.name = "Reference Ground Floor"
        myReferenceFloor.name = "Reference Floor"
        myReferenceExternalWall.name = "Reference External Wall"
        myReferenceInternalWall.name = "Reference Internal Wall"
        myReferenceInternalWindow.name = "Reference Internal Window"
        myReferenceInternalFloor.name = "Reference Internal Floor"
        myReferenceFrame.name = "Reference Frame"
        myReferenceRoof.name = "Reference Roof"
        myReferencePedestrianDoor.name = "Reference Pedestrian Door"
        myReferenceVehicleAccessDoor.name = "Reference Vehicle Access Door"
        myReferenceDisplayWindow.name = "Reference Display Window"
        myReferenceGlazing1.name = "Reference Glazing 1"
        myReferenceGlazing2.name = "Reference Glazing 2"

        myReferenceGlazing3Flat.name = "Reference Glazing 3 Flat"
        myReferenceGlazing3Pitched.name = "Reference Glazing 3 Pitched"

        myReferenceGroundFloor.colour = RGB(64, 128, 128)
        myReferenceFloor.colour = RGB(128, 255, 255)
        myReferenceExternalWall.colour = RGB(255, 180, 0)
        myReferenceInternalWall.colour = RGB(125, 125, 125)
        myReferenceInternalWindow.colour = RGB(0, 0, 255)
        myReferenceInternalFloor.colour = RGB(128, 255, 255)
        myReferenceFrame.colour = RGB(125, 125, 125)
        myReferenceRoof.colour = RGB(255, 128, 128)
        myReferencePedestrianDoor.colour = RGB(120, 120, 60)
        myReferenceVehicleAccessDoor.colour = RGB(120, 120, 60)
        myReferenceDisplayWindow.colour = RGB(0, 0, 255)
        myReferenceGlazing1.colour = RGB(0, 0, 255)
        myReferenceGlazing2.colour = RGB(0, 0, 255)

        myReferenceGlazing3Flat.colour = RGB(0, 0, 255)
        myReferenceGlazing3Pitched.colour = RGB(0, 0, 255)

        ' indexBE and indexSurface are reused later as indexes for zones, reference building
        ' types, TCD folders and TCD constructions, so each stage resets them before use.
        Dim indexBE As Integer = 0
        Dim myTBDBuildingElement As TBD.buildingElement
        Dim myTBDSurface As TBD.zoneSurface
        Dim indexSurface As Integer
        Dim indexItem As Integer

        ' Building elements are read by a zero-based index until GetBuildingElement returns
        ' Nothing. An element whose GUID is not found in mySourceSet keeps all of its surfaces.
        While tbdBuilding.GetBuildingElement(indexBE) IsNot Nothing
            myTBDBuildingElement = tbdBuilding.GetBuildingElement(indexBE)
            If mySourceSet.BEByGUID(myTBDBuildingElement.GUID) IsNot Nothing Then
                Select Case mySourceSet.BEByGUID(myTBDBuildingElement.GUID).BEType
                    Case BuildingElementType.PedestrianDoors

                        ' zoneSurfaces is read from index 1. The index advances only when a
                        ' surface stays put. After a reassignment the same index is read again,
                        ' which relies on the moved surface no longer being listed under this
                        ' element, so the next surface takes its slot. Only exposed surfaces move;
                        ' all others stay on the original element.
                        indexItem = 1
                        Do While myTBDBuildingElement.zoneSurfaces(indexItem) IsNot Nothing
                            myTBDSurface = myTBDBuildingElement.zoneSurfaces(indexItem)
                            If myTBDSurface.type = TBD.SurfaceType.tbdExposed Then
                                myTBDSurface.buildingElement = myReferencePedestrianDoor
                            Else
                                indexItem = indexItem + 1
                            End If
                        Loop

                    Case BuildingElementType.VehicleAccessDoors

                        ' Same pattern as pedestrian doors: exposed surfaces move to the vehicle
                        ' access door reference, and the index does not advance after a move.
                        indexItem = 1
                        Do While myTBDBuildingElement.zoneSurfaces(indexItem) IsNot Nothing
                            myTBDSurface = myTBDBuildingElement.zoneSurfaces(indexItem)
                            If myTBDSurface.type = TBD.SurfaceType.tbdExposed Then
                                myTBDSurface.buildingElement = myReferenceVehicleAccessDoor
                            Else
                                indexItem = indexItem + 1
                            End If
                        Loop

                    Case BuildingElementType.DisplayWindows

                        ' Same pattern again: exposed surfaces of display window elements move to
                        ' the display window reference.
                        indexItem = 1
                        Do While myTBDBuildingElement.zoneSurfaces(indexItem) IsNot Nothing
                            myTBDSurface = myTBDBuildingElement.zoneSurfaces(indexItem)
                            If myTBDSurface.type = TBD.SurfaceType.tbdExposed Then
                                myTBDSurface.buildingElement = myReferenceDisplayWindow
                            Else
                                indexItem = indexItem + 1
                            End If
                        Loop

                    Case BuildingElementType.ExposedAndGroundFloors

                        ' One source type has two targets here. Ground-contact surfaces go to the
                        ' reference ground floor and exposed ones go to the reference floor; any
                        ' other surface type is skipped by advancing the index.
                        indexItem = 1
                        Do While myTBDBuildingElement.zoneSurfaces(indexItem) IsNot Nothing
                            myTBDSurface = myTBDBuildingElement.zoneSurfaces(indexItem)
                            If myTBDSurface.type = TBD.SurfaceType.tbdGround Then
                                myTBDSurface.buildingElement = myReferenceGroundFloor
                            ElseIf myTBDSurface.type = TBD.SurfaceType.tbdExposed Then
                                myTBDSurface.buildingElement = myReferenceFloor

                            Else
                                indexItem = indexItem + 1
                            End If
                        Loop

                    Case BuildingElementType.InternalFloors

                        ' Link, null link and null surfaces move to the internal floor reference.
                        ' An exposed surface of an internal floor element stays on it and is
                        ' reclassified as wall or roof in the zone pass below.
                        indexItem = 1
                        Do While myTBDBuildingElement.zoneSurfaces(indexItem) IsNot Nothing
                            myTBDSurface = myTBDBuildingElement.zoneSurfaces(indexItem)
                            'REVISED 16/03/2021 to also reassign boundary surfaces to internal floors on import
                            If myTBDSurface.type = TBD.SurfaceType.tbdLink Or myTBDSurface.type = TBD.SurfaceType.tbdNullLink Or myTBDSurface.type = TBD.SurfaceType.tbdNull Then
                                myTBDSurface.buildingElement = myReferenceInternalFloor
                            Else
                                indexItem = indexItem + 1
                            End If
                        Loop

                    Case BuildingElementType.InternalWalls

                        ' As for internal floors, the three internal surface types move to the
                        ' internal wall reference and the index holds after each move.
                        indexItem = 1
                        Do While myTBDBuildingElement.zoneSurfaces(indexItem) IsNot Nothing
                            myTBDSurface = myTBDBuildingElement.zoneSurfaces(indexItem)
                            'REVISED 16/03/2021 to also reassign boundary surfaces to internal walls on import
                            If myTBDSurface.type = TBD.SurfaceType.tbdLink Or myTBDSurface.type = TBD.SurfaceType.tbdNullLink Or myTBDSurface.type = TBD.SurfaceType.tbdNull Then

                                myTBDSurface.buildingElement = myReferenceInternalWall

                            Else
                                indexItem = indexItem + 1
                            End If
                        Loop

                    Case BuildingElementType.InternalWindows
                        ' Same rule for internal window elements: link, null link and null
                        ' surfaces move to the internal window reference.
                        indexItem = 1
                        Do While myTBDBuildingElement.zoneSurfaces(indexItem) IsNot Nothing
                            myTBDSurface = myTBDBuildingElement.zoneSurfaces(indexItem)
                            'REVISED 16/03/2021 to also reassign boundary surfaces to internal windows on import
                            If myTBDSurface.type = TBD.SurfaceType.tbdLink Or myTBDSurface.type = TBD.SurfaceType.tbdNullLink Or myTBDSurface.type = TBD.SurfaceType.tbdNull Then

                                myTBDSurface.buildingElement = myReferenceInternalWindow

                            Else
                                indexItem = indexItem + 1
                            End If
                        Loop
                End Select
            End If
            ' Advances for every element, matched or not, so each one is visited exactly once.
            indexBE = indexBE + 1
        End While

        'INSERTED 26/09/2023 to separate out external walls at or above the threshold angle from horizontal from roofs
        Dim myTBDZone As TBD.zone
        ' Holds the name of the element a surface currently uses; the pane and frame test reads
        ' only its last five or six characters.
        Dim myBEName As String

        ' Second pass, over zones and again zero-based. Here indexSurface advances only when a
        ' surface is kept; after a deletion the same index is read again for the surface that
        ' follows.
        indexBE = 0

        Do While tbdBuilding.GetZone(indexBE) IsNot Nothing
            myTBDZone = tbdBuilding.GetZone(indexBE)

            indexSurface = 0
            ' The surface is fetched before the loop and again at its end, so the loop condition
            ' always sees whatever surface is now at indexSurface, including after a deletion.
            myTBDSurface = myTBDZone.GetSurface(indexSurface)
            Do While myTBDSurface IsNot Nothing
                ' Every surface is expected to have a building element here, since its name is
                ' read without a check.
                myTBDBuildingElement = myTBDSurface.buildingElement
                myBEName = myTBDBuildingElement.name
                ' A surface qualifies when its element name ends in -pane or -frame, it is
                ' exposed, and it is not already on a door, display window or reference floor.
                ' Such a surface is either folded into its parent or, if it has no parent,
                ' reclassified like any other exposed surface. Only room surface 0 is checked for
                ' a parent.
                If ((Right(myBEName, 5) = "-pane" Or Right(myBEName, 6) = "-frame") And myTBDSurface.type = TBD.SurfaceType.tbdExposed) And
                    Not myTBDBuildingElement Is myReferencePedestrianDoor And Not myTBDBuildingElement Is myReferenceVehicleAccessDoor And Not myTBDBuildingElement Is myReferenceDisplayWindow And Not myTBDBuildingElement Is myReferenceFloor Then

                    ' When a parent exists, the pane's area is added back to the parent zone
                    ' surface and its internal area to the parent room surface, and then the pane
                    ' is deleted. For example, a wall of area 10 holding a pane of 2 becomes a
                    ' wall of 12.
                    If myTBDSurface.GetRoomSurface(0).parentSurface IsNot Nothing Then
                        Dim myParentSurface As TBD.RoomSurface = myTBDSurface.GetRoomSurface(0).parentSurface

                        If myParentSurface IsNot Nothing Then
                            myParentSurface.zoneSurface.area += myTBDSurface.area
                            myParentSurface.area += myTBDSurface.internalArea

                            ' The surface reference is cleared before DeleteSurface, and
                            ' indexSurface is not advanced, so the next surface is read at this
                            ' same index.
                            myTBDSurface = Nothing
                            Dim bTest As Boolean = myTBDZone.DeleteSurface(indexSurface)
                        Else
                            indexSurface = indexSurface + 1
                        End If
                    ElseIf myTBDSurface.inclination >= 70 Then
                        myTBDSurface.buildingElement = myReferenceExternalWall
                    Else
                        myTBDSurface.buildingElement = myReferenceRoof
                    End If
                Else
                    ' Every other exposed surface that is not on a door, display window or
                    ' reference floor is reclassified with the same 70 threshold. This includes
                    ' exposed surfaces that the first pass left on their original elements.
                    If myTBDSurface.type = TBD.SurfaceType.tbdExposed And Not myTBDBuildingElement Is myReferencePedestrianDoor And Not myTBDBuildingElement Is myReferenceVehicleAccessDoor And
                        Not myTBDBuildingElement Is myReferenceDisplayWindow And Not myTBDBuildingElement Is myReferenceFloor Then
                        If myTBDSurface.inclination >= 70 Then
                            myTBDSurface.buildingElement = myReferenceExternalWall
                        Else
                            myTBDSurface.buildingElement = myReferenceRoof
                        End If
                    End If
                    ' Surfaces in this branch are never deleted, so the index always advances
                    ' here.
                    indexSurface = indexSurface + 1
                End If
                myTBDSurface = myTBDZone.GetSurface(indexSurface)
            Loop

            indexBE = indexBE + 1
        Loop

        'End of incorporated 26/09/2023 insert


        'INSERTED 09/08/2024 default percentages of glazing and frame to apply by reference building type
        Dim ExternalDoorGlazingT As Single = 0.1
        ' Split factors for the child surfaces added later. On walls, 0.9 of the glazed allowance
        ' becomes glazing and 0.1 becomes frame. On roofs, the 0.7 and 0.3 pair splits a fixed
        ' allowance of 0.2 of the roof's internal area.
        Dim ExternalDoorGlazing As Single = 0.9
        Dim InternalDoorGlazingT As Single = 0.3
        Dim InternalDoorGlazing As Single = 0.7
        ' Arrays indexed by reference building type, with indexes 0 to 3. A zone's RefBuildType
        ' value is used directly as the index, so every type a zone can receive,
        ' RefBuildType.Other included, must fall in that range.
        Dim WallArea() As Single = New Single(3) {}
        Dim DoorArea() As Single = New Single(3) {}
        Dim DefaultProportionExcludedFromExternalGlazing() As Single = New Single(3) {}
        Dim TotalArea() As Single = New Single(3) {}
        Dim DefaultPercentageOfAreaExcludedFromExternalGlazing() As Single = New Single(3) {}

        ' Zeroes each slot; indexBE serves here as the building type index.
        For indexBE = 0 To 3
            WallArea(indexBE) = 0
            DoorArea(indexBE) = 0
            DefaultProportionExcludedFromExternalGlazing(indexBE) = 0
            TotalArea(indexBE) = 0
            DefaultPercentageOfAreaExcludedFromExternalGlazing(indexBE) = 0
        Next

        indexBE = 0
        ' Third pass. For each reference building type, it totals the internal area of exposed
        ' reference external walls and of exposed door and display window surfaces. Only zones
        ' that pass ZoneOKToImport and whose TPDx zone has a System contribute.
        Do While tbdBuilding.GetZone(indexBE) IsNot Nothing
            myTBDZone = tbdBuilding.GetZone(indexBE)

            If ZoneOKToImport(myTBDZone) Then

                Dim myTPDxZone As TPDx.Zone = TPDxSource.ZoneByGUID(myTBDZone.GUID)
                Dim myZone As Zone = GetZoneByGUID(myTBDZone.GUID)
                ' A zone with no matching Zone, or with ActivityID 0, keeps RefBuildType.Other;
                ' otherwise the type comes from the activity lookup.
                Dim myRefBuildType As RefBuildType = RefBuildType.Other

                If Not myZone Is Nothing Then
                    If myZone.ActivityID <> 0 Then
                        myRefBuildType = Project.ActivityLookupv5_2(myZone.ActivityID).refBuildingType
                    End If
                End If

                If Not myTPDxZone.System Is Nothing Then
                    indexSurface = 0
                    Do While myTBDZone.GetSurface(indexSurface) IsNot Nothing
                        myTBDSurface = myTBDZone.GetSurface(indexSurface)
                        myTBDBuildingElement = myTBDSurface.buildingElement
                        myBEName = myTBDBuildingElement.name

                        ' Walls at an inclination of 170 or more are left out of the wall total,
                        ' which matches the limit applied when glazing is added to walls.
                        If myTBDSurface.type = TBD.SurfaceType.tbdExposed And
                                                myTBDBuildingElement Is myReferenceExternalWall And myTBDSurface.inclination < 170 Then

                            WallArea(myRefBuildType) += myTBDSurface.internalArea
                        End If

                        ' Doors and display windows count toward the door total, which later
                        ' reduces how much of the walls is glazed.
                        If myTBDSurface.type = TBD.SurfaceType.tbdExposed And
                                                (myTBDBuildingElement Is myReferencePedestrianDoor Or
                                                    myTBDBuildingElement Is myReferenceVehicleAccessDoor Or
                                                    myTBDBuildingElement Is myReferenceDisplayWindow) Then
                            DoorArea(myRefBuildType) += myTBDSurface.internalArea
                        End If

                        indexSurface = indexSurface + 1
                    Loop
                End If
            End If
            indexBE = indexBE + 1
        Loop

        For indexBE = 0 To 3
            ' Example: type 0 with a door area of 20 and a wall area of 180 gives a total of 200.
            TotalArea(indexBE) = DoorArea(indexBE) + WallArea(indexBE)
            ' A type with no wall or door area keeps a proportion of 0. This also avoids dividing
            ' by zero below.
            If TotalArea(indexBE) = 0 Then
                DefaultProportionExcludedFromExternalGlazing(indexBE) = 0
            Else
                ' The target percentages are 30, 40, 15 and 0 for types 0 to 3.
                Select Case indexBE
                    Case 0
                        DefaultPercentageOfAreaExcludedFromExternalGlazing(indexBE) = 30
                    Case 1
                        DefaultPercentageOfAreaExcludedFromExternalGlazing(indexBE) = 40
                    Case 2
                        DefaultPercentageOfAreaExcludedFromExternalGlazing(indexBE) = 15
                    Case 3
                        DefaultPercentageOfAreaExcludedFromExternalGlazing(indexBE) = 0
                End Select
                ' The target is reduced by the share of the total already taken by doors. In the
                ' example above, 30 - 20/200*100 = 20 percent.
                DefaultPercentageOfAreaExcludedFromExternalGlazing(indexBE) = DefaultPercentageOfAreaExcludedFromExternalGlazing(indexBE) -
                                                                        DoorArea(indexBE) / TotalArea(indexBE) * 100

                ' Results below 0.01 percent, including negative values when doors already exceed
                ' the target, are clamped to 0. Type 3 therefore always ends at 0.
                If DefaultPercentageOfAreaExcludedFromExternalGlazing(indexBE) < 0.01 Then
                    DefaultPercentageOfAreaExcludedFromExternalGlazing(indexBE) = 0
                End If
                ' Converts the percentage to a fraction, so 20 percent becomes 0.2. A zero
                ' proportion means no glazing is added to that type's walls.
                DefaultProportionExcludedFromExternalGlazing(indexBE) = DefaultPercentageOfAreaExcludedFromExternalGlazing(indexBE) / 100
            End If
        Next

        Dim myTBDChildSurface As TBD.zoneSurface

        ' Fourth pass, over the same zones with the same filters. It adds glazing and frame child
        ' surfaces to exposed surfaces whose internal area is greater than 0.05.
        indexBE = 0
        Do While tbdBuilding.GetZone(indexBE) IsNot Nothing
            myTBDZone = tbdBuilding.GetZone(indexBE)

            If ZoneOKToImport(myTBDZone) Then

                Dim myTPDxZone As TPDx.Zone = TPDxSource.ZoneByGUID(myTBDZone.GUID)
                Dim myZone As Zone = GetZoneByGUID(myTBDZone.GUID)
                Dim myRefBuildType As RefBuildType = RefBuildType.Other

                If Not myZone Is Nothing Then
                    If myZone.ActivityID <> 0 Then
                        myRefBuildType = Project.ActivityLookupv5_2(myZone.ActivityID).refBuildingType
                    End If
                End If

                If Not myTPDxZone.System Is Nothing Then
                    indexSurface = 0
                    Do While myTBDZone.GetSurface(indexSurface) IsNot Nothing
                        myTBDSurface = myTBDZone.GetSurface(indexSurface)
                        If myTBDSurface.type = TBD.SurfaceType.tbdExposed And myTBDSurface.internalArea > 0.05 Then

                            myTBDBuildingElement = myTBDSurface.buildingElement

                            Dim myArea As Single
                            Dim myIndex As Integer
                            Dim myRoomSurface As TBD.RoomSurface

                            ' Select Case True takes the first case that holds. Every reference
                            ' roof gets glazing. A reference external wall gets it only when its
                            ' inclination is below 170 and its building type's proportion is
                            ' non-zero. All other surfaces get nothing.
                            Select Case True
                                ' Roof glazing is 0.7 * 0.2 = 0.14 of the roof's internal area, so
                                ' a roof of 100 gets a glazing child of 14.
                                Case myTBDBuildingElement Is myReferenceRoof
                                    'Add percentage of zone surface to space roof surface
                                    myTBDChildSurface = myTBDSurface.AddChildSurface(myTBDSurface.internalArea * InternalDoorGlazing * 0.2)
                                    ' Each room surface of the parent loses the child's internal
                                    ' area in proportion to its share of the parent's internal
                                    ' area; room surfaces with no area are skipped. Example: a
                                    ' room surface of 60 on a parent of 100 loses 14 * 0.6 = 8.4.
                                    myArea = myTBDSurface.internalArea
                                    myIndex = 0
                                    Do While myTBDSurface.GetRoomSurface(myIndex) IsNot Nothing
                                        myRoomSurface = myTBDSurface.GetRoomSurface(myIndex)
                                        If myRoomSurface.area > 0 Then
                                            myRoomSurface.area -= myTBDChildSurface.internalArea * (myRoomSurface.area / myArea)
                                        End If
                                        myIndex += 1
                                    Loop
                                    ' Only an inclination of exactly zero selects flat glazing;
                                    ' any other value selects pitched.
                                    If myTBDChildSurface.inclination = 0 Then
                                        myTBDChildSurface.buildingElement = myReferenceGlazing3Flat
                                    Else
                                        myTBDChildSurface.buildingElement = myReferenceGlazing3Pitched
                                    End If

                                    ' The frame child is 0.3 * 0.2 = 0.06 of the roof's internal
                                    ' area as read at this point. It is taken off the room
                                    ' surfaces in the same way as the glazing.
                                    myTBDChildSurface = myTBDSurface.AddChildSurface(myTBDSurface.internalArea * InternalDoorGlazingT * 0.2)
                                    myArea = myTBDSurface.internalArea
                                    myIndex = 0
                                    Do While myTBDSurface.GetRoomSurface(myIndex) IsNot Nothing
                                        myRoomSurface = myTBDSurface.GetRoomSurface(myIndex)
                                        If myRoomSurface.area > 0 Then
                                            myRoomSurface.area -= myTBDChildSurface.internalArea * (myRoomSurface.area / myArea)
                                        End If
                                        myIndex += 1
                                    Loop

                                    myTBDChildSurface.buildingElement = myReferenceFrame


                                ' The proportion is looked up with the zone's own building type,
                                ' so walls in zones of type 3, or of any type whose proportion was
                                ' clamped to 0, fall through and get nothing.
                                Case myTBDBuildingElement Is myReferenceExternalWall And myTBDSurface.inclination < 170 And Not DefaultProportionExcludedFromExternalGlazing(myRefBuildType) = 0

                                    Dim myReferenceGlazinga As TBD.buildingElement = Nothing

                                    ' Orientation chooses between two glazing elements. Select
                                    ' Case uses the first case that matches, so a boundary value
                                    ' such as 67.5 falls in the 22.5 to 67.5 case and gets Glazing
                                    ' 1. For example, 90 gives Glazing 2 and 180 gives Glazing 1.
                                    Select Case myTBDSurface.orientation
                                        Case Is >= 337.5, Is < 22.5
                                            myReferenceGlazinga = myReferenceGlazing1

                                        Case 22.5 To 67.5
                                            myReferenceGlazinga = myReferenceGlazing1

                                        Case 67.5 To 112.5
                                            myReferenceGlazinga = myReferenceGlazing2

                                        Case 112.5 To 157.5
                                            myReferenceGlazinga = myReferenceGlazing2

                                        Case 157.5 To 202.5
                                            myReferenceGlazinga = myReferenceGlazing1

                                        Case 202.5 To 247.5
                                            myReferenceGlazinga = myReferenceGlazing2

                                        Case 247.5 To 292.5
                                            myReferenceGlazinga = myReferenceGlazing2

                                        Case 292.5 To 337.5
                                            myReferenceGlazinga = myReferenceGlazing1
                                    End Select

                                    ' Wall glazing is 0.9 of the wall's internal area times the
                                    ' type's proportion. With a proportion of 0.2, a wall of 50
                                    ' gets 9 of glazing. Room surfaces are reduced as they are for
                                    ' roofs.
                                    myTBDChildSurface = myTBDSurface.AddChildSurface(myTBDSurface.internalArea * ExternalDoorGlazing * DefaultProportionExcludedFromExternalGlazing(myRefBuildType))
                                    myArea = myTBDSurface.internalArea
                                    myIndex = 0
                                    Do While myTBDSurface.GetRoomSurface(myIndex) IsNot Nothing
                                        myRoomSurface = myTBDSurface.GetRoomSurface(myIndex)
                                        If myRoomSurface.area > 0 Then
                                            myRoomSurface.area -= myTBDChildSurface.internalArea * (myRoomSurface.area / myArea)
                                        End If
                                        myIndex += 1
                                    Loop
                                    myTBDChildSurface.buildingElement = myReferenceGlazinga

                                    ' The frame is 0.1 times the proportion, applied to the wall's
                                    ' internal area as read after the glazing was added.
                                    myTBDChildSurface = myTBDSurface.AddChildSurface(myTBDSurface.internalArea * ExternalDoorGlazingT * DefaultProportionExcludedFromExternalGlazing(myRefBuildType))
                                    myArea = myTBDSurface.internalArea
                                    myIndex = 0
                                    Do While myTBDSurface.GetRoomSurface(myIndex) IsNot Nothing
                                        myRoomSurface = myTBDSurface.GetRoomSurface(myIndex)
                                        If myRoomSurface.area > 0 Then
                                            myRoomSurface.area -= myTBDChildSurface.internalArea * (myRoomSurface.area / myArea)
                                        End If
                                        myIndex += 1
                                    Loop
                                    myTBDChildSurface.buildingElement = myReferenceFrame

                            End Select
                        End If
                        indexSurface = indexSurface + 1
                    Loop
                End If
            End If
            indexBE = indexBE + 1
        Loop

        'Load the reference constructions from the construction database
        Dim myTCDRoot As TCD.ConstructionFolder
        ' These variables are used only in the TCD copy below, which runs after all surfaces have
        ' been placed.
        Dim myTCDFolder As TCD.ConstructionFolder
        Dim myTCDConstruction As TCD.Construction
        Dim myTCDMaterial As TCD.material
        Dim bFound As Boolean

        Dim bWait As Boolean
        ' Lets one caller at a time read the TCD file. TCDThreads counts callers that have
        ' entered, under a lock on Project.Building. The first caller goes straight in, and each
        ' later caller waits on TCDAccess until a leaving caller releases it.
        SyncLock Project.Building
            Project.Building.TCDThreads += 1
            bWait = Project.Building.TCDThreads > 1
        End SyncLock
        If bWait Then
            Project.Building.TCDAccess.WaitOne()
        End If

        Try
        myTCDDoc = Nothing
        ' Creating the TCD document goes through RetryAction rather than being attempted once.
        EDSL.Controls.Retry.RetryAction(Sub() myTCDDoc = New TCD.Document(), 5, 100)

        ' If the file cannot be opened read-only, the method closes the document, gives back its
        ' place in the counter and returns without a message. Exit Sub skips the release after End
        ' Try, so each early exit must release the counter itself.
        If Not EDSL.Controls.FileAccess.TryOpenFileReadOnly(TCDPath, UKBRData.Project.AutomatedTest) Then
            myTCDDoc.close()
            EDSL.Controls.FileAccess.ClearCOMObject(myTCDDoc)
            myTCDDoc = Nothing
            SyncLock Project.Building
            Project.Building.TCDThreads -= 1
            If Project.Building.TCDThreads > 0 Then
                Project.Building.TCDAccess.Release(1)
            End If
            End SyncLock
            Exit Sub
        End If

        ' Same clean-up as the branch above, except that this failure shows a message box before
        ' returning.
        If Not myTCDDoc.openReadOnly(TCDPath) Then
            myTCDDoc.close()
            EDSL.Controls.FileAccess.ClearCOMObject(myTCDDoc)
            myTCDDoc = Nothing
            SyncLock Project.Building
            Project.Building.TCDThreads -= 1
            If Project.Building.TCDThreads > 0 Then
                Project.Building.TCDAccess.Release(1)
            End If
            End SyncLock
            MsgBox("Unable to open selected tcd file.", MsgBoxStyle.OkOnly, "Error")
            Exit Sub
        End If

        ' Construction folders and constructions are read from index 1, unlike the zero-based TBD
        ' lists above. Only direct child folders of the root named exactly Reference Constructions
        ' are searched.
        myTCDRoot = myTCDDoc.constructionRoot
        indexBE = 1
        Do While myTCDRoot.childFolders(indexBE) IsNot Nothing
            myTCDFolder = myTCDDoc.constructionRoot.childFolders(indexBE)
            If myTCDFolder.name = "Reference Constructions" Then
                indexSurface = 1
                Do While myTCDFolder.constructions(indexSurface) IsNot Nothing
                    myTCDConstruction = myTCDFolder.constructions(indexSurface)
                    bFound = False
                    ' Constructions are matched to reference elements by exact name. Each match
                    ' adds a new TBD construction and assigns it to that element. A duplicate name
                    ' in the folder adds and assigns another construction, and names that match no
                    ' case are skipped.
                    Select Case myTCDConstruction.name
                        Case "Reference External Wall"
                            myTBDConstruction = tbdBuilding.AddConstruction(Nothing)
                            myReferenceExternalWall.AssignConstruction(myTBDConstruction)
                            bFound = True
                        Case "Reference Ground Floor"
                            myTBDConstruction = tbdBuilding.AddConstruction(Nothing)
                            myReferenceGroundFloor.AssignConstruction(myTBDConstruction)
                            bFound = True
                        Case "Reference Floor"
                            myTBDConstruction = tbdBuilding.AddConstruction(Nothing)
                            myReferenceFloor.AssignConstruction(myTBDConstruction)
                            bFound = True
                        Case "Reference Frame"
                            myTBDConstruction = tbdBuilding.AddConstruction(Nothing)
                            myReferenceFrame.AssignConstruction(myTBDConstruction)
                            bFound = True
                        Case "Reference Glazing 1"
                            myTBDConstruction = tbdBuilding.AddConstruction(Nothing)
                            myReferenceGlazing1.AssignConstruction(myTBDConstruction)
                            bFound = True
                        Case "Reference Glazing 2"
                            myTBDConstruction = tbdBuilding.AddConstruction(Nothing)
                            myReferenceGlazing2.AssignConstruction(myTBDConstruction)
                            bFound = True
                        Case "Reference Glazing 3 Flat"
                            myTBDConstruction = tbdBuilding.AddConstruction(Nothing)
                            myReferenceGlazing3Flat.AssignConstruction(myTBDConstruction)
                            bFound = True
                        Case "Reference Glazing 3 Pitched"
                            myTBDConstruction = tbdBuilding.AddConstruction(Nothing)
                            myReferenceGlazing3Pitched.AssignConstruction(myTBDConstruction)
                            bFound = True
                        Case "Reference Internal Floor"
                            myTBDConstruction = tbdBuilding.AddConstruction(Nothing)
                            myReferenceInternalFloor.AssignConstruction(myTBDConstruction)
                            bFound = True
                        Case "Reference Internal Wall"
                            myTBDConstruction = tbdBuilding.AddConstruction(Nothing)
                            myReferenceInternalWall.AssignConstruction(myTBDConstruction)
                            bFound = True
                        Case "Reference Internal Window"
                            myTBDConstruction = tbdBuilding.AddConstruction(Nothing)
                            myReferenceInternalWindow.AssignConstruction(myTBDConstruction)
                            bFound = True
                        Case "Reference Pedestrian Door"
                            myTBDConstruction = tbdBuilding.AddConstruction(Nothing)
                            myReferencePedestrianDoor.AssignConstruction(myTBDConstruction)
                            bFound = True
                        Case "Reference Roof"
                            myTBDConstruction = tbdBuilding.AddConstruction(Nothing)
                            myReferenceRoof.AssignConstruction(myTBDConstruction)
                            bFound = True
                        Case "Reference Vehicle Access Door"
                            myTBDConstruction = tbdBuilding.AddConstruction(Nothing)
                            myReferenceVehicleAccessDoor.AssignConstruction(myTBDConstruction)
                            bFound = True
                        Case "Reference Display Window"
                            myTBDConstruction = tbdBuilding.AddConstruction(Nothing)
                            myReferenceDisplayWindow.AssignConstruction(myTBDConstruction)
                            bFound = True
                    End Select

                    ' myTBDConstruction is the construction just added only when a case matched,
                    ' so the property copy is guarded by bFound.
                    If bFound Then
                        myTBDConstruction.name = myTCDConstruction.name
                        myTBDConstruction.description = myTCDConstruction.name
                        myTBDConstruction.type = myTCDConstruction.type
                        myTBDConstruction.conductance = myTCDConstruction.conductance
                        myTBDConstruction.externalBlind = myTCDConstruction.externalBlind
                        myTBDConstruction.externalEmissivity = myTCDConstruction.externalEmissivity
                        myTBDConstruction.externalSolarAbsorptanceExtSurf = myTCDConstruction.externalSolarAbsorptanceExtSurf
                        myTBDConstruction.externalSolarAbsorptanceIntSurf = myTCDConstruction.externalSolarAbsorptanceIntSurf
                        myTBDConstruction.internalBlind = myTCDConstruction.internalBlind
                        myTBDConstruction.internalEmissivity = myTCDConstruction.internalEmissivity
                        myTBDConstruction.internalSolarAbsorptanceExtSurf = myTCDConstruction.internalSolarAbsorptanceExtSurf
                        myTBDConstruction.internalSolarAbsorptanceIntSurf = myTCDConstruction.internalSolarAbsorptanceIntSurf
                        myTBDConstruction.lightTransmittance = myTCDConstruction.lightTransmittance
                        myTBDConstruction.solarTransmittance = myTCDConstruction.solarTransmittance
                        myTBDConstruction.timeConstant = myTCDConstruction.timeConstant
                        myTBDConstruction.additionalHeatTransfer = myTCDConstruction.additionalHeatTransfer
                        myTBDConstruction.FFactor = myTCDConstruction.FFactor

                        ' Materials are copied in order from index 1, one new TBD material for
                        ' each TCD material.
                        indexItem = 1
                        Do While myTCDConstruction.materials(indexItem) IsNot Nothing
                            Dim myTBDMaterial As TBD.material = myTBDConstruction.AddMaterial
                            myTCDMaterial = myTCDConstruction.materials(indexItem)
                            myTBDMaterial.name = myTCDMaterial.name
                            myTBDMaterial.description = myTCDMaterial.description
                            myTBDMaterial.type = myTCDMaterial.type
                            myTBDMaterial.width = myTCDMaterial.width
                            myTBDMaterial.conductivity = myTCDMaterial.conductivity
                            myTBDMaterial.convectionCoefficient = myTCDMaterial.convectionCoefficient
                            myTBDMaterial.density = myTCDMaterial.density
                            myTBDMaterial.externalEmissivity = myTCDMaterial.externalEmissivity
                            myTBDMaterial.externalLightReflectance = myTCDMaterial.externalLightReflectance
                            myTBDMaterial.externalSolarReflectance = myTCDMaterial.externalSolarReflectance
                            myTBDMaterial.internalEmissivity = myTCDMaterial.internalEmissivity
                            myTBDMaterial.internalLightReflectance = myTCDMaterial.internalLightReflectance
                            myTBDMaterial.internalSolarReflectance = myTCDMaterial.internalSolarReflectance
                            myTBDMaterial.isBlind = CInt(myTCDMaterial.isBlind)
                            myTBDMaterial.lightTransmittance = myTCDMaterial.lightTransmittance
                            myTBDMaterial.solarTransmittance = myTCDMaterial.solarTransmittance
                            myTBDMaterial.specificHeat = myTCDMaterial.specificHeat
                            myTBDMaterial.vapourDiffusionFactor = myTCDMaterial.vapourDiffusionFactor
                            ' The same index is used on both sides, so each layer's width follows
                            ' its material.
                            myTBDConstruction.materialWidth(indexItem) = myTCDConstruction.materialWidth(indexItem)
                            indexItem = indexItem + 1
                        Loop
                    End If
                    indexSurface = indexSurface + 1
                Loop
            End If
            indexBE = indexBE + 1
        Loop

        ' On the normal path the document is closed and its COM object cleared inside the Try, so
        ' the Catch only has to close it when an exception happened first.
        myTCDDoc.close()
        EDSL.Controls.FileAccess.ClearCOMObject(myTCDDoc)
        myTCDDoc = Nothing
        Catch
            ' On any exception, the document is closed if it is still held. The counter is
            ' released in Finally even if closing fails, and Throw rethrows the original exception
            ' to the caller.
            Try
                If myTCDDoc IsNot Nothing Then
                    myTCDDoc.close()
                    EDSL.Controls.FileAccess.ClearCOMObject(myTCDDoc)
                    myTCDDoc = Nothing
                End If
            Finally
                SyncLock Project.Building
                    Project.Building.TCDThreads -= 1
                    If Project.Building.TCDThreads > 0 Then
                        Project.Building.TCDAccess.Release(1)
                    End If
                End SyncLock
            End Try
            Throw
        End Try
        ' Normal exit gives back this caller's place. The count drops and, if another caller is
        ' still counted, TCDAccess is released once so that it can proceed.
        SyncLock Project.Building
        Project.Building.TCDThreads -= 1
        If Project.Building.TCDThreads > 0 Then
            Project.Building.TCDAccess.Release(1)
        End If
        End SyncLock
    End Sub


#End Region

#Region "Ref Builds to TBD"

#End Region

#Region "Import From TaskBuildingsDatabase"
#End Region

#Region "Open"

#End Region

#Region "Save"

#End Region

#Region "Close"

#End Region


    End Class

' Turns a TBD building model into a Wales 2022 notional building: it builds a set of notional
' building elements, puts them on the model's surfaces and then adds notional glazing and frames
' to each zone. UpdateTBDGeometry is the entry point and runs the steps in a fixed order: create
' the elements, swap elements by the type the source set gives them, remove existing pane and
' frame surfaces while resetting walls and roofs, then add side-lit or roof-lit glazing. The
' private fields hold the notional elements, and every later step matches surfaces against them by
' reference. Setup must therefore run first. Roof area found along the way is summed into the
' source set's RoofArea.
Imports TBD
Imports EDSL
Public Class NotionalGeometryWales
    Implements INotionalGeometry

    ''' <summary>
    ''' Each name in the list is also a key that SetupNotionalBuildingElements looks up in the
    ''' notional constructions dictionary, so the two must stay in step when a construction is added
    ''' or renamed.
    ''' </summary>
    Public Sub New()
        _ConstructionList = New List(Of String) From {"Notional W2022 Roof",
                                                        "Notional W2022 Roof Metal",
                                                        "Notional W2022 External Wall 0.26",
                                                        "Notional W2022 External Wall 0.22",
                                                        "Notional W2022 External Wall Metal",
                                                        "Notional W2022 Exposed Floor",
                                                        "Notional W2022 Ground Floor",
                                                        "Notional W2022 Vehicle Door",
                                                        "Notional W2022 Entrance Door",
                                                        "Notional W2022 Internal Floor/Ceiling",
                                                        "Notional W2022 Internal Wall",
                                                        "Notional W2022 Frame",
                                                        "Notional W2022 Side Lit Glazing",
                                                        "Notional W2022 Top Lit Glazing"
                                                        }
    End Sub


    ''' <summary>
    ''' The fields stay Nothing until SetupNotionalBuildingElements runs. Later code compares
    ''' surfaces to them with Is, so a surface counts as "notional roof", "door" and so on only if
    ''' it holds exactly these instances.
    ''' </summary>
    Private _notionRoof As TBD.buildingElement = Nothing 'Roof
    Private _notionMetalCladRoof As TBD.buildingElement = Nothing 'Roof Metal
    Private _notionExtWall026 As TBD.buildingElement = Nothing 'External Wall 0.26
    Private _notionExtWall022 As TBD.buildingElement = Nothing 'External Wall 0.22
    Private _notionMetalCladWall As TBD.buildingElement = Nothing 'External Wall Metal
    Private _notionGroundFloor As TBD.buildingElement = Nothing 'Ground Floor
    Private _notionExposedFloor As TBD.buildingElement = Nothing 'Exposed Floor
    Private _notionIntFloorCeiling As TBD.buildingElement = Nothing 'Internal Floor/Ceiling
    Private _notionIntWall As TBD.buildingElement = Nothing 'Internal Wall
    Private _notionVehicleDoor As TBD.buildingElement = Nothing 'Vehicle Door
    Private _notionEntranceDoor As TBD.buildingElement = Nothing 'Entrance Door
    Private _notionSideLitGlazing As TBD.buildingElement = Nothing 'Side Lit Glazing
    Private _notionRoofLitGlazing As TBD.buildingElement = Nothing 'Top Lit Glazing
    Private _notionFrame As TBD.buildingElement = Nothing 'Frame


    Private _ConstructionList As List(Of String)
    ''' <summary>
    ''' Returns the list built in the constructor itself rather than a copy.
    ''' </summary>
    Public ReadOnly Property ConstructionList As List(Of String) Implements INotionalGeometry.ConstructionList
        Get
            Return _ConstructionList
        End Get
    End Property


    ''' <summary>
    ''' The steps run in this order for a reason. Doors and exposed floors are assigned globally
    ''' before the glazing removal, so that removal can leave those surfaces alone. The new glazing
    ''' is sized only from surfaces that already carry the notional wall, roof and door elements.
    ''' </summary>
    Public Sub UpdateTBDGeometry(ByRef theBuilding As TBD.Building, theProject As Project, theSourceSet As SourceSet) Implements INotionalGeometry.UpdateTBDGeometry

        'Setup the new notional building elements
        Dim TPDZone As TPDx2021.Zone = Nothing

        ' Throws if the dictionary is missing. A missing key also throws, from the dictionary
        ' indexer.
        SetupNotionalBuildingElements(theBuilding, theProject.Building.NotionalConstructionsDict)

        'Make changes to the geometry that do not vary on a zone by zone basis
        'Assign the correct building elements depending on whether it is Global external,
        'Global vehicle door or global entrance door

        MakeGlobalBuildingElementChangesToGeometry(theBuilding, theProject, theSourceSet)

        'Loop through all of the surfaces and delete the glazing
        'Replace the wall/roof construction with the notional defaults

        LoopThroughZonesAndRemoveGlazingAndChangeWallAndRoofConstructions(theBuilding,
                                                                          theProject)

        Dim tbdBE As TBD.buildingElement
        Dim tbdZone As TBD.zone
        Dim surface As zoneSurface
        Dim childSurface As zoneSurface
        Dim zoneLoop As Integer
        Dim surfaceLoop As Integer
        Dim zoneLitType As LitType
        Dim height As Single
        ' Glass and frame fractions are derived from these fixed values. A side-lit opening
        ' fraction f becomes a frame share f*0.1 and a glass share f*0.9. A roof-lit zone gets a
        ' frame share 0.12*0.15 = 0.018 and a glass share 0.12*0.85 = 0.102, which add up to 0.12.
        Dim sideLitToFloorRatio As Single = 0.1
        Dim TopLitToRoofRatio As Single = 0.9
        Dim InaccessibleSideLitFrS As Single = 0.15
        Dim AccessibleSideLitFrS As Single = 0.85
        Dim fractionGlazed As Single
        Dim InaccessibleRoofLitFrR As Single = 0.12
        Dim maxAreaUE1WallSLOpening As Single = 0.4

        zoneLoop = 0
        ' RoofArea is reset here and then summed zone by zone below, so calling this again does
        ' not double it.
        theSourceSet.RoofArea = 0

        ' Zones are read by index until GetZone returns Nothing, so the loop stops at the first
        ' gap.
        While Not theBuilding.GetZone(zoneLoop) Is Nothing

            tbdZone = theBuilding.GetZone(zoneLoop)
            If theSourceSet.Building.ZoneOKToImport(tbdZone) Then

                Dim VehicleAndDoorWidth As Single = 0

                Dim frontageNotGlazedGround As Single = 0
                Dim frontageNonGlazableWallArea As Single = 0
                Dim roofNoGlazingArea As Single = 0
                Dim requiredSideWallArea As Single = 0
                Dim maxHeightOfGlazing As Single = 0
                Dim frameThickness As Single = 0
                Dim totalGlazingheight As Single = 0
                ' These are sentinels. Only side-lit zones replace them with real altitudes, and
                ' only side-lit glazing uses them.
                Dim minAltitude As Single = 99999
                Dim maxAltitude As Single = -99999

                TPDZone = theProject.Building.TPDxSource.ZoneByGUID(tbdZone.GUID)
                theProject.IsTPDxZoneHeatedOnly(TPDZone)
                theProject.IsTPDxZoneHeatedAndNatVent(TPDZone)
                ' Zones without a TPD system get no glazing and add nothing to RoofArea.
                If Not TPDZone.System Is Nothing Then

                    ' height is used as a facade length. Below, it sets the required glazed area
                    ' (1.5 times height) and is the divisor that turns that area into a glazing
                    ' height.
                    height = tbdZone.facadeLength ' Not sure yet if this is relevant in
                    'calculating Notional Top Lit Glazing
                    'something to do with Area weighting,
                    'The UKBR says the glazing frame should be part of the total glazing area.

                    'Check each surface in the zone and add together the areas of the ground floor
                    'to determine if the frontage not glazed at the ground floor area should 
                    'get total glazing.  Also check for areas of walls and areas of the roof.
                    'The frontage here is the Zone Height facade.

                    Dim act As HelperClasses.ActivityData = Project.ActivityLookupv2021(DirectCast(tbdZone.GetIC(0).GetInternalGain, TBD.InternalGain).activityID)
                    ' The lit type comes from the activity of the zone's first internal
                    ' condition's internal gain. It decides whether walls or roofs receive
                    ' glazing.
                    zoneLitType = act.TopLitSideLit

                    Dim isMetalCladding As Boolean = act.isMetalClad
                    If zoneLitType = LitType.Side_Lit Then
                        VehicleAndDoorWidth = theProject.Building.GetTotalDoorWidth(tbdZone,
                                                                        _notionEntranceDoor,
                                                                        _notionVehicleDoor, Nothing)

                        ' X carries the maximum altitude and Y the minimum.
                        Dim minMaxAltitude = theProject.Building.GetMinMaxZoneAltitude(tbdZone)
                        maxAltitude = minMaxAltitude.X
                        minAltitude = minMaxAltitude.Y

                    End If

                    surfaceLoop = 0
                    surface = tbdZone.GetSurface(surfaceLoop)

                    ' This first pass only measures three areas. The first is exposed notional
                    ' wall area, from surfaces with inclination below 170. The second is notional
                    ' door area and the third is notional roof area. No surface is changed here.
                    While Not surface Is Nothing

                        tbdBE = surface.buildingElement
                        Dim name As String = tbdBE.name
                        If surface.type = TBD.SurfaceType.tbdExposed Then
                            If tbdBE Is _notionExtWall022 OrElse
                                tbdBE Is _notionExtWall026 OrElse
                                tbdBE Is _notionMetalCladWall Then
                                If surface.inclination < 170 Then
                                    frontageNonGlazableWallArea += surface.internalArea
                                End If
                            End If
                        End If

                        If surface.type = TBD.SurfaceType.tbdExposed Then
                            If tbdBE Is _notionEntranceDoor OrElse
                                tbdBE Is _notionVehicleDoor Then
                                frontageNotGlazedGround += surface.internalArea
                            End If
                        End If

                        If surface.type = TBD.SurfaceType.tbdExposed Then
                            If tbdBE Is _notionRoof OrElse
                                tbdBE Is _notionMetalCladRoof Then
                                roofNoGlazingArea += surface.internalArea
                            End If
                        End If

                        surfaceLoop += 1
                        surface = tbdZone.GetSurface(surfaceLoop)

                    End While

                    ' Every zone with a system adds its roof area, whatever its lit type.
                    theSourceSet.RoofArea += roofNoGlazingArea

                    'Calculate the side lit glazing
                    fractionGlazed = 0

                    If zoneLitType = LitType.Side_Lit Then


                        If frontageNonGlazableWallArea <> 0 Then
                            If height <> 0 Then
                                ' If doors take 40% or more of the measured frontage (walls plus
                                ' doors), the zone gets no side glazing.
                                If (frontageNotGlazedGround / (frontageNonGlazableWallArea + frontageNotGlazedGround)) >= 0.4 Then
                                    fractionGlazed = 0
                                Else
                                    fractionGlazed = maxAreaUE1WallSLOpening

                                    ' Worked example: walls 100, doors 10 and height 20 give a
                                    ' required area of 30. This is under the cap of 0.4*110 = 44,
                                    ' so 30 - 10 = 20 remains to glaze.
                                    requiredSideWallArea = height * 1.5

                                    If requiredSideWallArea < fractionGlazed * (frontageNotGlazedGround + frontageNonGlazableWallArea) Then
                                        requiredSideWallArea -= frontageNotGlazedGround
                                    Else
                                        requiredSideWallArea = fractionGlazed * (frontageNotGlazedGround + frontageNonGlazableWallArea)
                                        requiredSideWallArea -= frontageNotGlazedGround
                                    End If

                                    ' The door width is taken off the facade length only when door
                                    ' area exists. With a door width of 2 in the example, height
                                    ' becomes 18.
                                    If Not frontageNotGlazedGround = 0 Then
                                        height -= VehicleAndDoorWidth
                                    End If
                                    If height > 0 Then
                                        ' Continuing the example, the glazing height is 20/18 ≈
                                        ' 1.11 and the fraction is 20/100 = 0.2. That gives a
                                        ' frame share of 0.02 and a glass share of 0.18.
                                        maxHeightOfGlazing = requiredSideWallArea / height
                                        fractionGlazed = requiredSideWallArea / frontageNonGlazableWallArea

                                        frameThickness = fractionGlazed * sideLitToFloorRatio
                                        totalGlazingheight = fractionGlazed * TopLitToRoofRatio
                                    Else
                                        fractionGlazed = 0.0
                                    End If

                                    ' Tiny fractions are zeroed here. So are negative ones, which
                                    ' arise when the door area exceeds the required area.
                                    If fractionGlazed <= 0.0001 Then
                                        fractionGlazed = 0
                                    End If
                                End If
                            Else
                                ' With a zero facade length a flat 0.4 is used, giving frame 0.04
                                ' and glass 0.36. maxHeightOfGlazing stays 0, so the altitude step
                                ' below centres the glazing 1.1 above the floor with no range.
                                fractionGlazed = 0.4
                                frameThickness = fractionGlazed * sideLitToFloorRatio
                                totalGlazingheight = fractionGlazed * TopLitToRoofRatio
                            End If
                        Else
                            ' Without exposed notional wall area there is nothing to glaze.
                            fractionGlazed = 0.0
                        End If
                    ElseIf zoneLitType = LitType.Roof_Lit Then
                        'Calculate the Top Lit Glazing
                        frameThickness = InaccessibleRoofLitFrR * InaccessibleSideLitFrS
                        totalGlazingheight = InaccessibleRoofLitFrR * AccessibleSideLitFrS
                        fractionGlazed = InaccessibleRoofLitFrR
                    Else
                        ' Lit types other than side-lit and roof-lit get no glazing.
                        fractionGlazed = 0
                        frameThickness = 0
                        totalGlazingheight = 0
                    End If

                    ' This second pass adds glazing. It runs only when a nonzero fraction was
                    ' found, and it uses the same element and inclination filters as the first
                    ' pass.
                    If Not fractionGlazed = 0 Then

                        surfaceLoop = 0
                        surface = tbdZone.GetSurface(surfaceLoop)

                        While Not surface Is Nothing

                            tbdBE = surface.buildingElement
                            Dim name As String = tbdBE.name
                            If zoneLitType = LitType.Side_Lit Then

                                If surface.type = TBD.SurfaceType.tbdExposed Then

                                    If tbdBE Is _notionExtWall022 OrElse
                                        tbdBE Is _notionExtWall026 OrElse
                                        tbdBE Is _notionMetalCladWall Then

                                        If surface.inclination < 170 Then
                                            ' Surfaces of 0.05 or less are skipped.
                                            If surface.internalArea > 0.05 Then
                                                ' The glass child's area is the parent's internal
                                                ' area times the glass share. For example, 50 * 0.18
                                                ' = 9.
                                                childSurface = surface.AddChildSurface(surface.internalArea * totalGlazingheight)
                                                Dim total As Single = surface.internalArea
                                                Dim Windowloop As Integer = 0
                                                ' The child's area is taken from each positive room
                                                ' surface in proportion to its share of the parent's
                                                ' internal area, read after the child is added. For
                                                ' example, room surfaces 30 and 20 of a 50 total
                                                ' lose 5.4 and 3.6 for a 9 child.
                                                Dim roomSurf As RoomSurface = surface.GetRoomSurface(Windowloop)
                                                While Not roomSurf Is Nothing
                                                    If roomSurf.area > 0 Then
                                                        roomSurf.area -= childSurface.internalArea * (roomSurf.area / total)
                                                    End If
                                                    Windowloop += 1
                                                    roomSurf = surface.GetRoomSurface(Windowloop)
                                                End While
                                                ' Both inclination cases receive the side-lit
                                                ' glazing element.
                                                If surface.inclination = 90 Then
                                                    childSurface.buildingElement = _notionSideLitGlazing
                                                Else
                                                    childSurface.buildingElement = _notionSideLitGlazing

                                                End If

                                                ' When the zone is tall enough, the glazing is
                                                ' centred 1.1 above the lowest altitude plus half
                                                ' its height. With min 0, max 4 and height 1.11, 4 >
                                                ' 2.21 gives an altitude of 1.655 and a range of
                                                ' 1.11. Otherwise only the range is set, and only
                                                ' when the zone is taller than the glazing.
                                                If maxAltitude > minAltitude + 1.1 + maxHeightOfGlazing Then
                                                    childSurface.altitude = minAltitude + 1.1 + (maxHeightOfGlazing / 2)
                                                    childSurface.altitudeRange = maxHeightOfGlazing
                                                Else
                                                    If maxAltitude - minAltitude > maxHeightOfGlazing Then
                                                        childSurface.altitudeRange = maxHeightOfGlazing
                                                    End If

                                                End If

                                                ' The frame child is sized from the parent's
                                                ' internal area read again after the glass child was
                                                ' added. Room surfaces are reduced the same
                                                ' proportional way, and the frame gets the same
                                                ' altitude placement as the glass.
                                                childSurface = surface.AddChildSurface(surface.internalArea * frameThickness)
                                                total = surface.internalArea
                                                Windowloop = 0
                                                roomSurf = surface.GetRoomSurface(Windowloop)
                                                While Not roomSurf Is Nothing
                                                    If roomSurf.area > 0 Then
                                                        roomSurf.area -= childSurface.internalArea * (roomSurf.area / total)
                                                    End If
                                                    Windowloop += 1
                                                    roomSurf = surface.GetRoomSurface(Windowloop)
                                                End While
                                                childSurface.buildingElement = _notionFrame

                                                If maxAltitude > minAltitude + 1.1 + maxHeightOfGlazing Then
                                                    childSurface.altitude = minAltitude + 1.1 + (maxHeightOfGlazing / 2)
                                                    childSurface.altitudeRange = maxHeightOfGlazing
                                                Else
                                                    If maxAltitude - minAltitude > maxHeightOfGlazing Then
                                                        childSurface.altitudeRange = maxHeightOfGlazing
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            ElseIf zoneLitType = LitType.Roof_Lit Then
                                ' Roof-lit zones glaze only exposed notional roof surfaces. There
                                ' is no inclination filter and no altitude placement here.
                                If surface.type = TBD.SurfaceType.tbdExposed Then
                                    If tbdBE Is _notionRoof OrElse
                                        tbdBE Is _notionMetalCladRoof Then

                                        If surface.internalArea > 0.05 Then

                                            childSurface = surface.AddChildSurface(surface.internalArea * totalGlazingheight)
                                            Dim total As Single = surface.internalArea
                                            Dim Windowloop As Integer = 0
                                            Dim roomSurf As RoomSurface = surface.GetRoomSurface(Windowloop)
                                            While Not roomSurf Is Nothing
                                                If roomSurf.area > 0 Then
                                                    roomSurf.area -= childSurface.internalArea * (roomSurf.area / total)
                                                End If
                                                Windowloop += 1
                                                roomSurf = surface.GetRoomSurface(Windowloop)
                                            End While
                                            ' Both inclination cases receive the top-lit glazing
                                            ' element.
                                            If childSurface.inclination = 0 Then
                                                childSurface.buildingElement = _notionRoofLitGlazing
                                            Else
                                                childSurface.buildingElement = _notionRoofLitGlazing
                                            End If

                                            ' The roof frame child uses the 0.018 frame share and
                                            ' reduces room surfaces in proportion, as above.
                                            childSurface = surface.AddChildSurface(surface.internalArea * frameThickness)
                                            total = surface.internalArea
                                            Windowloop = 0
                                            roomSurf = surface.GetRoomSurface(Windowloop)
                                            While Not roomSurf Is Nothing
                                                If roomSurf.area > 0 Then
                                                    roomSurf.area -= childSurface.internalArea * (roomSurf.area / total)
                                                End If
                                                Windowloop += 1
                                                roomSurf = surface.GetRoomSurface(Windowloop)
                                            End While
                                            childSurface.buildingElement = _notionFrame
                                        End If
                                    End If
                                End If
                            End If
                            surfaceLoop += 1
                            surface = tbdZone.GetSurface(surfaceLoop)
                        End While
                    End If
                End If

            End If
            zoneLoop += 1

        End While

    End Sub


    ''' <summary>
    ''' Walks every surface of every zone, reading each element's name and the zone's metal-cladding
    ''' flag, but assigns nothing.
    ''' </summary>
    Private Sub SetupNotionalGeometryExceptWindows(ByRef theBuilding As TBD.Building, theProject As Project)

        Dim Zoneloop As Integer = 0
        Dim Exposedloop As Integer = 0

        While Not theBuilding.GetZone(Zoneloop) Is Nothing

            'Get the zone
            Dim tbdZone As TBD.zone = theBuilding.GetZone(Zoneloop)

            Dim MetalCladindRequired As Boolean = TBDBuildingElementHelpers.DoesActivityRequireMetalCladdingZONE(theProject, tbdZone)

            Exposedloop = 0

            While Not tbdZone.GetSurface(Exposedloop) Is Nothing

                Dim name As String = tbdZone.GetSurface(Exposedloop).buildingElement.name

                Exposedloop += 1

            End While
            Zoneloop += 1
        End While

    End Sub

    ''' <summary>
    ''' Removes existing pane and frame surfaces and gives every other exposed surface a notional
    ''' wall or roof. Surfaces already set to a notional door or exposed floor are left as they are.
    ''' </summary>
    Private Sub LoopThroughZonesAndRemoveGlazingAndChangeWallAndRoofConstructions(ByRef theBuilding As TBD.Building, theProject As Project)

        Dim Zoneloop As Integer = 0
        Dim Exposedloop As Integer = 0
        Dim tbdRoomSurface As RoomSurface = Nothing

        While Not theBuilding.GetZone(Zoneloop) Is Nothing

            'Get the zone and Heating and Venting records
            Dim tbdZone As TBD.zone = theBuilding.GetZone(Zoneloop)

            ' Metal cladding and heated-only status are zone-wide and decide which wall or roof
            ' element the zone's surfaces get.
            Dim MetalCladindRequired As Boolean = TBDBuildingElementHelpers.DoesActivityRequireMetalCladdingZONE(theProject, tbdZone)

            Dim TPDZone As TPDx2021.Zone = theProject.Building.TPDxSource.ZoneByGUID(tbdZone.GUID)
            Dim IsHeatedOnly As Boolean = theProject.IsTPDxZoneHeatedOnly(TPDZone)

            Exposedloop = 0

            While Not tbdZone.GetSurface(Exposedloop) Is Nothing

                Dim tbdSurface As zoneSurface = tbdZone.GetSurface(Exposedloop)
                Dim tbdBE As TBD.buildingElement = tbdSurface.buildingElement
                Dim name As String = tbdBE.name

                'Loop through all the surfaces checking if they are windows (they have -pane)
                'or if they are window frames (they have -frame)
                'If they have -pane at the end of their name and their buildingelement has not been
                'changed to a vehicle door, entrance door or exposed floor then delete them.
                If (Right(name, 5) = "-pane" Or
                   Right(name, 6) = "-frame") And
                   tbdSurface.type = TBD.SurfaceType.tbdExposed AndAlso
                   Not tbdBE Is _notionVehicleDoor AndAlso
                   Not tbdBE Is _notionEntranceDoor AndAlso
                   Not tbdBE Is _notionExposedFloor Then

                    'Delete the window and add the area to its parent
                    If Not CType(tbdSurface.GetRoomSurface(0), RoomSurface).parentSurface Is Nothing Then
                        tbdRoomSurface = CType(tbdSurface.GetRoomSurface(0), RoomSurface).parentSurface
                        If Not tbdRoomSurface Is Nothing Then

                            ' The removed opening's area is given back to its parent: the outer
                            ' area to the parent zone surface and the internal area to the parent
                            ' room surface.
                            Dim parentSurface As zoneSurface = tbdRoomSurface.zoneSurface
                            parentSurface.area += tbdSurface.area
                            tbdRoomSurface.area += tbdSurface.internalArea
                            tbdSurface = Nothing
                            ' Exposedloop is advanced only when a surface stays, so after
                            ' DeleteSurface the same index is read again.
                            If tbdZone.DeleteSurface(Exposedloop) Then

                            End If
                        Else
                            Exposedloop += 1
                        End If
                    Else
                        ' A pane or frame without a parent surface is not deleted. It is given a
                        ' notional wall or roof construction instead.
                        SetWallOrRoofConstruction(theProject, MetalCladindRequired, tbdSurface, IsHeatedOnly)
                    End If
                Else
                    If tbdSurface.type = TBD.SurfaceType.tbdExposed AndAlso
                        Not tbdBE Is _notionVehicleDoor AndAlso
                        Not tbdBE Is _notionEntranceDoor AndAlso
                        Not tbdBE Is _notionExposedFloor Then
                        SetWallOrRoofConstruction(theProject, MetalCladindRequired, tbdSurface, IsHeatedOnly)
                    End If
                    Exposedloop += 1
                End If


            End While
            Zoneloop += 1
        End While


    End Sub

    ''' <summary>
    ''' Inclination of 70 or more counts as a wall and anything less as a roof. Metal-clad zones
    ''' always get the metal wall or metal roof, whether top-lit or not. Non-metal top-lit walls get
    ''' the 0.26 wall. Other non-metal walls get 0.22 when heated only and 0.26 otherwise. All
    ''' non-metal roofs get the notional roof. Example: inclination 90, not metal clad, not top-lit,
    ''' heated only gives External Wall 0.22.
    ''' </summary>
    Private Sub SetWallOrRoofConstruction(theProject As Project, isMetalClad As Boolean, ByRef tbdSurface As zoneSurface, heatingOnly As Boolean)

        Dim isTopLit As Boolean = False
        isTopLit = TBDBuildingElementHelpers.isActivityTopLit(theProject, tbdSurface)

        'UKBR AD L Page 39 4.4 B
        If tbdSurface.inclination >= 70 Then

            'UKBR AD L Page 39 4.4 B
            If isMetalClad Then
                If isTopLit Then
                    tbdSurface.buildingElement = _notionMetalCladWall
                Else
                    tbdSurface.buildingElement = _notionMetalCladWall
                End If
            Else
                If isTopLit Then
                    tbdSurface.buildingElement = _notionExtWall026
                Else
                    'This might need changing in Revision 1 of this
                    'code as p40, 4.4 B says to assign the wall 
                    'construction with the same U vlue as was used in the 
                    'proposed model to elements that are being designed.
                    'Everything might be designed here as the thickness
                    'of Rockfibe is changed by the code after this.
                    If heatingOnly Then
                        tbdSurface.buildingElement = _notionExtWall022
                    Else
                        tbdSurface.buildingElement = _notionExtWall026
                    End If
                End If
            End If
        Else
            'UKBR AD L Page 39 4.4 B
            If isMetalClad Then
                If isTopLit Then
                    tbdSurface.buildingElement = _notionMetalCladRoof
                Else
                    tbdSurface.buildingElement = _notionMetalCladRoof
                End If
            Else
                If isTopLit Then
                    tbdSurface.buildingElement = _notionRoof
                Else
                    'This might need changing in Revision 1 of this
                    'code as p40, 4.4 B says to assign the roof 
                    'construction with the same U value as was used in the 
                    'proposed model to elements that are being designed.
                    'Everything might be designed here as the thickness
                    'of Rockfibe is changed by the code after this.
                    tbdSurface.buildingElement = _notionRoof
                End If
            End If

        End If
    End Sub

 
    ''' <summary>
    ''' Only elements that have an entry in the source set, matched by GUID, are changed. Types not
    ''' listed in the Select Case keep their element.
    ''' </summary>
    Private Sub MakeGlobalBuildingElementChangesToGeometry(ByRef theBuilding As TBD.Building, theProject As Project, theSourceSet As SourceSet)

        'Loop through all of the building elements and assign them the correct notional building elements
        'depending on what the user has set them as in the EE sourceset.

        Dim buildingElementLoop As Integer = 0
        Dim tbdBe As TBD.buildingElement

        While Not theBuilding.GetBuildingElement(buildingElementLoop) Is Nothing

            tbdBe = theBuilding.GetBuildingElement(buildingElementLoop)

            If Not theSourceSet.BEByGUID(tbdBe.GUID) Is Nothing Then
                Select Case theSourceSet.BEByGUID(tbdBe.GUID).BEType
                    ' High-usage entrance doors and pedestrian doors both map to the single
                    ' notional entrance door.
                    Case BuildingElementType.HighUsageEntranceDoors

                        TBDBuildingElementHelpers.ChangeBEAssignedToExposedSurfaces(tbdBe, _notionEntranceDoor)

                    Case BuildingElementType.PedestrianDoors

                        TBDBuildingElementHelpers.ChangeBEAssignedToExposedSurfaces(tbdBe, _notionEntranceDoor)

                    Case BuildingElementType.VehicleAccessDoors

                        TBDBuildingElementHelpers.ChangeBEAssignedToExposedSurfaces(tbdBe, _notionVehicleDoor)

                    Case BuildingElementType.ExposedAndGroundFloors

                        ' Exposed floors and ground floors are each passed twice. The helper
                        ' therefore receives the same element for both of its variants of each
                        ' floor kind.
                        TBDBuildingElementHelpers.ChangeBEAssignedToExposedOrGroundSurfaces(theProject, tbdBe, _notionExposedFloor, _notionExposedFloor, _notionGroundFloor, _notionGroundFloor)

                    Case BuildingElementType.InternalFloors

                        TBDBuildingElementHelpers.ChangeBEAssignedToInternalSurfaces(tbdBe, _notionIntFloorCeiling)

                    Case BuildingElementType.InternalWalls

                        TBDBuildingElementHelpers.ChangeBEAssignedToInternalSurfaces(tbdBe, _notionIntWall)

                    Case BuildingElementType.CurtainWalling

                        ' The metal wall is passed for both the top-lit and the normal metal-clad
                        ' replacement, so top-lit status only matters for non-metal surfaces.
                        RemoveCurtainWallingFromExposedSurfaces(theProject,
                                                                tbdBe,
                                                               _notionMetalCladWall,
                                                               _notionMetalCladWall,
                                                               _notionExtWall026,
                                                               _notionExtWall022)

                End Select
            End If
            buildingElementLoop += 1
        End While

    End Sub


    ''' <summary>
    ''' Each field is set from TBDHelpers.GenerateNewBE with a display name, an RGB colour, a TBD
    ''' element type and the construction found by name in the dictionary.
    ''' </summary>
    Private Sub SetupNotionalBuildingElements(theBuilding As TBD.Building, conDict As System.Collections.Concurrent.ConcurrentDictionary(Of String, TCD.Construction))

        If conDict Is Nothing Then
            ' The check stops the lookups below from running against a missing dictionary.
            Throw New Exception("The Notional Constructions Wales 2022 Folder could not be found in the given TCD file")
        End If

        _notionGroundFloor = TBDHelpers.GenerateNewBE(theBuilding, "Notional W2022 Ground Floor", RGB(64, 128, 128), TBD.BuildingElementType.SLABONGRADE, conDict("Notional W2022 Ground Floor"))
        _notionExposedFloor = TBDHelpers.GenerateNewBE(theBuilding, "Notional W2022 Exposed Floor", RGB(128, 255, 255), TBD.BuildingElementType.EXPOSEDFLOOR, conDict("Notional W2022 Exposed Floor"))
        _notionExtWall022 = TBDHelpers.GenerateNewBE(theBuilding, "Notional W2022 External Wall 0.22", RGB(255, 180, 0), TBD.BuildingElementType.EXTERNALWALL, conDict("Notional W2022 External Wall 0.22"))
        _notionExtWall026 = TBDHelpers.GenerateNewBE(theBuilding, "Notional W2022 External Wall 0.26", RGB(255, 180, 0), TBD.BuildingElementType.EXTERNALWALL, conDict("Notional W2022 External Wall 0.26"))
        _notionMetalCladWall = TBDHelpers.GenerateNewBE(theBuilding, "Notional W2022 External Wall Metal", RGB(255, 180, 0), TBD.BuildingElementType.EXTERNALWALL, conDict("Notional W2022 External Wall Metal"))
        _notionIntFloorCeiling = TBDHelpers.GenerateNewBE(theBuilding, "Notional W2022 Internal Floor/Ceiling", RGB(128, 255, 255), TBD.BuildingElementType.INTERNALFLOOR, conDict("Notional W2022 Internal Floor/Ceiling"))
        _notionIntWall = TBDHelpers.GenerateNewBE(theBuilding, "Notional W2022 Internal Wall", RGB(125, 125, 125), TBD.BuildingElementType.INTERNALWALL, conDict("Notional W2022 Internal Wall"))
        _notionRoof = TBDHelpers.GenerateNewBE(theBuilding, "Notional W2022 Roof", RGB(255, 128, 128), TBD.BuildingElementType.ROOFELEMENT, conDict("Notional W2022 Roof"))
        _notionMetalCladRoof = TBDHelpers.GenerateNewBE(theBuilding, "Notional W2022 Roof Metal", RGB(255, 128, 128), TBD.BuildingElementType.ROOFELEMENT, conDict("Notional W2022 Roof Metal"))
        _notionVehicleDoor = TBDHelpers.GenerateNewBE(theBuilding, "Notional W2022 Vehicle Door", RGB(120, 120, 60), TBD.BuildingElementType.DOORELEMENT, conDict("Notional W2022 Vehicle Door"))
        _notionSideLitGlazing = TBDHelpers.GenerateNewBE(theBuilding, "Notional W2022 Side Lit Glazing", RGB(0, 0, 255), TBD.BuildingElementType.GLAZING, conDict("Notional W2022 Side Lit Glazing"))
        _notionRoofLitGlazing = TBDHelpers.GenerateNewBE(theBuilding, "Notional W2022 Top Lit Glazing", RGB(0, 0, 255), TBD.BuildingElementType.ROOFLIGHT, conDict("Notional W2022 Top Lit Glazing"))
        _notionEntranceDoor = TBDHelpers.GenerateNewBE(theBuilding, "Notional W2022 Entrancec Door", RGB(120, 120, 60), TBD.BuildingElementType.DOORELEMENT, conDict("Notional W2022 Entrance Door"))
        _notionFrame = TBDHelpers.GenerateNewBE(theBuilding, "Notional W2022 Frame", RGB(125, 125, 125), TBD.BuildingElementType.FRAMEELEMENT, conDict("Notional W2022 Frame"))

    End Sub


    'Remove curtain walling from all exposed surfaces by assigning them
    'either a metal clad wall or a standard wall.  If the user sets them as a wall
    'curtain walling then they will look like a window when regions checks it.
    Private Sub RemoveCurtainWallingFromExposedSurfaces(theProject As Project,
                                                                 tbdBE As TBD.buildingElement,
                                                                 replacementMetalCladWall As TBD.buildingElement,
                                                                 replacementTopLitMetalCladWall As TBD.buildingElement,
                                                                 replacementWall026 As TBD.buildingElement,
                                                                 replacementWall022 As TBD.buildingElement)

        ' Unlike SetWallOrRoofConstruction, there is no inclination test. Every exposed surface
        ' carrying the curtain walling element is treated as a wall.
        Dim tbdSurface As zoneSurface
        Dim loop2 As Integer = 1
        ' The index starts at 1. It is advanced only for surfaces that are not exposed, so after
        ' an exposed surface is reassigned the same index is read again.
        While Not tbdBE.zoneSurfaces(loop2) Is Nothing

            tbdSurface = tbdBE.zoneSurfaces(loop2)

            If tbdSurface.type = TBD.SurfaceType.tbdExposed Then

                'This is a wall as it is being checked for metal cladding and is not exposed to
                'the sky.
                If TBDBuildingElementHelpers.DoesActivityRequireMetalCladdingSURFACE(theProject, tbdSurface) Then
                    If TBDBuildingElementHelpers.isActivityTopLit(theProject, tbdSurface) Then
                        tbdSurface.buildingElement = replacementTopLitMetalCladWall
                    Else
                        tbdSurface.buildingElement = replacementMetalCladWall
                    End If
                Else
                    If TBDBuildingElementHelpers.isActivityTopLit(theProject, tbdSurface) Then
                        tbdSurface.buildingElement = replacementWall026
                    Else
                        ' Non-metal, non-top-lit surfaces get the 0.22 wall when their zone is
                        ' heated only and the 0.26 wall otherwise, the same rule as in
                        ' SetWallOrRoofConstruction.
                        If TBDBuildingElementHelpers.IsSurfaceZoneHeatingOnly(theProject, tbdSurface) Then
                            tbdSurface.buildingElement = replacementWall022
                        Else
                            'Change this in revision 1 of this code as p40, 4.4 B states that 
                            'A should be used where walls are designed
                            tbdSurface.buildingElement = replacementWall026
                        End If
                    End If
                End If
            Else
                loop2 += 1
            End If
        End While

    End Sub

End Class

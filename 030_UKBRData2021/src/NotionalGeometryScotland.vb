' Replaces a thermal building model's constructions and glazing with a fixed set of notional
' elements, then adds window and frame child surfaces to each zone by its lighting type.
' UpdateTBDGeometry drives it in a fixed order: it builds the notional elements, remaps existing
' elements by their source-set type, walks every surface to delete old pane or frame surfaces and
' assign wall or roof elements, and finally sizes new glazing per zone. Every later step tests
' surfaces against the notional element fields by reference with Is, so the elements must be
' created first. Each zone's roof area is also summed into the source set.
Imports TBD

Public Class NotionalGeometryScotland
    Implements INotionalGeometry
    ' Notional building elements
    Private _notionRoof As TBD.buildingElement = Nothing
    Private _notionMetalCladRoof As TBD.buildingElement = Nothing
    Private _notionExtWall As TBD.buildingElement = Nothing
    Private _notionMetalCladWall As TBD.buildingElement = Nothing
    Private _notionGroundFloor As TBD.buildingElement = Nothing
    Private _notionExposedFloor As TBD.buildingElement = Nothing
    Private _notionIntFloorCeiling As TBD.buildingElement = Nothing
    Private _notionIntWall As TBD.buildingElement = Nothing
    Private _notionHighUsageDoor As TBD.buildingElement = Nothing
    Private _notionVehicleAccessDoor As TBD.buildingElement = Nothing
    Private _notionPedestrianDoor As TBD.buildingElement = Nothing
    Private _notionSideLitGlazing As TBD.buildingElement = Nothing
    Private _notionRoofLitGlazing As TBD.buildingElement = Nothing
    ''' <summary>
    ''' Assigned to the second child surface added to each glazed wall or roof, whose area is a
    ''' SillHeight fraction of the parent surface.
    ''' </summary>
    Private _notionFrame As TBD.buildingElement = Nothing

    ''' <summary>
    ''' Holds the same fourteen construction names that SetupNotionalBuildingElements looks up in
    ''' the construction dictionary.
    ''' </summary>
    Private _ConstructionList As List(Of String)
    Sub New()

        ' These names must match keys in the notional constructions dictionary, or the lookups in
        ' SetupNotionalBuildingElements throw.
        _ConstructionList = New List(Of String) From {
            "Notional S6 Exposed Floor", "Notional S6 External Wall", "Notional S6 External Wall Metal", "Notional S6 Ground Floor", "Notional S6 Roof",
            "Notional S6 Roof Metal", "Notional S6 Vehicle Door", "Notional S6 High Usage Door", "Notional S6 Internal Floor/Ceiling", "Notional S6 Internal Wall",
            "Notional S6 Top Lit Glazing", "Notional S6 Side Lit Glazing", "Notional S6 Pedestrian Door", "Notional S6 Frame"
        }

    End Sub


    ''' <summary>
    ''' Returns the field itself rather than a copy, so callers that change the list change it for
    ''' this instance.
    ''' </summary>
    Public ReadOnly Property ConstructionList As List(Of String) Implements INotionalGeometry.ConstructionList
        Get
            Return _ConstructionList
        End Get
    End Property

    ''' <summary>
    ''' Runs the whole notional conversion for one building and writes the summed roof area of the
    ''' imported zones to theSourceSet.RoofArea.
    ''' </summary>
    Public Sub UpdateTBDGeometry(ByRef theBuilding As TBD.Building, theProject As Project, theSourceSet As SourceSet) Implements INotionalGeometry.UpdateTBDGeometry
        Dim theTPDxZone As TPDx2021.Zone = Nothing

        '1) Setup the building elemnts
        ' and record their unique names
        SetupNotionalBuildingElements(theBuilding, theProject.Building.NotionalConstructionsDict)

        ' Runs after the notional elements exist, because it passes those fields as the
        ' replacement elements.
        MakeGlobalBuildingElementChangesToGeometry(theBuilding, theProject, theSourceSet)

        'Loops through all zones and surfaces
        'Removes old window surfaces adds parent and updates wall and roof construction to be metal or not
        LoopThroughZonesAndRemoveGlazingAndChangeWallAndRoofConstructions(theBuilding, theProject)

        Dim tbdbe As TBD.buildingElement
        Dim theTBDZone As TBD.zone
        Dim zSurf As zoneSurface
        Dim newZoneSurfaceGlazing As zoneSurface
        Dim zsCounter As Integer
        Dim zSurfCounter As Integer
        Dim theLitType As LitType
        Dim maintainedIll As Single
        ' Fixed splits of the glazing ratio into the frame share (SC) and the glass share (FC) for
        ' side-lit and top-lit zones, e.g. side-lit 0.2 gives a 0.02 frame share and a 0.18 glass
        ' share.
        Dim sideLit_SC_Ratio As Single = 0.1
        Dim sideLit_FC_Ratio As Single = 0.9
        Dim TopLit_SC_Ratio As Single = 0.15
        Dim TopLit_FC_Ratio As Single = 0.85
        Dim WindowToWallRatio As Single
        ' Fixed ratio used for every roof-lit zone, giving a 0.018 frame share (0.12 × 0.15) and a
        ' 0.102 glass share (0.12 × 0.85).
        Dim Window2WallRatio As Single = 0.12
        Dim MaxWindowToWallRatio As Single = 0.4
        Dim GlazingWidth As Single

        zsCounter = 0
        ' Reset before the zone loop, because each imported zone adds its roof total to it below.
        theSourceSet.RoofArea = (0)

        ' Zones are read by index until GetZone returns Nothing, and each skipped zone advances
        ' the counter before Continue.
        While theBuilding.GetZone(zsCounter) IsNot Nothing
            theTBDZone = theBuilding.GetZone(zsCounter)

            'cycle if zone is to be ignored
            If Not theSourceSet.Building.ZoneOKToImport(theTBDZone) Then
                zsCounter += 1
                Continue While
            End If

            Dim NormalDoorWidth As Single = 0
            Dim facadeArea As Single = 0
            Dim totalRoofArea As Single = 0
            Dim totalWallPlusGlazingArea As Single = 0
            Dim TotalDoorWidth As Single = 0
            Dim GlazingHeight As Single = 0
            Dim SillHeight As Single = 0
            ' These sentinels are overwritten only for side-lit zones, and only side-lit zones use
            ' them for glazing placement.
            Dim GlazingArea As Single = 99999
            Dim GlazingAltitude As Single = -99999

            theTPDxZone = theProject.Building.TPDxSource.ZoneByGUID(theTBDZone.GUID)
            Dim IsIlluminanceControlled As Boolean = theProject.IsTPDxZoneHeatedOnly(theTPDxZone)
            Dim IsNaturalVentilationZone As Boolean = theProject.IsTPDxZoneHeatedAndNatVent(theTPDxZone)

            ' A zone with no TPDx system is skipped before its surfaces are scanned, so it adds
            ' nothing to RoofArea and gets no glazing.
            If theTPDxZone.System Is Nothing Then
                'for networked zones with no system defined
                zsCounter += 1
                Continue While
            End If

            'get Façade length from TBD File
            facadeArea = theTBDZone.facadeLength

            ' The activity is found through the zone's first internal condition and its internal
            ' gain, so the zone needs an internal condition at index 0. The facadeArea just above
            ' holds the zone's facadeLength.
            Dim systemData As HelperClasses.ActivityData = Project.ActivityLookupv2021(CType(CType(theTBDZone.GetIC(0), TBD.InternalCondition).GetInternalGain, TBD.InternalGain).activityID)

            theLitType = systemData.TopLitSideLit

            ' For side-lit zones, GlazingAltitude gets the X of the returned point and GlazingArea
            ' its Y. TotalDoorWidth counts only the high usage and vehicle doors.
            If theLitType = LitType.Side_Lit Then
                TotalDoorWidth = theProject.Building.GetTotalDoorWidth(theTBDZone, _notionHighUsageDoor, _notionVehicleAccessDoor, Nothing)
                Dim ZoneMinMaxAltutude As Point = theProject.Building.GetMinMaxZoneAltitude(theTBDZone)
                GlazingAltitude = ZoneMinMaxAltutude.X
                GlazingArea = ZoneMinMaxAltutude.Y
            End If

            ' First surface pass, which only sums areas: wall, door and roof totals, all taken
            ' from internal areas of type 1 surfaces.
            zSurfCounter = 0

            zSurf = theTBDZone.GetSurface(zSurfCounter)
            'loop through surfaces to get total door width on given facade and total roof area
            While zSurf IsNot Nothing
                tbdbe = zSurf.buildingElement
                Dim dbg As String = tbdbe.name
                'Find the total area of external wall
                If zSurf.type = 1 Then
                    ' Only surfaces that already carry the notional wall elements count, so this
                    ' relies on the earlier remapping. Surfaces with an inclination of 170 or more
                    ' are left out of the wall total.
                    If tbdbe Is _notionExtWall Or tbdbe Is _notionMetalCladWall Then
                        If zSurf.inclination < 170 Then
                            totalWallPlusGlazingArea += zSurf.internalArea
                        End If
                    End If
                End If
                'Find the total width of any doors on a facade
                If zSurf.type = 1 Then
                    ' NormalDoorWidth sums door internal areas over all three door types, not
                    ' widths, and is set against the wall area below.
                    If tbdbe Is _notionHighUsageDoor Or tbdbe Is _notionVehicleAccessDoor Or tbdbe Is _notionPedestrianDoor Then
                        NormalDoorWidth += zSurf.internalArea
                    End If
                End If
                'Find the total area of roof
                If zSurf.type = 1 Then
                    If tbdbe Is _notionRoof Or tbdbe Is _notionMetalCladRoof Then
                        totalRoofArea += zSurf.internalArea
                    End If
                End If
                zSurfCounter += 1
                zSurf = theTBDZone.GetSurface(zSurfCounter)
            End While
            ' Accumulates across zones, so the source set ends with the roof area of every zone
            ' that passed the skips.
            theSourceSet.RoofArea += totalRoofArea

            'quit adding glazing if there is no side lit glazing or top lit glazing
            WindowToWallRatio = 0
            ' Worked side-lit case: wall 100, doors 10, facade 20, TotalDoorWidth 4. Door share
            ' 10/110 ≈ 0.09, glazing width min(20×1.5, 0.4×110) − 10 = 20, facade 20 − 4 = 16,
            ' height 20/16 = 1.25, ratio 20/100 = 0.2.
            If theLitType = LitType.Side_Lit Then
                'calculate additional window to wall ratio
                'which happens to be equilvalent to fixed sill height if other criteria used for glazing design was to be applied
                'basic area based logic for natural lighting
                If totalWallPlusGlazingArea = 0 Then
                    WindowToWallRatio = 0 'zone has no external wall to put glazing on
                ElseIf facadeArea = 0 Then
                    ' With no facade length, the ratio is fixed at 0.4, giving a 0.04 frame share
                    ' and a 0.36 glass share, and GlazingHeight stays 0.
                    WindowToWallRatio = 0.4
                    SillHeight = WindowToWallRatio * sideLit_SC_Ratio
                    maintainedIll = WindowToWallRatio * sideLit_FC_Ratio
                ElseIf NormalDoorWidth / (totalWallPlusGlazingArea + NormalDoorWidth) >= 0.4 Then  'no glazing allowed more than 40 % wall dedicated to doors area
                    WindowToWallRatio = 0
                Else
                    WindowToWallRatio = MaxWindowToWallRatio
                    GlazingWidth = facadeArea * 1.5
                    ' Caps the glazing width at 40 % of wall plus door area, e.g. facade 40 gives
                    ' 60, which is more than 44, so the width becomes 44 − 10 = 34.
                    If GlazingWidth < (WindowToWallRatio * (NormalDoorWidth + totalWallPlusGlazingArea)) Then
                        GlazingWidth -= NormalDoorWidth
                    Else
                        GlazingWidth = (WindowToWallRatio * (NormalDoorWidth + totalWallPlusGlazingArea))
                        GlazingWidth -= NormalDoorWidth
                    End If
                    ' The high usage and vehicle door total is taken off the facade length only
                    ' when the zone has some door area.
                    If NormalDoorWidth <> 0 Then
                        facadeArea -= TotalDoorWidth
                    End If
                    ' A facade length that is zero or negative after the door deduction leaves the
                    ' zone without glazing.
                    If facadeArea > 0 Then
                        GlazingHeight = GlazingWidth / facadeArea
                        WindowToWallRatio = GlazingWidth / totalWallPlusGlazingArea
                        SillHeight = WindowToWallRatio * sideLit_SC_Ratio
                        maintainedIll = WindowToWallRatio * sideLit_FC_Ratio
                    Else
                        WindowToWallRatio = 0.0
                    End If
                    ' Near-zero ratios are set to exactly 0 so the zero test below skips the
                    ' glazing pass.
                    If WindowToWallRatio <= 0.0001 Then
                        WindowToWallRatio = 0.0
                    End If
                End If

            ElseIf theLitType = LitType.Roof_Lit Then
                ' Roof-lit zones get the fixed ratio without looking at the summed areas.
                SillHeight = Window2WallRatio * TopLit_SC_Ratio
                maintainedIll = Window2WallRatio * TopLit_FC_Ratio
                WindowToWallRatio = Window2WallRatio
            Else
                WindowToWallRatio = 0.0
                SillHeight = 0.0
                maintainedIll = 0.0
            End If
            'end glazing quitting logic
            'skip adding glazings if ratio is zero
            If Not WindowToWallRatio = 0 Then
                ' Second surface pass: adds a glass child and then a frame child to each
                ' qualifying wall (side-lit) or roof (roof-lit) surface.
                zSurfCounter = 0
                zSurf = theTBDZone.GetSurface(zSurfCounter)

                While zSurf IsNot Nothing

                    tbdbe = zSurf.buildingElement
                    Dim dbg As String = tbdbe.name
                    If theLitType = LitType.Side_Lit Then
                        If zSurf.type = 1 Then
                            If tbdbe Is _notionExtWall Or tbdbe Is _notionMetalCladWall Then
                                ' Surfaces of 0.05 or less internal area get no children.
                                If zSurf.inclination < 170 And zSurf.internalArea > 0.05 Then
                                    ' The glass child's area is the parent's internal area times
                                    ' the glass share, e.g. 0.18 × 20 = 3.6.
                                    newZoneSurfaceGlazing = zSurf.AddChildSurface(zSurf.internalArea * maintainedIll) 'adds a child / parent zone surface

                                    ' reduce existing room dimensions to account for window opening size
                                    Dim totalWindowArea As Single = zSurf.internalArea
                                    ' Each positive room surface loses part of the child's area in
                                    ' proportion to its share of the parent, e.g. room surfaces 12
                                    ' and 8 on a 20 parent lose 2.16 and 1.44 of a 3.6 child.
                                    Dim roomSurfCounter As Integer = 0
                                    Dim theRoomSurface As RoomSurface = zSurf.GetRoomSurface(roomSurfCounter)
                                    While theRoomSurface IsNot Nothing
                                        If theRoomSurface.area > 0 Then
                                            theRoomSurface.area -= newZoneSurfaceGlazing.internalArea * (theRoomSurface.area / totalWindowArea)
                                        End If
                                        roomSurfCounter += 1
                                        theRoomSurface = zSurf.GetRoomSurface(roomSurfCounter)
                                    End While
                                    If zSurf.inclination = 90 Then
                                        newZoneSurfaceGlazing.buildingElement = _notionSideLitGlazing
                                    Else

                                        newZoneSurfaceGlazing.buildingElement = _notionSideLitGlazing
                                    End If
                                    ' Example: GlazingArea 0, GlazingAltitude 3.5, height 1.25.
                                    ' Since 3.5 > 2.35, the window is centred at 1.725 with range
                                    ' 1.25. If there is less headroom but the altitude span still
                                    ' exceeds the height, only the range is set.
                                    If GlazingAltitude > GlazingArea + 1.1 + GlazingHeight Then
                                        newZoneSurfaceGlazing.altitude = GlazingArea + 1.1 + GlazingHeight / 2
                                        newZoneSurfaceGlazing.altitudeRange = GlazingHeight
                                    ElseIf GlazingAltitude - GlazingArea > GlazingHeight Then
                                        newZoneSurfaceGlazing.altitudeRange = GlazingHeight
                                    End If

                                    ' The frame child is sized from zSurf.internalArea as read
                                    ' after the glass child was added, times the frame share.
                                    newZoneSurfaceGlazing = zSurf.AddChildSurface(zSurf.internalArea * SillHeight) 'adds a child / parent zone surface

                                    totalWindowArea = zSurf.internalArea
                                    roomSurfCounter = 0
                                    theRoomSurface = zSurf.GetRoomSurface(roomSurfCounter)
                                    While theRoomSurface IsNot Nothing
                                        If theRoomSurface.area > 0 Then
                                            theRoomSurface.area -= newZoneSurfaceGlazing.internalArea * (theRoomSurface.area / totalWindowArea)
                                        End If
                                        roomSurfCounter += 1
                                        theRoomSurface = zSurf.GetRoomSurface(roomSurfCounter)
                                    End While
                                    ' The frame gets the same altitude placement as the glass
                                    ' above it.
                                    newZoneSurfaceGlazing.buildingElement = _notionFrame
                                    If GlazingAltitude > GlazingArea + 1.1 + GlazingHeight Then
                                        newZoneSurfaceGlazing.altitude = GlazingArea + 1.1 + GlazingHeight / 2
                                        newZoneSurfaceGlazing.altitudeRange = GlazingHeight
                                    ElseIf GlazingAltitude - GlazingArea > GlazingHeight Then
                                        newZoneSurfaceGlazing.altitudeRange = GlazingHeight
                                    End If
                                End If
                            End If
                        End If
                    ElseIf theLitType = LitType.Roof_Lit Then
                        If zSurf.type = 1 Then
                            If tbdbe Is _notionRoof Or tbdbe Is _notionMetalCladRoof Then
                                ' The roof-lit branch mirrors the wall branch but sets no altitude
                                ' on either child.
                                If zSurf.internalArea > 0.05 Then

                                    ' Glass child at the glass share of the roof's internal area,
                                    ' e.g. 0.102 × 50 = 5.1.
                                    newZoneSurfaceGlazing = zSurf.AddChildSurface(zSurf.internalArea * maintainedIll)
                                    Dim totalWindowArea As Single = zSurf.internalArea
                                    Dim roomSurfCounter As Integer = 0
                                    Dim theRoomSurface As RoomSurface = zSurf.GetRoomSurface(roomSurfCounter)
                                    While theRoomSurface IsNot Nothing
                                        If theRoomSurface.area > 0 Then
                                            theRoomSurface.area -= newZoneSurfaceGlazing.internalArea * (theRoomSurface.area / totalWindowArea)
                                        End If
                                        roomSurfCounter += 1
                                        theRoomSurface = zSurf.GetRoomSurface(roomSurfCounter)
                                    End While
                                    ' Both branches assign the same roof-lit glazing element
                                    ' whatever the inclination.
                                    If newZoneSurfaceGlazing.inclination = 0 Then
                                        newZoneSurfaceGlazing.buildingElement = _notionRoofLitGlazing
                                    Else
                                        newZoneSurfaceGlazing.buildingElement = _notionRoofLitGlazing
                                    End If

                                    ' Frame child, sized from the roof's internal area as read
                                    ' after the glass child, times 0.018.
                                    newZoneSurfaceGlazing = zSurf.AddChildSurface(zSurf.internalArea * SillHeight)
                                    totalWindowArea = zSurf.internalArea
                                    roomSurfCounter = 0
                                    theRoomSurface = zSurf.GetRoomSurface(roomSurfCounter)
                                    While theRoomSurface IsNot Nothing
                                        If theRoomSurface.area > 0 Then
                                            theRoomSurface.area -= newZoneSurfaceGlazing.internalArea * (theRoomSurface.area / totalWindowArea)
                                        End If
                                        roomSurfCounter += 1
                                        theRoomSurface = zSurf.GetRoomSurface(roomSurfCounter)
                                    End While
                                    newZoneSurfaceGlazing.buildingElement = _notionFrame
                                End If
                            End If
                        End If


                    End If

                    ' Surfaces are re-read by index, so children added to this zone are reached
                    ' only if GetSurface returns them at later indices.
                    zSurfCounter += 1
                    zSurf = theTBDZone.GetSurface(zSurfCounter)
                End While

            End If
            zsCounter += 1
        End While


    End Sub

    ''' <summary>
    ''' Walks every zone and its surfaces in index order, computing the zone's metal-cladding test
    ''' and each surface's element name without assigning anything.
    ''' </summary>
    Private Sub SetupNotionalGeometryExceptWindows(ByRef theBuilding As TBD.Building, theProject As Project)
        Dim zCounter As Integer
        Dim zsCounter As Integer = 0
        Dim theTBDZone As TBD.zone
        Dim zSurf As zoneSurface
        Dim tbdbe As TBD.buildingElement

        While theBuilding.GetZone(zCounter) IsNot Nothing
            theTBDZone = theBuilding.GetZone(zCounter)

            Dim activityIsMetalClad = TBDBuildingElementHelpers.DoesActivityRequireMetalCladdingZONE(theProject, theTBDZone)

            zsCounter = 0
            While theTBDZone.GetSurface(zsCounter) IsNot Nothing
                zSurf = theTBDZone.GetSurface(zsCounter)

                tbdbe = zSurf.buildingElement
                Dim tbdConsName = tbdbe.name

                zsCounter += 1
            End While  'end surface loop

            zCounter += 1
        End While  'end zone loop

    End Sub

    ''' <summary>
    ''' Deletes old window pane and frame surfaces, folding their area into the parent surface, and
    ''' gives every other type 1 surface, apart from the notional doors and exposed floor, a
    ''' notional wall or roof element.
    ''' </summary>
    Private Sub LoopThroughZonesAndRemoveGlazingAndChangeWallAndRoofConstructions(ByRef theBuilding As TBD.Building, theProject As Project)
        Dim zCounter As Integer
        Dim zsCounter As Integer = 0
        Dim theTBDZone As TBD.zone
        Dim zSurf As zoneSurface
        Dim tbdbe As TBD.buildingElement

        Dim tbdDoorFrameParentSurface As RoomSurface = Nothing

        ' The surface counter advances only on the non-window branch, so after a deletion the same
        ' index is read again.
        While theBuilding.GetZone(zCounter) IsNot Nothing
            theTBDZone = theBuilding.GetZone(zCounter)

            ' Evaluated once per zone and reused for every surface in that zone.
            Dim IsMetalClad = TBDBuildingElementHelpers.DoesActivityRequireMetalCladdingZONE(theProject, theTBDZone)

            zsCounter = 0
            While theTBDZone.GetSurface(zsCounter) IsNot Nothing
                zSurf = theTBDZone.GetSurface(zsCounter)

                tbdbe = zSurf.buildingElement
                ' The test below matches type 1 surfaces whose element name ends in "-pane" or
                ' "-frame", excluding the notional doors and exposed floor.
                Dim tbdConsName = tbdbe.name

                'delete window and set parent unless surface has no frame
                If (((Right(tbdConsName, 5) = "-pane") Or (Right(tbdConsName, 6) = "-frame")) And (zSurf.type = 1)) AndAlso Not tbdbe Is _notionHighUsageDoor AndAlso Not tbdbe Is _notionVehicleAccessDoor AndAlso Not tbdbe Is _notionPedestrianDoor AndAlso Not tbdbe Is _notionExposedFloor Then
                    'delete window unless surface has no frame
                    'note current limits to 1 room surface per zone surface - can't run against models which use polygon representation of large windows spanning mullions
                    If zSurf.GetRoomSurface(0).parentSurface IsNot Nothing Then
                        ' Only the first room surface's parent is consulted.
                        tbdDoorFrameParentSurface = zSurf.GetRoomSurface(0).parentSurface
                        'adds area of old zone surface frame to the parent zone surface frame as the old window is deleted
                        If tbdDoorFrameParentSurface IsNot Nothing Then
                            ' The parent gets the deleted surface's area on its zone surface and
                            ' its internal area on the room surface, so the total opaque area is
                            ' kept.
                            tbdDoorFrameParentSurface.zoneSurface.area = tbdDoorFrameParentSurface.zoneSurface.area + zSurf.area
                            tbdDoorFrameParentSurface.area = tbdDoorFrameParentSurface.area + zSurf.internalArea
                            zSurf = Nothing
                            ' Without an increment, the next surface is read at this same index.
                            theTBDZone.DeleteSurface(zsCounter)
                        Else
                            zsCounter += 1
                        End If
                    Else
                        ' fenestration surface has no frame
                        'normal constructions for wall or roof
                        SetWallOrRoofConstruction(theProject, IsMetalClad, zSurf)

                    End If

                Else
                    ' When a framed window had no parent, its element was replaced by a notional
                    ' wall or roof whose name lacks the "-pane"/"-frame" suffix. On the re-read of
                    ' the same index it lands here and the counter moves on.
                    If (zSurf.type = 1) Then
                        If Not tbdbe Is _notionHighUsageDoor And Not tbdbe Is _notionVehicleAccessDoor And Not tbdbe Is _notionPedestrianDoor And Not tbdbe Is _notionExposedFloor Then
                            'normal constructions for wall or roof
                            SetWallOrRoofConstruction(theProject, IsMetalClad, zSurf)
                        End If
                    End If

                    ' Reached for every surface that is not a pane or frame, including doors and
                    ' non-type 1 surfaces.
                    zsCounter += 1

                End If

            End While  'end surface loop
            zCounter += 1
        End While  'end zone loop

    End Sub

    ''' <summary>
    ''' Chooses wall or roof purely by inclination and metal cladding, e.g. inclination 90 without
    ''' cladding gets _notionExtWall, and 0 with cladding gets _notionMetalCladRoof.
    ''' </summary>
    Private Sub SetWallOrRoofConstruction(theProject As Project, isMetalClad As Boolean, ByRef tbdSurface As zoneSurface)

        Dim IsTopLit As Boolean = False

        ' Both top-lit branches below assign the same element, so this result does not change
        ' which element the surface gets.
        IsTopLit = TBDBuildingElementHelpers.isActivityTopLit(theProject, tbdSurface)

        ' Inclinations of 70 and above count as walls, and anything lower gets a roof element.
        If tbdSurface.inclination >= 70 Then
            If (isMetalClad) Then
                If IsTopLit Then
                    tbdSurface.buildingElement = _notionMetalCladWall
                Else
                    tbdSurface.buildingElement = _notionMetalCladWall
                End If
            Else
                If (IsTopLit) Then
                    tbdSurface.buildingElement = _notionExtWall
                Else
                    tbdSurface.buildingElement = _notionExtWall
                End If
            End If
        Else
            If (isMetalClad) Then
                If (IsTopLit) Then
                    tbdSurface.buildingElement = _notionMetalCladRoof
                Else
                    tbdSurface.buildingElement = _notionMetalCladRoof
                End If
            Else
                If IsTopLit Then
                    tbdSurface.buildingElement = _notionRoof
                Else
                    tbdSurface.buildingElement = _notionRoof
                End If
            End If
        End If

    End Sub


    ''' <summary>
    ''' Maps each existing building element to a notional one by the type recorded for its GUID in
    ''' the source set, re-pointing the surfaces that use it.
    ''' </summary>
    Private Sub MakeGlobalBuildingElementChangesToGeometry(ByRef theBuilding As TBD.Building, theProject As Project, theSourceSet As SourceSet)

        Dim tbdbeCounter As Integer = 0
        Dim theTBDBuildElement As TBD.buildingElement

        While theBuilding.GetBuildingElement(tbdbeCounter) IsNot Nothing
            theTBDBuildElement = theBuilding.GetBuildingElement(tbdbeCounter)

            ' The lookup is by GUID, so an element with no source-set entry is left unchanged.
            Dim tbdBE As BuildingElement = theSourceSet.BEByGUID(theTBDBuildElement.GUID)

            ' Jumps to the counter increment so the loop still moves to the next element.
            If tbdBE Is Nothing Then
                'Number of excluded building elements (ignored zones) can be 0,1,N
                'GUID possiblities are none, or (0,1,N)
                GoTo NextBuildingElement
            End If

            ' Types not listed here keep their current element on every surface.
            Select Case tbdBE.BEType
                Case BuildingElementType.HighUsageEntranceDoors
                    TBDBuildingElementHelpers.ChangeBEAssignedToExposedSurfaces(theTBDBuildElement, _notionHighUsageDoor)
                Case BuildingElementType.PedestrianDoors
                    TBDBuildingElementHelpers.ChangeBEAssignedToExposedSurfaces(theTBDBuildElement, _notionPedestrianDoor)
                Case BuildingElementType.VehicleAccessDoors
                    TBDBuildingElementHelpers.ChangeBEAssignedToExposedSurfaces(theTBDBuildElement, _notionVehicleAccessDoor)
                Case BuildingElementType.ExposedAndGroundFloors
                    ' Exposed and ground surfaces are passed matching pairs of notional elements,
                    ' so only exposed versus ground decides the result.
                    TBDBuildingElementHelpers.ChangeBEAssignedToExposedOrGroundSurfaces(theProject, theTBDBuildElement, _notionExposedFloor, _notionExposedFloor, _notionGroundFloor, _notionGroundFloor)
                Case BuildingElementType.InternalFloors
                    TBDBuildingElementHelpers.ChangeBEAssignedToInternalSurfaces(theTBDBuildElement, _notionIntFloorCeiling)
                Case BuildingElementType.InternalWalls
                    TBDBuildingElementHelpers.ChangeBEAssignedToInternalSurfaces(theTBDBuildElement, _notionIntWall)
                Case BuildingElementType.CurtainWalling
                    ' Curtain walling becomes a notional metal or plain wall, chosen by the
                    ' surface's activity.
                    RemoveCurtainWallingFromExposedSurfaces(theProject, theTBDBuildElement, _notionMetalCladWall, _notionMetalCladWall, _notionExtWall, _notionExtWall)
            End Select
NextBuildingElement:
            tbdbeCounter += 1
        End While
    End Sub
    ''' <summary>
    ''' Creates the fourteen notional elements in the building and stores them in the fields that
    ''' every other method compares against by reference.
    ''' </summary>
    Private Sub SetupNotionalBuildingElements(theBuilding As TBD.Building, conDict As System.Collections.Concurrent.ConcurrentDictionary(Of String, TCD.Construction))

        ' A missing dictionary stops the run here, before any element is created.
        If conDict Is Nothing Then Throw New Exception("The Notional Constructions S6 2022 Folder could not be found in the given TCD file")

        ' Each lookup uses the dictionary indexer, so a name absent from the dictionary throws
        ' KeyNotFoundException and leaves the later fields unset.
        _notionGroundFloor = TBDHelpers.GenerateNewBE(theBuilding, "Notional S6 Ground Floor", RGB(64, 128, 128), TBD.BuildingElementType.SLABONGRADE, conDict("Notional S6 Ground Floor"))
        _notionExposedFloor = TBDHelpers.GenerateNewBE(theBuilding, "Notional S6 Exposed Floor", RGB(128, 255, 255), TBD.BuildingElementType.EXPOSEDFLOOR, conDict("Notional S6 Exposed Floor"))
        _notionExtWall = TBDHelpers.GenerateNewBE(theBuilding, "Notional S6 External Wall", RGB(255, 180, 0), TBD.BuildingElementType.EXTERNALWALL, conDict("Notional S6 External Wall"))
        _notionMetalCladWall = TBDHelpers.GenerateNewBE(theBuilding, "Notional S6 External Wall Metal", RGB(255, 180, 0), TBD.BuildingElementType.EXTERNALWALL, conDict("Notional S6 External Wall Metal"))
        _notionIntFloorCeiling = TBDHelpers.GenerateNewBE(theBuilding, "Notional S6 Internal Floor/Ceiling", RGB(128, 255, 255), TBD.BuildingElementType.INTERNALFLOOR, conDict("Notional S6 Internal Floor/Ceiling"))
        _notionIntWall = TBDHelpers.GenerateNewBE(theBuilding, "Notional S6 Internal Wall", RGB(125, 125, 125), TBD.BuildingElementType.INTERNALWALL, conDict("Notional S6 Internal Wall"))
        _notionHighUsageDoor = TBDHelpers.GenerateNewBE(theBuilding, "Notional S6 High Usage Door", RGB(120, 120, 60), TBD.BuildingElementType.DOORELEMENT, conDict("Notional S6 High Usage Door"))
        _notionRoof = TBDHelpers.GenerateNewBE(theBuilding, "Notional S6 Roof", RGB(255, 128, 128), TBD.BuildingElementType.ROOFELEMENT, conDict("Notional S6 Roof"))
        _notionMetalCladRoof = TBDHelpers.GenerateNewBE(theBuilding, "Notional S6 Roof Metal", RGB(255, 128, 128), TBD.BuildingElementType.ROOFELEMENT, conDict("Notional S6 Roof Metal"))
        _notionVehicleAccessDoor = TBDHelpers.GenerateNewBE(theBuilding, "Notional S6 Vehicle Door", RGB(120, 120, 60), TBD.BuildingElementType.DOORELEMENT, conDict("Notional S6 Vehicle Door"))
        _notionSideLitGlazing = TBDHelpers.GenerateNewBE(theBuilding, "Notional S6 Side Lit Glazing", RGB(0, 0, 255), TBD.BuildingElementType.GLAZING, conDict("Notional S6 Side Lit Glazing"))
        _notionRoofLitGlazing = TBDHelpers.GenerateNewBE(theBuilding, "Notional S6 Top Lit Glazing", RGB(0, 0, 255), TBD.BuildingElementType.ROOFLIGHT, conDict("Notional S6 Top Lit Glazing"))
        _notionPedestrianDoor = TBDHelpers.GenerateNewBE(theBuilding, "Notional S6 Pedestrian Door", RGB(120, 120, 60), TBD.BuildingElementType.DOORELEMENT, conDict("Notional S6 Pedestrian Door"))
        _notionFrame = TBDHelpers.GenerateNewBE(theBuilding, "Notional S6 Frame", RGB(125, 125, 125), TBD.BuildingElementType.FRAMEELEMENT, conDict("Notional S6 Frame"))

    End Sub
    ''' <summary>
    ''' Re-points type 1 surfaces of a curtain walling element to a wall chosen by the surface's
    ''' metal-cladding and top-lit tests. The top-lit parameters receive the same elements as the
    ''' plain ones from the caller.
    ''' </summary>
    Private Sub RemoveCurtainWallingFromExposedSurfaces(theProject As Project, tbdBE As TBD.buildingElement, replacementMetalCladWall As TBD.buildingElement, replacementTopLitMetalCladWall As TBD.buildingElement, replacementWall As TBD.buildingElement, replacementTopLitWall As TBD.buildingElement)

        Dim surf As zoneSurface
        Dim surfCount As Integer = 1

        ' Indexing here starts at 1. The loop ends when zoneSurfaces returns Nothing at the
        ' current index.
        While tbdBE.zoneSurfaces(surfCount) IsNot Nothing
            surf = tbdBE.zoneSurfaces(surfCount)
            If surf.type = 1 Then
                If TBDBuildingElementHelpers.DoesActivityRequireMetalCladdingSURFACE(theProject, surf) Then
                    If TBDBuildingElementHelpers.isActivityTopLit(theProject, surf) Then
                        surf.buildingElement = replacementTopLitMetalCladWall
                    Else
                        surf.buildingElement = replacementMetalCladWall
                    End If
                Else
                    If TBDBuildingElementHelpers.isActivityTopLit(theProject, surf) Then
                        surf.buildingElement = replacementTopLitWall
                    Else
                        surf.buildingElement = replacementWall
                    End If
                End If
            Else
                ' The counter advances only past surfaces that are not type 1, so progress at a
                ' type 1 surface depends on the reassignment changing what zoneSurfaces(surfCount)
                ' returns.
                surfCount += 1
            End If
        End While


    End Sub


End Class

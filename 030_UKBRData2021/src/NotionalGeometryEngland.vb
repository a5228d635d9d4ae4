Imports System.Windows.Forms
Imports System.Drawing
Imports TPDx2021
Imports TBD

''' <summary>
''' Reference-building geometry for England: notional constructions, no actual glazing, and standard
''' windows or rooflights with frames added per zone according to daylighting type.
''' </summary>
Public Class NotionalGeometryEngland
    Implements INotionalGeometry

    ''' <summary>
    ''' All these stay Nothing until SetupNotionalBuildingElements runs. Later steps match surfaces
    ''' against these exact instances with Is, not by name.
    ''' </summary>
    Private _notionGroundFloor As TBD.buildingElement = Nothing 'the BE in the TBD file that relates to the notional ground floor construction
    Private _notionTopLitGroundFloor As TBD.buildingElement = Nothing 'the BE in the TBD file that relates to the notional top lit ground floor construction
    Private _notionFloor As TBD.buildingElement = Nothing 'the BE in the TBD file that relates to the notional exposed floor construction
    Private _notionTopLitFloor As TBD.buildingElement = Nothing 'the BE in the TBD file that relates to the notional exposed top lit floor construction
    Private _notionExtWall As TBD.buildingElement = Nothing 'the BE in the TBD file that relates to the notional wall 1 construction
    Private _notionTopLitExtWall As TBD.buildingElement = Nothing 'the BE in the TBD file that relates to the notional top lit wall 1 construction
    Private _notionMetalCladWall As TBD.buildingElement = Nothing 'the BE in the TBD file that relates to the notional wall 2 construction
    Private _notionTopLitMetalCladWall As TBD.buildingElement = Nothing 'the BE in the TBD file that relates to the notional top lit wall 2 construction
    Private _notionFrame As TBD.buildingElement = Nothing 'the BE in the TBD file that relates to the notional frame construction
    Private _notionIntFloor As TBD.buildingElement = Nothing 'the BE in the TBD file that relates to the notional floor/ceiling construction
    Private _notionIntWall As TBD.buildingElement = Nothing 'the BE in the TBD file that relates to the notional partition construction
    Private _notionPedestrianDoor As TBD.buildingElement = Nothing 'the BE in the TBD file that relates to the notional personnel door construction
    Private _notionRoof As TBD.buildingElement = Nothing 'the BE in the TBD file that relates to the notional roof 1 construction
    Private _notionTopLitRoof As TBD.buildingElement = Nothing 'the BE in the TBD file that relates to the notional top lit roof 1 construction
    Private _notionMetalCladRoof As TBD.buildingElement = Nothing 'the BE in the TBD file that relates to the notional roof 2 construction
    Private _notionTopLitMetalCladRoof As TBD.buildingElement = Nothing 'the BE in the TBD file that relates to the notional top lit roof 2 construction
    Private _notionSideLitGlazing As TBD.buildingElement = Nothing 'the BE in the TBD file that relates to the notional vertical side lit glazing construction
    Private _notionSideLitGlazingPitched As TBD.buildingElement = Nothing 'the BE in the TBD file that relates to the notional pitched side lit glazing construction
    Private _notionRoofLitGlazingFlat As TBD.buildingElement = Nothing 'the BE in the TBD file that relates to the notional flat top lit glazing construction
    Private _notionRoofLitGlazingPitched As TBD.buildingElement = Nothing 'the BE in the TBD file that relates to the notional pitched top lit glazing construction
    Private _notionVehicleAccessDoor As TBD.buildingElement = Nothing 'the BE in the TBD file that relates to the notional vehicle access door construction

    'export of construction forms
    Private _ConstructionList As New List(Of String) From {"Notional Exposed Floor",
                                                                "Notional External Wall 1",
                                                                "Notional External Wall 2",
                                                                "Notional Frame",
                                                                "Notional Ground Floor",
                                                                "Notional Internal Floor/Ceiling",
                                                                "Notional Internal Partition",
                                                                "Notional Pedestrian Door",
                                                                "Notional Roof 1",
                                                                "Notional Roof 2",
                                                                "Notional Side-Lit Glazing Pitched",
                                                                "Notional Side-Lit Glazing Vertical",
                                                                "Notional Top-Lit Exposed Floor",
                                                                "Notional Top-Lit External Wall 1",
                                                                "Notional Top-Lit External Wall 2",
                                                                "Notional Top-Lit Glazing Flat",
                                                                "Notional Top-Lit Glazing Pitched",
                                                                "Notional Top-Lit Ground Floor",
                                                                "Notional Top-Lit Roof 1",
                                                                "Notional Top-Lit Roof 2",
                                                                "Notional Vehicle Access Door"}

    ''' <summary>
    ''' Returns the same list instance, so callers share it. Its names must match the keys read in
    ''' SetupNotionalBuildingElements.
    ''' </summary>
    Public ReadOnly Property ConstructionList As List(Of String) Implements INotionalGeometry.ConstructionList
        Get
            Return _ConstructionList
        End Get
    End Property

    ''' <summary>
    ''' Builds the notional geometry in place in theBuilding, and resets and refills
    ''' theSourceSet.RoofArea. Side-lit, roof-lit and unlit zones each follow their own glazing
    ''' rule.
    ''' </summary>
    Public Sub UpdateTBDGeometry(ByRef theBuilding As TBD.Building, theProject As Project, theSourceSet As SourceSet) Implements INotionalGeometry.UpdateTBDGeometry
        'build up the TBD file
        Dim theZone As TPDx2021.Zone = Nothing
        ' Order matters here. The notional elements must exist before the global and per-zone
        ' swaps, and both swaps must finish before the passes below compare surfaces by identity
        ' against those elements.
        SetupNotionalBuildingElements(theBuilding, theProject.Building.NotionalConstructionsDict)
        MakeGlobalBuildingElementChangesToGeometry(theBuilding, theProject, theSourceSet)
        LoopThroughZonesAndRemoveGlazingAndChangeWallAndRoofConstructions(theBuilding, theProject)

        Dim theZ As TBD.zone
        Dim z As Integer
        Dim surfaceIndex As Integer
        Dim theSurface As TBD.zoneSurface
        Dim theChildSurface As TBD.zoneSurface
        Dim theLitType As LitType

        ' Each pair sums to 1, so frame plus glazing fill the whole opening.
        Dim sideLitFrameRatio As Single = 0.1F 'share of the side lit opening taken by the frame
        Dim sideLitGlazingRatio As Single = 0.9F 'share of the side lit opening taken by the glazing
        Dim roofLitFrameRatio As Single = 0.15F 'share of the rooflight opening taken by the frame
        Dim roofLitGlazingRatio As Single = 0.85F 'share of the rooflight opening taken by the glazing

        Dim cappedWallGlazingRatio As Single

        ' The rooflight opening is 12% of each roof surface; side-lit glazing is capped at 40% of
        ' wall plus door area.
        Dim notionalRoofLightRatio As Single = 0.12F
        Dim fullNotionalWallGlazing As Single = 0.4

        Dim internalAreaDoorsWallHeight As Single

        z = 0
        'set the total roof area for the rooflight calculation - it is defined here to avoid the need to import
        'the roof area from TPD, but it does requires that we use the total roof (as opposed to the warranted roof area)
        theSourceSet.RoofArea = 0

        While theBuilding.GetZone(z) IsNot Nothing
            theZ = theBuilding.GetZone(z)

            ' Zones that are not imported get no glazing and add no roof area.
            If theSourceSet.Building.ZoneOKToImport(theZ) = False Then
                z = z + 1
                Continue While
            End If

            theZone = theProject.Building.TPDxSource.ZoneByGUID(theZ.GUID)
            'Zone Activity Specification
            Dim totalExtDoorAreaInZone As Single = 0.0F
            Dim facadeAreaTotal As Single = 0.0F
            Dim totalDoorWidth As Single = 0.0F
            Dim notionWallGlazHgt As Single = 0.0F
            Dim notionalSkylightToHoleSizeRatio As Single = 0.0F 'glazing share of the surface
            Dim notionalGlazingUnderRoof As Single = 0.0F 'frame share of the surface
            ' Only side-lit zones overwrite these values; roof-lit zones never read them.
            Dim maxAlt As Single = -99999.0F 'initialise to large and small values
            Dim minAlt As Single = 99999.0F

            'get the lighting type (side-/roof-/unlit) and metal cladding of the type of activity in the zone - introduced 130607
            Dim theActivity As HelperClasses.ActivityData = Nothing

            'Get Zone Activities
            Dim isZoneEightyPercentHeatedOnly As Boolean = theProject.IsTPDxZoneHeatedOnly(theZone)
            Dim isZoneEightyPercentHeatedAndNatVent As Boolean = theProject.IsTPDxZoneHeatedAndNatVent(theZone)

            ' Zones without a system get no notional glazing and add nothing to the roof area.
            If theZone.System IsNot Nothing Then 'hvacSystem = nothing when there are no hvacsystem input into engine
                ' The zone's facade length is the length the side-lit band runs along.
                internalAreaDoorsWallHeight = theZ.facadeLength

                'the activity is taken from the internal condition of the TBD zone
                theActivity = Project.ActivityLookupv2021(theZ.GetIC(0).GetInternalGain().activityID)
                theLitType = theActivity.TopLitSideLit
                Dim isActivityMetalClad As Boolean = theActivity.isMetalClad

                If theLitType = LitType.Side_Lit Then 'Calculate total door width and the altitude range of the zone
                    totalDoorWidth = theProject.Building.GetTotalDoorWidth(theZ, _notionPedestrianDoor, _notionVehicleAccessDoor, Nothing)

                    ' Point holds integers, so the altitude range comes back as whole numbers. X
                    ' is the maximum and Y the minimum.
                    Dim zoneMinMaxAltitude As Point = theProject.Building.GetMinMaxZoneAltitude(theZ)
                    maxAlt = zoneMinMaxAltitude.X
                    minAlt = zoneMinMaxAltitude.Y
                End If

                Dim totalFloorArea As Single = 0

                'calculate the total surface area of the external wall in the zone (facade area)
                surfaceIndex = 0
                ' These identity tests only match once the earlier steps have swapped the
                ' constructions for the notional elements.
                theSurface = theZ.GetSurface(surfaceIndex)

                While theSurface IsNot Nothing
                    Dim surfElement As TBD.buildingElement = theSurface.buildingElement
                    Dim beName As String = surfElement.name
                    ' Surfaces at 170° or more are left out. The glazing pass uses the same test,
                    ' so keep both tests in step, or the ratio will be spread over a different set
                    ' of walls.
                    If theSurface.type = TBD.SurfaceType.tbdExposed And
                        ((surfElement Is _notionExtWall Or
                        surfElement Is _notionMetalCladWall Or
                        surfElement Is _notionTopLitExtWall Or
                        surfElement Is _notionTopLitMetalCladWall) And theSurface.inclination < 170) Then
                        facadeAreaTotal = facadeAreaTotal + theSurface.internalArea
                    End If

                    'calculate the total exposed door area in the Activity Zone
                    If theSurface.type = TBD.SurfaceType.tbdExposed And
                        (surfElement Is _notionPedestrianDoor Or
                        surfElement Is _notionVehicleAccessDoor) Then
                        totalExtDoorAreaInZone = totalExtDoorAreaInZone + theSurface.internalArea
                    End If

                    'get total roof area in zone
                    If theSurface.type = TBD.SurfaceType.tbdExposed And
                        (surfElement Is _notionRoof Or
                        surfElement Is _notionMetalCladRoof Or
                        surfElement Is _notionTopLitRoof Or
                        surfElement Is _notionTopLitMetalCladRoof) Then
                        totalFloorArea = totalFloorArea + theSurface.internalArea
                    End If

                    surfaceIndex += 1
                    theSurface = theZ.GetSurface(surfaceIndex)
                End While

                'calculate the total roof area in the warranting
                theSourceSet.RoofArea += totalFloorArea

                Dim notionWallGlazArea As Single = 0

                cappedWallGlazingRatio = 0.0F
                If theLitType = LitType.Side_Lit Then
                    If facadeAreaTotal <> 0 Then 'avoid divide by 0
                        If internalAreaDoorsWallHeight <> 0.0 Then 'avoid divide by 0
                            ' Doors count together with walls here. For example, 30 m² of door
                            ' against 40 m² of wall gives 0.43, so the zone gets no side-lit
                            ' glazing.
                            If totalExtDoorAreaInZone / (facadeAreaTotal + totalExtDoorAreaInZone) >= 0.4 Then
                                cappedWallGlazingRatio = 0.0F 'Remove all Daylight as ratio of door to (wall+door) is >= 40%
                            Else
                                cappedWallGlazingRatio = fullNotionalWallGlazing

                                ' Worked example: facade length 20 m, wall area 60 m², door area 4
                                ' m², door width 2 m. The 1.5 m band gives 30 m², which is above
                                ' the cap of 0.4×64 = 25.6 m², so the glazing is 25.6 − 4 = 21.6
                                ' m². Over 20 − 2 = 18 m that is 1.2 m high, and its ratio to wall
                                ' area is 21.6/60 = 0.36.
                                notionWallGlazArea = internalAreaDoorsWallHeight * 1.5 'Width*FloorHeight = Vertical Area of glazing
                                If notionWallGlazArea < cappedWallGlazingRatio * (totalExtDoorAreaInZone + facadeAreaTotal) Then 'If Glazing Area is less than 40% of Window+Walltotal
                                    ' Door area is taken out of the glazing allowance in both
                                    ' branches, so doors and glazing together never exceed the
                                    ' cap.
                                    notionWallGlazArea -= totalExtDoorAreaInZone
                                Else
                                    'Notional Glazing is 40% Max of Walls+Window
                                    notionWallGlazArea = cappedWallGlazingRatio * (totalExtDoorAreaInZone + facadeAreaTotal)
                                    notionWallGlazArea -= totalExtDoorAreaInZone
                                End If
                                'calculate the width of the notional glazing - the glazing length might be longer than the zone metal cladding length due to the door length adjustment

                                If totalExtDoorAreaInZone <> 0 Then
                                    ' Removing the door width means the glazing height is worked
                                    ' out over the wall length left after the doors.
                                    internalAreaDoorsWallHeight = internalAreaDoorsWallHeight - totalDoorWidth
                                End If
                                ' end adjustment

                                If internalAreaDoorsWallHeight > 0 Then
                                    notionWallGlazHgt = notionWallGlazArea / internalAreaDoorsWallHeight
                                    ' The ratio is taken against wall area alone, without doors,
                                    ' because the children below are sized from wall surfaces
                                    ' only.
                                    cappedWallGlazingRatio = notionWallGlazArea / facadeAreaTotal

                                    notionalGlazingUnderRoof = cappedWallGlazingRatio * sideLitFrameRatio
                                    notionalSkylightToHoleSizeRatio = cappedWallGlazingRatio * sideLitGlazingRatio
                                Else
                                    cappedWallGlazingRatio = 0.0F 'set daylight area to 0 if Glazing isn't valid.
                                End If

                                ' Ratios at or below 0.0001 count as none, which skips the glazing
                                ' pass below.
                                If cappedWallGlazingRatio <= 0.0001 Then
                                    cappedWallGlazingRatio = 0.0F
                                End If
                            End If
                        Else
                            ' A facade with area but zero length falls back to the full 40%, split
                            ' into 0.04 frame and 0.36 glazing. On this path notionWallGlazHgt
                            ' stays 0.
                            cappedWallGlazingRatio = 0.4F
                            notionalGlazingUnderRoof = cappedWallGlazingRatio * sideLitFrameRatio
                            notionalSkylightToHoleSizeRatio = cappedWallGlazingRatio * sideLitGlazingRatio
                        End If
                    Else
                        cappedWallGlazingRatio = 0.0F
                    End If
                ElseIf theLitType = LitType.Roof_Lit Then
                    'add a planar surface for the top lit glazing
                    'add a sub-surface for the glazing - to be the correct type
                    notionalGlazingUnderRoof = notionalRoofLightRatio * roofLitFrameRatio 'frame ratio 15% of 12%
                    notionalSkylightToHoleSizeRatio = notionalRoofLightRatio * roofLitGlazingRatio '85% of 12%

                    cappedWallGlazingRatio = notionalRoofLightRatio
                Else
                    cappedWallGlazingRatio = 0.0F
                    notionalGlazingUnderRoof = 0.0F
                    notionalSkylightToHoleSizeRatio = 0.0F
                    'zone has no glazing if Unlit
                End If

                ' Unlit zones, and zones whose ratio ended at zero, get no child surfaces.
                If cappedWallGlazingRatio <> 0.0F Then 'consider the notional zone in isolation
                    surfaceIndex = 0
                    theSurface = theZ.GetSurface(surfaceIndex)
                    While theSurface IsNot Nothing
                        Dim surfElement As TBD.buildingElement = theSurface.buildingElement
                        Dim beName As String = surfElement.name
                        Dim toplitGlA As Single
                        Dim cZ As Integer
                        'get top lit roof surface
                        If theLitType = LitType.Roof_Lit Then
                            If theSurface.type = TBD.SurfaceType.tbdExposed And
                                (surfElement Is _notionRoof Or
                                surfElement Is _notionMetalCladRoof Or
                                surfElement Is _notionTopLitRoof Or
                                surfElement Is _notionTopLitMetalCladRoof) Then
                                'tests that the roof top lit's internal area > 0.05sqrm
                                If theSurface.internalArea > 0.05 Then
                                    'add the notional glazing
                                    theChildSurface = theSurface.AddChildSurface(theSurface.internalArea * notionalSkylightToHoleSizeRatio)
                                    ' The parent's internalArea is read after AddChildSurface,
                                    ' both for this share and for sizing the frame below.
                                    toplitGlA = theSurface.internalArea
                                    cZ = 0

                                    While theSurface.GetRoomSurface(cZ) IsNot Nothing
                                        Dim rSf As TBD.RoomSurface = theSurface.GetRoomSurface(cZ)

                                        If rSf.area > 0 Then
                                            ' Each room surface loses a share of the child's area
                                            ' in proportion to its own share of the parent.
                                            ' Example: a 20 m² parent split into 12 and 8 m², with
                                            ' a 2 m² child, loses 1.2 and 0.8 m².
                                            rSf.area -= theChildSurface.internalArea * (rSf.area / toplitGlA)
                                        End If

                                        cZ += 1
                                    End While

                                    ' The flat or pitched rooflight is chosen from the child's own
                                    ' inclination, and only exactly 0 counts as flat.
                                    If theChildSurface.inclination = 0 Then 'top lit windows are flat
                                        'set the glazing type
                                        theChildSurface.buildingElement = _notionRoofLitGlazingFlat
                                    Else
                                        'set the glazing type
                                        theChildSurface.buildingElement = _notionRoofLitGlazingPitched
                                    End If

                                    'add the frame
                                    theChildSurface = theSurface.AddChildSurface(theSurface.internalArea * notionalGlazingUnderRoof)

                                    toplitGlA = theSurface.internalArea
                                    cZ = 0
                                    While theSurface.GetRoomSurface(cZ) IsNot Nothing
                                        Dim rSf As TBD.RoomSurface = theSurface.GetRoomSurface(cZ)
                                        If rSf.area > 0 Then
                                            rSf.area -= theChildSurface.internalArea * (rSf.area / toplitGlA)
                                        End If
                                        cZ += 1
                                    End While

                                    theChildSurface.buildingElement = _notionFrame
                                End If
                            End If
                        ElseIf theLitType = LitType.Side_Lit Then 'set the vertical side lit windows and frame
                            If theSurface.type = TBD.SurfaceType.tbdExposed And
                                (surfElement Is _notionExtWall Or
                                surfElement Is _notionMetalCladWall Or
                                surfElement Is _notionTopLitExtWall Or
                                surfElement Is _notionTopLitMetalCladWall) And
                                theSurface.inclination < 170 Then
                                'tests that the wall's internal area > 0.05sqrm
                                If theSurface.internalArea > 0.05 Then
                                    ' Only walls over 0.05 m² reach this point. The glazing goes
                                    ' in before the frame, and each is sized from the wall's
                                    ' internalArea as read at that moment.
                                    theChildSurface = theSurface.AddChildSurface(theSurface.internalArea * notionalSkylightToHoleSizeRatio)

                                    Dim sideLitGlA As Single = theSurface.internalArea


                                    'Surface Area (Whole Zone) - Window Area...
                                    Dim sideCz As Integer = 0

                                    While theSurface.GetRoomSurface(sideCz) IsNot Nothing
                                        Dim rSf As TBD.RoomSurface = theSurface.GetRoomSurface(sideCz)

                                        If rSf.area > 0 Then
                                            rSf.area -= theChildSurface.internalArea * (rSf.area / sideLitGlA)
                                        End If

                                        sideCz += 1
                                    End While

                                    'set the glazing type
                                    If theSurface.inclination = 90 Then 'side lit windows are vertical
                                        theChildSurface.buildingElement = _notionSideLitGlazing
                                    Else
                                        theChildSurface.buildingElement = _notionSideLitGlazingPitched
                                    End If

                                    ' When the zone is tall enough, the band is centred 1.1 m plus
                                    ' half its height above the lowest point. For example, a
                                    ' minimum of 0 and a height of 1.2 m give a centre of 1.7 m,
                                    ' spanning 1.1 to 2.3 m. A zone that is only taller than the
                                    ' band keeps the child's own altitude and gets just the range;
                                    ' a lower zone gets neither.
                                    If maxAlt > minAlt + 1.1 + notionWallGlazHgt Then
                                        theChildSurface.altitude = minAlt + 1.1 + notionWallGlazHgt / 2 'set the altitude so that it is 1.1m above the zone height
                                        theChildSurface.altitudeRange = notionWallGlazHgt
                                    ElseIf maxAlt - minAlt > notionWallGlazHgt Then
                                        theChildSurface.altitudeRange = notionWallGlazHgt
                                    End If

                                    'add the frame
                                    theChildSurface = theSurface.AddChildSurface(theSurface.internalArea * notionalGlazingUnderRoof)

                                    ' This is re-read after the frame is added, as was done for
                                    ' the glazing above.
                                    sideLitGlA = theSurface.internalArea


                                    'Surface Area (Whole Zone) - Window Area...
                                    sideCz = 0
                                    While theSurface.GetRoomSurface(sideCz) IsNot Nothing
                                        Dim rSf As TBD.RoomSurface = theSurface.GetRoomSurface(sideCz)

                                        If rSf.area > 0 Then
                                            rSf.area -= theChildSurface.internalArea * (rSf.area / sideLitGlA)
                                        End If

                                        sideCz += 1
                                    End While

                                    theChildSurface.buildingElement = _notionFrame

                                    'set the top and bottom of the glazing
                                    If maxAlt > minAlt + 1.1 + notionWallGlazHgt Then
                                        theChildSurface.altitude = minAlt + 1.1 + notionWallGlazHgt / 2 'set the altitude so that it is 1.1m above the zone height
                                        theChildSurface.altitudeRange = notionWallGlazHgt
                                    ElseIf maxAlt - minAlt > notionWallGlazHgt Then
                                        theChildSurface.altitudeRange = notionWallGlazHgt
                                    End If
                                End If
                            End If
                        End If

                        surfaceIndex += 1
                        theSurface = theZ.GetSurface(surfaceIndex)
                    End While
                End If
            End If
            z = z + 1
        End While

    End Sub

    ''' <summary>
    ''' Puts every exposed wall and roof onto a notional construction and strips actual panes and
    ''' frames, whether or not the zone is later imported.
    ''' </summary>
    Private Sub LoopThroughZonesAndRemoveGlazingAndChangeWallAndRoofConstructions(ByRef theBuilding As TBD.Building, theProject As Project)
        Dim numSurfaces As Integer
        Dim roomSurface As TBD.RoomSurface = Nothing
        Dim z As Integer
        'build up the TBD file
        Dim isMetalClad As Boolean

        z = 0
        numSurfaces = 0

        While theBuilding.GetZone(z) IsNot Nothing

            Dim theZ = theBuilding.GetZone(z)

            isMetalClad = TBDBuildingElementHelpers.DoesActivityRequireMetalCladdingZONE(theProject, theZ)

            numSurfaces = 0
            Dim surfaceName As String = ""
            ' The index is not advanced after a delete, because the next surface moves into the
            ' deleted slot.
            While theZ.GetSurface(numSurfaces) IsNot Nothing
                Dim theSurf As TBD.zoneSurface = theZ.GetSurface(numSurfaces)
                Dim be = theSurf.buildingElement
                surfaceName = be.name
                ' Only exposed "-pane" and "-frame" surfaces that are not notional doors or the
                ' notional exposed floor are handled here. Every zone is processed, including
                ' zones that are later skipped because they are not imported.
                If (Right(surfaceName, 5) = "-pane" Or
                    Right(surfaceName, 6) = "-frame") And
                    theSurf.type = TBD.SurfaceType.tbdExposed And
                    (be IsNot _notionPedestrianDoor) And
                    (be IsNot _notionVehicleAccessDoor) And
                    (be IsNot _notionFloor) Then

                    If theSurf.GetRoomSurface(0).parentSurface IsNot Nothing Then
                        roomSurface = theSurf.GetRoomSurface(0).parentSurface

                        If roomSurface IsNot Nothing Then
                            ' Before the pane or frame is deleted, its area goes back to the
                            ' parent, so the wall or roof keeps its full gross and internal area.
                            roomSurface.zoneSurface.area += theSurf.area
                            roomSurface.area += theSurf.internalArea 'just delete the glazing
                            theSurf = Nothing
                            Dim deleted As Boolean = theZ.DeleteSurface(numSurfaces)
                        Else
                            numSurfaces += 1
                        End If
                    Else
                        ' The index is not advanced here either. The surface is read again under
                        ' its new notional element, and since no notional name ends in "-pane" or
                        ' "-frame", the next pass takes the ElseIf branch and moves on.
                        SetWallOrRoofConstruction(theProject, isMetalClad, theSurf)
                    End If
                ElseIf theSurf.type = TBD.SurfaceType.tbdExposed And
                    (be IsNot _notionPedestrianDoor) And
                    (be IsNot _notionVehicleAccessDoor) And
                    (be IsNot _notionFloor) And
                    (be IsNot _notionTopLitFloor) Then
                    SetWallOrRoofConstruction(theProject, isMetalClad, theSurf)
                    numSurfaces += 1
                Else
                    numSurfaces += 1
                End If
            End While

            z += 1
        End While
    End Sub

    ''' <summary>
    ''' Surfaces from 70° up get a wall construction and lower ones get a roof; the variant is then
    ''' picked by metal cladding and top lighting. Surfaces at 170° or more therefore count as walls
    ''' here but are left out of facade area and side-lit glazing.
    ''' </summary>
    Private Sub SetWallOrRoofConstruction(theProject As Project, isMetalClad As Boolean, ByRef tbdSurface As TBD.zoneSurface)
        'set dynamically by the surface inclination rather than the direction it faces

        Dim isTopLit As Boolean = False
        isTopLit = TBDBuildingElementHelpers.isActivityTopLit(theProject, tbdSurface)

        If tbdSurface.inclination >= 70 Then '70 or more for vertical surfaces
            'wall types
            If isMetalClad Then
                If isTopLit Then
                    tbdSurface.buildingElement = _notionTopLitMetalCladWall
                Else
                    tbdSurface.buildingElement = _notionMetalCladWall
                End If
            Else 'not metal clad
                If isTopLit Then
                    tbdSurface.buildingElement = _notionTopLitExtWall
                Else
                    tbdSurface.buildingElement = _notionExtWall
                End If
            End If 'metal clad check - removed warning 130127
        Else
            If isMetalClad Then
                If isTopLit Then
                    tbdSurface.buildingElement = _notionTopLitMetalCladRoof
                Else
                    tbdSurface.buildingElement = _notionMetalCladRoof
                End If
            Else
                If isTopLit Then
                    tbdSurface.buildingElement = _notionTopLitRoof
                Else
                    tbdSurface.buildingElement = _notionRoof
                End If
            End If
        End If 'roof or wall surface check
    End Sub

    ''' <summary>
    ''' Only elements the source set knows by GUID are changed; types not listed in the Select keep
    ''' their actual construction. Doors move to the notional doors here, and the per-zone pass then
    ''' leaves them alone.
    ''' </summary>
    Private Sub MakeGlobalBuildingElementChangesToGeometry(ByRef theBuilding As TBD.Building, theProject As Project, theSourceSet As SourceSet)

        Dim i As Integer = 0
        While theBuilding.GetBuildingElement(i) IsNot Nothing
            Dim theBE As TBD.buildingElement = theBuilding.GetBuildingElement(i)
            'If this were under HM GOV Rules then the following code would set the 
            'construction type of surfaces whose construction is specified by the Source Set
            If theSourceSet.BEByGUID(theBE.GUID) IsNot Nothing Then
                Select Case theSourceSet.BEByGUID(theBE.GUID).BEType
                    Case BuildingElementType.PedestrianDoors,
                         BuildingElementType.HighUsageEntranceDoors
                        'pedestrian doors
                        TBDBuildingElementHelpers.ChangeBEAssignedToExposedSurfaces(theBE, _notionPedestrianDoor)

                    Case BuildingElementType.VehicleAccessDoors
                        'vehicle access doors
                        TBDBuildingElementHelpers.ChangeBEAssignedToExposedSurfaces(theBE, _notionVehicleAccessDoor)

                    ' The helper decides per surface whether a floor is exposed or ground, so it
                    ' is given all four floor elements.
                    Case BuildingElementType.ExposedAndGroundFloors
                        'exposed and ground floors
                        TBDBuildingElementHelpers.ChangeBEAssignedToExposedOrGroundSurfaces(theProject, theBE,
                                                                                            _notionFloor, _notionTopLitFloor,
                                                                                           _notionGroundFloor, _notionTopLitGroundFloor)

                    Case BuildingElementType.InternalFloors
                        'internal floors
                        TBDBuildingElementHelpers.ChangeBEAssignedToInternalSurfaces(theBE, _notionIntFloor)

                    Case BuildingElementType.InternalWalls
                        'internal walls
                        TBDBuildingElementHelpers.ChangeBEAssignedToInternalSurfaces(theBE, _notionIntWall)

                    ' Curtain walling on exposed surfaces becomes a notional wall, chosen as plain
                    ' or metal-clad and as plain or top-lit.
                    Case BuildingElementType.CurtainWalling
                        'remove curtain walling elements when they are exposed
                        RemoveCurtainWallingFromExposedSurfaces(theProject, theBE, _notionMetalCladWall, _notionTopLitMetalCladWall,
                                                                _notionExtWall, _notionTopLitExtWall)

                End Select
            End If
            i += 1
        End While
    End Sub

    ''' <summary>
    ''' Builds one building element per entry in ConstructionList. Every name must be a key in
    ''' conDict, because the indexer throws KeyNotFoundException on a missing key. "Wall 1" and
    ''' "Roof 1" are the plain elements; "Wall 2" and "Roof 2" are the metal-clad ones.
    ''' </summary>
    Private Sub SetupNotionalBuildingElements(theBuilding As TBD.Building, conDict As Concurrent.ConcurrentDictionary(Of String, TCD.Construction))

        If conDict Is Nothing Then
            ' A missing folder stops the whole run rather than leaving the fields Nothing.
            Throw New Exception("The Notional Constructions 2021 Folder could not be found in the given TCD file")
        Else
            'wall or roof constructions
            _notionGroundFloor = TBDHelpers.GenerateNewBE(theBuilding, "Notional Ground Floor", RGB(64, 128, 128), TBD.BuildingElementType.SLABONGRADE, conDict("Notional Ground Floor"))
            _notionTopLitGroundFloor = TBDHelpers.GenerateNewBE(theBuilding, "Notional Top-Lit Ground Floor", RGB(64, 128, 128), TBD.BuildingElementType.SLABONGRADE, conDict("Notional Top-Lit Ground Floor"))
            _notionFloor = TBDHelpers.GenerateNewBE(theBuilding, "Notional Exposed Floor", RGB(128, 255, 255), TBD.BuildingElementType.EXPOSEDFLOOR, conDict("Notional Exposed Floor"))
            _notionTopLitFloor = TBDHelpers.GenerateNewBE(theBuilding, "Notional Top-Lit Exposed Floor", RGB(128, 255, 255), TBD.BuildingElementType.EXPOSEDFLOOR, conDict("Notional Top-Lit Exposed Floor"))
            _notionExtWall = TBDHelpers.GenerateNewBE(theBuilding, "Notional External Wall 1", RGB(255, 180, 0), TBD.BuildingElementType.EXTERNALWALL, conDict("Notional External Wall 1"))
            _notionTopLitExtWall = TBDHelpers.GenerateNewBE(theBuilding, "Notional Top-Lit External Wall 1", RGB(255, 180, 0), TBD.BuildingElementType.EXTERNALWALL, conDict("Notional Top-Lit External Wall 1"))
            _notionMetalCladWall = TBDHelpers.GenerateNewBE(theBuilding, "Notional External Wall 2", RGB(255, 180, 0), TBD.BuildingElementType.EXTERNALWALL, conDict("Notional External Wall 2"))
            _notionTopLitMetalCladWall = TBDHelpers.GenerateNewBE(theBuilding, "Notional Top-Lit External Wall 2", RGB(255, 180, 0), TBD.BuildingElementType.EXTERNALWALL, conDict("Notional Top-Lit External Wall 2"))
            _notionFrame = TBDHelpers.GenerateNewBE(theBuilding, "Notional Frame", RGB(125, 125, 125), TBD.BuildingElementType.FRAMEELEMENT, conDict("Notional Frame"))
            _notionIntFloor = TBDHelpers.GenerateNewBE(theBuilding, "Notional Internal Floor/Ceiling", RGB(128, 255, 255), TBD.BuildingElementType.INTERNALFLOOR, conDict("Notional Internal Floor/Ceiling"))
            _notionIntWall = TBDHelpers.GenerateNewBE(theBuilding, "Notional Internal Partition", RGB(125, 125, 125), TBD.BuildingElementType.INTERNALWALL, conDict("Notional Internal Partition"))

            'door constructions
            _notionPedestrianDoor = TBDHelpers.GenerateNewBE(theBuilding, "Notional Pedestrian Door", RGB(120, 120, 60), TBD.BuildingElementType.DOORELEMENT, conDict("Notional Pedestrian Door"))

            'roof constructions
            _notionRoof = TBDHelpers.GenerateNewBE(theBuilding, "Notional Roof 1", RGB(255, 128, 128), TBD.BuildingElementType.ROOFELEMENT, conDict("Notional Roof 1"))
            _notionTopLitRoof = TBDHelpers.GenerateNewBE(theBuilding, "Notional Top-Lit Roof 1", RGB(255, 128, 128), TBD.BuildingElementType.ROOFELEMENT, conDict("Notional Top-Lit Roof 1"))
            _notionMetalCladRoof = TBDHelpers.GenerateNewBE(theBuilding, "Notional Roof 2", RGB(255, 128, 128), TBD.BuildingElementType.ROOFELEMENT, conDict("Notional Roof 2"))
            _notionTopLitMetalCladRoof = TBDHelpers.GenerateNewBE(theBuilding, "Notional Top-Lit Roof 2", RGB(255, 128, 128), TBD.BuildingElementType.ROOFELEMENT, conDict("Notional Top-Lit Roof 2"))

            'glazing constructions
            _notionSideLitGlazing = TBDHelpers.GenerateNewBE(theBuilding, "Notional Side-Lit Glazing Vertical", RGB(0, 0, 255), TBD.BuildingElementType.GLAZING, conDict("Notional Side-Lit Glazing Vertical"))
            _notionSideLitGlazingPitched = TBDHelpers.GenerateNewBE(theBuilding, "Notional Side-Lit Glazing Pitched", RGB(0, 0, 255), TBD.BuildingElementType.GLAZING, conDict("Notional Side-Lit Glazing Pitched"))
            _notionRoofLitGlazingFlat = TBDHelpers.GenerateNewBE(theBuilding, "Notional Top-Lit Glazing Flat", RGB(0, 0, 255), TBD.BuildingElementType.ROOFLIGHT, conDict("Notional Top-Lit Glazing Flat"))
            _notionRoofLitGlazingPitched = TBDHelpers.GenerateNewBE(theBuilding, "Notional Top-Lit Glazing Pitched", RGB(0, 0, 255), TBD.BuildingElementType.ROOFLIGHT, conDict("Notional Top-Lit Glazing Pitched"))

            'vehicle access doors
            _notionVehicleAccessDoor = TBDHelpers.GenerateNewBE(theBuilding, "Notional Vehicle Access Door", RGB(120, 120, 60), TBD.BuildingElementType.DOORELEMENT, conDict("Notional Vehicle Access Door"))
        End If
    End Sub

    ''' <summary>
    ''' Exposed surfaces of a curtain walling element get a notional wall chosen by metal cladding
    ''' and top lighting; other surfaces are skipped.
    ''' </summary>
    Private Sub RemoveCurtainWallingFromExposedSurfaces(theProject As Project,
                                                           tbdBE As TBD.buildingElement,
                                                           replacementMetalCladWall As TBD.buildingElement,
                                                           replacementTopLitMetalCladWall As TBD.buildingElement,
                                                           replacementWall As TBD.buildingElement,
                                                           replacementTopLitWall As TBD.buildingElement)
        'this subroutine assigns the correct constructions to the curtain walling that was previously curtain walling constructions
        'but have now been assigned as standard wall constructions
        'may not work with top lit curtain walling

        Dim theSurface As TBD.zoneSurface
        Dim surfaceCount As Integer

        surfaceCount = 1
        ' The index starts at 1 and advances only for surfaces that are not exposed. An exposed
        ' surface is reassigned and the same index is read again, so the loop depends on
        ' reassignment taking that surface out of this element's zoneSurfaces list.
        While tbdBE.zoneSurfaces(surfaceCount) IsNot Nothing
            theSurface = tbdBE.zoneSurfaces(surfaceCount)
            If theSurface.type = TBD.SurfaceType.tbdExposed Then
                If TBDBuildingElementHelpers.DoesActivityRequireMetalCladdingSURFACE(theProject, theSurface) Then
                    If TBDBuildingElementHelpers.isActivityTopLit(theProject, theSurface) Then
                        theSurface.buildingElement = replacementTopLitMetalCladWall
                    Else
                        theSurface.buildingElement = replacementMetalCladWall
                    End If
                Else 'not metal clad
                    If TBDBuildingElementHelpers.isActivityTopLit(theProject, theSurface) Then
                        theSurface.buildingElement = replacementTopLitWall
                    Else
                        theSurface.buildingElement = replacementWall
                    End If
                End If 'metal clad check - removed warning 130127
            Else
                surfaceCount += 1
            End If
        End While


    End Sub


End Class

' Converts a TBD building model in place into its notional form. It creates thirteen named
' notional building elements, then makes four passes over the model. First it moves surfaces of
' source-typed elements onto them. Next it folds pane and frame surfaces back into their parent
' surfaces. Then it adds notional glazing and frame child surfaces to daylit zones. Last it copies
' matching constructions and materials from the project's TCD file. The TCD file is shared with
' other workers through a counter and wait handle on Project.Building, and errorStep records the
' current stage so a failure can be reported through the background worker.
Option Strict Off
Option Explicit On
Imports TPDx
Imports EDSL.Controls
Imports TPD
Imports TBD
Imports Karvonite
Partial Public Class Building
    Implements TPDx.IXmlSerialise


    Partial Private Class NotionalGenerationObj
        ''' <summary>
        ''' Modifies tbdBuilding directly and returns nothing. mySourceSet supplies each source
        ''' element's type by GUID and the zone import filter, and bgw may be Nothing. Any exception
        ''' is caught inside, so a failure leaves earlier passes applied and is seen only as a
        ''' progress report of -10 carrying the last errorStep.
        ''' </summary>
        Private Sub NotionalBE(ByVal tbdBuilding As TBD.Building, ByVal mySourceSet As SourceSet, ByVal bgw As System.ComponentModel.BackgroundWorker)
            Dim i As Integer
            Dim errorStep As Integer = 2029 'reported with the progress if the generation fails
            Dim tcdFile As TCD.Document = Nothing 'the tcd file to be used for the loading of construction information

            Dim notionalGroundFloor As TBD.buildingElement
            Dim notionalExposedFloor As TBD.buildingElement
            Dim notionalExternalWall As TBD.buildingElement
            Dim notionalInternalPartition As TBD.buildingElement
            Dim notionalInternalFloor As TBD.buildingElement
            Dim notionalFrame As TBD.buildingElement
            Dim notionalRoof1 As TBD.buildingElement
            Dim notionalPedestrianDoor As TBD.buildingElement
            Dim notionalVehicleDoor As TBD.buildingElement
            Dim notionalExternalWall2 As TBD.buildingElement
            Dim notionalRoof2 As TBD.buildingElement
            Dim notionalSideLitGlazing As TBD.buildingElement
            Dim notionalRoofLitGlazing As TBD.buildingElement

            Dim notionalConstruction As TBD.Construction = Nothing
            Dim notionalMaterial As TBD.material
            Dim notionalTBDZone As TBD.zone
            Dim notionalZoneSurface As TBD.zoneSurface
            Dim notionalZoneSurface2 As TBD.zoneSurface
            Dim notionalBuildingElement As TBD.buildingElement
            Dim notionalRoomSurface As TBD.RoomSurface

            Dim tcdRootFolder As TCD.ConstructionFolder
            Dim notionalConstructionFolder As TCD.ConstructionFolder
            Dim notionalTCDConstruction As TCD.Construction
            Dim notionalTCDMaterial As TCD.material

            Dim j As Integer
            Dim k As Integer
            Dim l As Integer

            Dim solObj As TBD.InternalGain

            Dim sngTemp As Single

            ' The frame and pane ratios of each glazing type sum to one (0.1 + 0.9 and 0.15 +
            ' 0.85), so the pane and frame children together take the whole glazing share of a
            ' surface.
            Dim roofLitGlazingFraction As Single = 0.12F 'roof lit glazing fraction notional
            Dim sideLitGlazingFractionMax As Single = 0.4F 'side lit glazing fraction notional
            Dim sideLitGlazingToFrameRatio As Single = 0.1F
            Dim sideLitGlazingToPaneRatio As Single = 0.9F
            Dim roofLitGlazingToFrameRatio As Single = 0.15F
            Dim roofLitGlazingToPaneRatio As Single = 0.85F

            ' In the side-lit case this is first the cap of 0.4 and is then overwritten with
            ' available glazing area divided by wall area.
            Dim sngGlazingFraction As Single 'fraction of facade that can be glazing
            ' Despite the name, this holds the frame share of each wall or roof surface's internal
            ' area (glazing fraction times the frame ratio), not an area.
            Dim sngGlazingArea As Single
            Dim sngAvailWallAreaForGlazing As Single
            ' Height of the glazing band on side-lit walls, found as available glazing area
            ' divided by the remaining facade length.
            Dim sngAltitudeRange As Single
            ' Holds the pane share of each surface's internal area (glazing fraction times the
            ' pane ratio). It is multiplied by a surface's internal area when the pane child is
            ' added.
            Dim sngNewSurfaceArea As Single
            Dim zoneLitType As LitType
            Dim sngFacadeLength As Single
            ' Despite the name, this sums the internal area of exposed pedestrian and vehicle door
            ' surfaces in the zone.
            Dim sngTotalDaylitArea As Single
            ' Sum of the internal area of exposed External Wall 1 surfaces with inclination below
            ' 170 in the current zone. It is the denominator of the side-lit glazing fraction.
            Dim sngTotalNotRoofDaylitWallArea As Single
            Dim sngTotalDoorWidth As Single
            Dim sngMinAltitude As Single
            Dim sngMaxAltitude As Single
            Dim sngTotalRoofDaylitWallArea As Single

            Try

                errorStep = 2030
                'load notional materials from this building NAME THE BUILDING ELEMENTS
                notionalGroundFloor = tbdBuilding.AddBuildingElement
                notionalExposedFloor = tbdBuilding.AddBuildingElement
                notionalExternalWall = tbdBuilding.AddBuildingElement
                notionalInternalPartition = tbdBuilding.AddBuildingElement
                notionalInternalFloor = tbdBuilding.AddBuildingElement
                notionalFrame = tbdBuilding.AddBuildingElement
                notionalRoof1 = tbdBuilding.AddBuildingElement
                notionalPedestrianDoor = tbdBuilding.AddBuildingElement
                notionalVehicleDoor = tbdBuilding.AddBuildingElement
                notionalExternalWall2 = tbdBuilding.AddBuildingElement
                notionalRoof2 = tbdBuilding.AddBuildingElement
                notionalSideLitGlazing = tbdBuilding.AddBuildingElement
                notionalRoofLitGlazing = tbdBuilding.AddBuildingElement

                ' These names must match the construction names in the TCD "Notional
                ' Constructions" folder exactly, because the last pass looks them up by string
                ' equality.
                notionalGroundFloor.name = "Notional Ground Floor"
                notionalExposedFloor.name = "Notional Exposed Floor"
                notionalExternalWall.name = "Notional External Wall 1"
                notionalInternalPartition.name = "Notional Internal Partition"
                notionalInternalFloor.name = "Notional Internal Floor"
                notionalFrame.name = "Notional Frame"
                notionalRoof1.name = "Notional Roof 1"
                notionalPedestrianDoor.name = "Notional Pedestrian Door"
                notionalVehicleDoor.name = "Notional Vehicle Door"
                notionalExternalWall2.name = "Notional External Wall 2"
                notionalRoof2.name = "Notional Roof 2"
                notionalSideLitGlazing.name = "Notional Side Lit Glazing"
                notionalRoofLitGlazing.name = "Notional Roof Lit Glazing"

                notionalGroundFloor.colour = RGB(64, 128, 128)
                notionalExposedFloor.colour = RGB(128, 255, 255)
                notionalExternalWall.colour = RGB(255, 180, 0)
                notionalInternalPartition.colour = RGB(125, 125, 125)
                notionalInternalFloor.colour = RGB(128, 255, 255)
                notionalFrame.colour = RGB(125, 125, 125)
                notionalRoof1.colour = RGB(255, 128, 128)
                notionalPedestrianDoor.colour = RGB(120, 120, 60)
                notionalVehicleDoor.colour = RGB(120, 120, 60)
                notionalExternalWall2.colour = RGB(255, 180, 0)
                notionalRoof2.colour = RGB(255, 128, 128)
                notionalSideLitGlazing.colour = RGB(0, 0, 255)
                notionalRoofLitGlazing.colour = RGB(0, 0, 255)

                errorStep = 2031
                'Create any additional building elements that may have been created through constructions, assigning them to doors or roof windows
                i = 0
                ' Building elements are indexed from 0 until GetBuildingElement returns Nothing.
                ' An element with no entry for its GUID in mySourceSet keeps its surfaces, and a
                ' source type that has no Case below is also left alone.
                Do While tbdBuilding.GetBuildingElement(i) IsNot Nothing
                    notionalBuildingElement = tbdBuilding.GetBuildingElement(i)
                    If mySourceSet.BEByGUID(notionalBuildingElement.GUID) IsNot Nothing Then
                        Select Case mySourceSet.BEByGUID(notionalBuildingElement.GUID).BEType
                            Case BuildingElementType.HighUsageEntranceDoors
                                ' Zone surfaces of an element are indexed from 1, unlike building
                                ' elements and zones. k advances only past a surface that is left
                                ' unchanged. After a reassignment the same index is read again, so
                                ' the loop moves on only if the reassigned surface is no longer
                                ' listed under this element.
                                k = 1
                                Do While notionalBuildingElement.zoneSurfaces(k) IsNot Nothing
                                    notionalZoneSurface = notionalBuildingElement.zoneSurfaces(k)
                                    If notionalZoneSurface.type = TBD.SurfaceType.tbdExposed Then
                                        notionalZoneSurface.buildingElement = notionalPedestrianDoor
                                    Else
                                        k = k + 1
                                    End If
                                Loop
                            Case BuildingElementType.PedestrianDoors
                                k = 1
                                Do While notionalBuildingElement.zoneSurfaces(k) IsNot Nothing
                                    notionalZoneSurface = notionalBuildingElement.zoneSurfaces(k)
                                    If notionalZoneSurface.type = TBD.SurfaceType.tbdExposed Then
                                        notionalZoneSurface.buildingElement = notionalPedestrianDoor
                                    Else
                                        k = k + 1
                                    End If
                                Loop
                            Case BuildingElementType.VehicleAccessDoors
                                k = 1
                                Do While notionalBuildingElement.zoneSurfaces(k) IsNot Nothing
                                    notionalZoneSurface = notionalBuildingElement.zoneSurfaces(k)
                                    If notionalZoneSurface.type = TBD.SurfaceType.tbdExposed Then
                                        notionalZoneSurface.buildingElement = notionalVehicleDoor
                                    Else
                                        k = k + 1
                                    End If
                                Loop
                            ' Ground-type surfaces go to the ground floor and exposed ones to the
                            ' exposed floor. Any other surface type keeps its original element.
                            Case BuildingElementType.ExposedAndGroundFloors
                                k = 1
                                Do While notionalBuildingElement.zoneSurfaces(k) IsNot Nothing
                                    notionalZoneSurface = notionalBuildingElement.zoneSurfaces(k)
                                    If notionalZoneSurface.type = TBD.SurfaceType.tbdGround Then
                                        notionalZoneSurface.buildingElement = notionalGroundFloor
                                    ElseIf notionalZoneSurface.type = TBD.SurfaceType.tbdExposed Then
                                        notionalZoneSurface.buildingElement = notionalExposedFloor
                                    Else
                                        k = k + 1
                                    End If
                                Loop
                            Case BuildingElementType.InternalFloors
                                k = 1
                                Do While notionalBuildingElement.zoneSurfaces(k) IsNot Nothing
                                    notionalZoneSurface = notionalBuildingElement.zoneSurfaces(k)
                                    ' Link, null-link and shade surfaces are all treated as
                                    ' internal. Exposed or ground surfaces of an internal-floor
                                    ' element keep the source element.
                                    If notionalZoneSurface.type = TBD.SurfaceType.tbdLink Or notionalZoneSurface.type = TBD.SurfaceType.tbdNullLink Or notionalZoneSurface.type = TBD.SurfaceType.tbdShade Then
                                        notionalZoneSurface.buildingElement = notionalInternalFloor
                                    Else
                                        k = k + 1
                                    End If
                                Loop
                            Case BuildingElementType.InternalWalls
                                k = 1
                                Do While notionalBuildingElement.zoneSurfaces(k) IsNot Nothing
                                    notionalZoneSurface = notionalBuildingElement.zoneSurfaces(k)
                                    If notionalZoneSurface.type = TBD.SurfaceType.tbdLink Or notionalZoneSurface.type = TBD.SurfaceType.tbdNullLink Or notionalZoneSurface.type = TBD.SurfaceType.tbdShade Then
                                        notionalZoneSurface.buildingElement = notionalInternalPartition
                                    Else
                                        k = k + 1
                                    End If
                                Loop
                            ' Exposed curtain walling becomes External Wall 1, so it counts as
                            ' ordinary wall in the glazing pass.
                            Case BuildingElementType.CurtainWalling
                                k = 1
                                Do While notionalBuildingElement.zoneSurfaces(k) IsNot Nothing
                                    notionalZoneSurface = notionalBuildingElement.zoneSurfaces(k)
                                    If notionalZoneSurface.type = TBD.SurfaceType.tbdExposed Then
                                        notionalZoneSurface.buildingElement = notionalExternalWall
                                    Else
                                        k = k + 1
                                    End If
                                Loop
                        End Select
                    End If

                    i = i + 1
                Loop

                ' This pass uses the same step code as the previous one, so a failure in either
                ' reports 2031.
                errorStep = 2031
                'now set roof windows to periphwerla zones roofs
                'assume that roof window surfaces will no longer be colinear with roof surfaces - if previosuly imported
                i = 0
                notionalTBDZone = tbdBuilding.GetZone(i)
                Do While notionalTBDZone IsNot Nothing
                    j = 0
                    ' Surfaces are indexed from 0, and j is advanced manually because some
                    ' branches delete or reassign the surface at j and must read that index again.
                    notionalZoneSurface = notionalTBDZone.GetSurface(j)
                    Do While notionalZoneSurface IsNot Nothing
                        notionalBuildingElement = notionalZoneSurface.buildingElement
                        Dim sName As String = notionalBuildingElement.name
                        ' This matches exposed surfaces whose element name ends in "-pane" or
                        ' "-frame". Surfaces already moved to a notional door are excluded because
                        ' doors are measured separately in the glazing pass.
                        If (Right(sName, 5) = "-pane" Or Right(sName, 6) = "-frame") And notionalZoneSurface.type = TBD.SurfaceType.tbdExposed And notionalBuildingElement IsNot notionalPedestrianDoor And notionalBuildingElement IsNot notionalVehicleDoor Then
                            ' A pane or frame with a parent room surface is folded back into it:
                            ' its area is added to the parent's zone surface and its internal area
                            ' to the parent room surface, and then it is deleted. j is not
                            ' advanced after DeleteSurface, so index j is read again on the next
                            ' iteration.
                            If notionalZoneSurface.GetRoomSurface(0).parentSurface IsNot Nothing Then
                                notionalRoomSurface = notionalZoneSurface.GetRoomSurface(0).parentSurface
                                If notionalRoomSurface IsNot Nothing Then
                                    notionalRoomSurface.zoneSurface.area += notionalZoneSurface.area
                                    notionalRoomSurface.area += notionalZoneSurface.internalArea
                                    notionalZoneSurface = Nothing
                                    notionalTBDZone.DeleteSurface(j)
                                Else
                                    j += 1 'next surface
                                End If
                            Else
                                'This is a roof window that is not coplanar with any roof surface or a previous external wall
                                If notionalZoneSurface.inclination >= 70 Then
                                    notionalZoneSurface.buildingElement = notionalExternalWall
                                Else
                                    notionalZoneSurface.buildingElement = notionalRoof1
                                End If
                            End If
                        Else
                            ' Every other exposed non-door surface is sorted by inclination: 70 or
                            ' more goes to External Wall 1 and anything lower goes to Roof 1. This
                            ' includes surfaces given another notional element in the first pass.
                            If notionalZoneSurface.type = TBD.SurfaceType.tbdExposed And notionalBuildingElement IsNot notionalPedestrianDoor And notionalBuildingElement IsNot notionalVehicleDoor Then
                                'This is a roof window that is not coplanar with any roof surface or a previous external wall
                                If notionalZoneSurface.inclination >= 70 Then
                                    notionalZoneSurface.buildingElement = notionalExternalWall
                                Else
                                    notionalZoneSurface.buildingElement = notionalRoof1
                                End If
                            End If
                            j += 1 'next surface
                        End If
                        notionalZoneSurface = notionalTBDZone.GetSurface(j)
                    Loop

                    i += 1 'next zone
                    notionalTBDZone = tbdBuilding.GetZone(i)
                Loop

                ' Holds the worker for 2.5 seconds before the glazing pass. The model is not
                ' changed during the pause.
                System.Threading.Thread.Sleep(2500) 'simulate possible time resource

                errorStep = 2032
                'now cycle through zones to find which are daylit and assign the glazing
                i = 0
                Do While tbdBuilding.GetZone(i) IsNot Nothing
                    notionalTBDZone = tbdBuilding.GetZone(i)
                    ' Zones that the source building says should not be imported are skipped. i
                    ' must be advanced before Continue Do, or the same zone would be read forever.
                    If mySourceSet.Building.ZoneOKToImport(notionalTBDZone) = False Then
                        i += 1
                        Continue Do
                    End If
                    ' All totals and results are reset for each zone, so values from a previous
                    ' zone never reach this one. The min and max sentinels stay unchanged unless
                    ' the zone is side lit.
                    sngTotalDaylitArea = 0
                    sngTotalRoofDaylitWallArea = 0
                    sngTotalNotRoofDaylitWallArea = 0
                    sngTotalDoorWidth = 0
                    sngAltitudeRange = 0
                    sngNewSurfaceArea = 0
                    sngGlazingArea = 0
                    sngMinAltitude = 99999
                    sngMaxAltitude = -99999
                    ' Only zones whose TPDx source zone, looked up by GUID, has a System receive
                    ' glazing. Other zones still have their surfaces sorted by the earlier passes
                    ' but are skipped here.
                    If Project.Building.TPDxSource.ZoneByGUID(notionalTBDZone.GUID).System IsNot Nothing Then
                        sngFacadeLength = notionalTBDZone.facadeLength

                        ' The lit type comes from the activity of the internal gain on the zone's
                        ' first IC, looked up in Project.ActivityLookupv4_1d. It selects side-lit,
                        ' roof-lit or no glazing below.
                        solObj = notionalTBDZone.GetIC(0).GetInternalGain()

                        zoneLitType = Project.ActivityLookupv4_1d(solObj.activityID).TopLitSideLit

                        If zoneLitType = LitType.Side_Lit Then
                            sngTotalDoorWidth = Project.Building.GetTotalDoorWidth(notionalTBDZone, notionalPedestrianDoor, notionalVehicleDoor)

                            ' The door width and altitude limits are fetched only for side-lit
                            ' zones, the only case that uses them. X is read as the maximum
                            ' altitude and Y as the minimum.
                            With Project.Building.GetMinMaxZoneAltitude(notionalTBDZone)
                                sngMaxAltitude = .X
                                sngMinAltitude = .Y
                            End With
                        End If

                        j = 0
                        notionalZoneSurface = notionalTBDZone.GetSurface(j)
                        Do While notionalZoneSurface IsNot Nothing
                            notionalBuildingElement = notionalZoneSurface.buildingElement
                            Dim sName As String = notionalBuildingElement.name 'for debugging
                            ' Vertical-ish external walls are counted only when inclination is
                            ' below 170. In roof-lit zones they are also moved to External Wall 2,
                            ' so the side-lit test in the next loop never matches them and they
                            ' take the External Wall 2 construction.
                            If notionalZoneSurface.type = TBD.SurfaceType.tbdExposed And notionalBuildingElement Is notionalExternalWall And notionalZoneSurface.inclination < 170 Then
                                sngTotalNotRoofDaylitWallArea += CSng(notionalZoneSurface.internalArea)
                                If zoneLitType = LitType.Roof_Lit Then 'need to assign the aperture to a roof (but not just yet)
                                    notionalZoneSurface.buildingElement = notionalExternalWall2
                                End If
                            End If
                            If notionalZoneSurface.type = TBD.SurfaceType.tbdExposed And (notionalBuildingElement Is notionalPedestrianDoor Or notionalBuildingElement Is notionalVehicleDoor) Then
                                sngTotalDaylitArea += CSng(notionalZoneSurface.internalArea)
                            End If
                            ' Roof 1 surfaces in roof-lit zones move to Roof 2, which is the only
                            ' element the roof-lit branch below glazes. Roof surfaces in other
                            ' zones stay on Roof 1 and get no glazing.
                            If notionalZoneSurface.type = TBD.SurfaceType.tbdExposed And notionalBuildingElement Is notionalRoof1 Then
                                sngTotalRoofDaylitWallArea += CSng(notionalZoneSurface.internalArea)
                                If zoneLitType = LitType.Roof_Lit Then 'need to assign the aperture to a roof (but not just yet)
                                    notionalZoneSurface.buildingElement = notionalRoof2
                                End If
                            End If
                            j += 1
                            notionalZoneSurface = notionalTBDZone.GetSurface(j)
                        Loop

                        sngGlazingFraction = 0
                        Select Case zoneLitType
                            Case LitType.Side_Lit 'need to calculate total available wall area
                                ' Without any counted wall area the zone gets no glazing, which
                                ' also avoids dividing by zero further down.
                                If sngTotalNotRoofDaylitWallArea <> 0 Then 'there are windows on facades
                                    If sngFacadeLength <> 0 Then
                                        ' If doors already make up 40% or more of doors plus
                                        ' walls, no windows are added. For example, 40 m² of doors
                                        ' and 60 m² of wall gives 40 / 100 = 0.4, so the fraction
                                        ' is 0.
                                        If sngTotalDaylitArea / (sngTotalNotRoofDaylitWallArea + sngTotalDaylitArea) >= 0.4 Then
                                            sngGlazingFraction = 0
                                        Else
                                            sngGlazingFraction = sideLitGlazingFractionMax
                                            ' Available glazing area is the smaller of 1.5 times
                                            ' facade length and 40% of doors plus walls, less the
                                            ' door area. For example, with facade 20, walls 80 and
                                            ' doors 4: 1.5 × 20 = 30 is below 0.4 × 84 = 33.6, so
                                            ' available = 30 - 4 = 26.
                                            sngAvailWallAreaForGlazing = CSng(sngFacadeLength * 1.5)
                                            If sngAvailWallAreaForGlazing < sngGlazingFraction * (sngTotalDaylitArea + sngTotalNotRoofDaylitWallArea) Then 'check for door and window block at one sill height
                                                sngAvailWallAreaForGlazing -= sngTotalDaylitArea
                                            Else
                                                sngAvailWallAreaForGlazing = sngGlazingFraction * (sngTotalDaylitArea + sngTotalNotRoofDaylitWallArea)
                                                sngAvailWallAreaForGlazing -= sngTotalDaylitArea
                                            End If
                                            If sngTotalDaylitArea <> 0 Then
                                                ' Door width is removed from the facade only when
                                                ' door area exists. Continuing the example with a
                                                ' door width of 2, the facade becomes 18 and the
                                                ' band height is 26 / 18 ≈ 1.444.
                                                sngFacadeLength -= sngTotalDoorWidth
                                            End If
                                            If sngFacadeLength > 0 Then
                                                sngAltitudeRange = sngAvailWallAreaForGlazing / sngFacadeLength
                                                ' Continuing the example: fraction = 26 / 80 =
                                                ' 0.325, frame share = 0.0325 and pane share =
                                                ' 0.2925 of each wall surface's internal area.
                                                sngGlazingFraction = sngAvailWallAreaForGlazing / sngTotalNotRoofDaylitWallArea
                                                sngGlazingArea = sngGlazingFraction * sideLitGlazingToFrameRatio
                                                sngNewSurfaceArea = sngGlazingFraction * sideLitGlazingToPaneRatio
                                            Else
                                                ' If the door width uses up the whole facade, no
                                                ' glazing is added. This branch also avoids dividing
                                                ' by a zero or negative length.
                                                sngGlazingFraction = 0
                                            End If
                                            ' Door area larger than the available glazing area
                                            ' makes the fraction negative. Negative and near-zero
                                            ' fractions are cleared here so that no child surfaces
                                            ' are created.
                                            If sngGlazingFraction <= 0.0001 Then
                                                sngGlazingFraction = 0
                                            End If
                                        End If
                                    Else
                                        ' With a counted wall area but a facade length of zero, a
                                        ' fixed fraction of 0.4 is used: 0.04 frame and 0.36 pane
                                        ' per wall surface. No altitude band is computed, so
                                        ' sngAltitudeRange stays 0.
                                        sngGlazingFraction = 0.4F
                                        sngGlazingArea = sngGlazingFraction * sideLitGlazingToFrameRatio
                                        sngNewSurfaceArea = sngGlazingFraction * sideLitGlazingToPaneRatio
                                    End If
                                Else
                                    sngGlazingFraction = 0
                                End If
                            Case LitType.Roof_Lit 'roof alone
                                ' Roof-lit zones always take 0.12 of each Roof 2 surface: 0.12 ×
                                ' 0.15 = 0.018 as frame and 0.12 × 0.85 = 0.102 as pane.
                                sngGlazingFraction = roofLitGlazingFraction
                                sngGlazingArea = sngGlazingFraction * roofLitGlazingToFrameRatio
                                sngNewSurfaceArea = sngGlazingFraction * roofLitGlazingToPaneRatio
                            Case Else
                                sngGlazingFraction = 0
                                sngGlazingArea = 0
                                sngNewSurfaceArea = 0
                        End Select

                        ' A zone reaches the child-surface loop only with a non-zero fraction. A
                        ' side-lit zone that goes through the fixed 0.4 branch also passes this
                        ' test.
                        If sngGlazingFraction <> 0 Then

                            'translate to new surface areas
                            j = 0
                            notionalZoneSurface = notionalTBDZone.GetSurface(j)
                            Do While notionalZoneSurface IsNot Nothing
                                notionalBuildingElement = notionalZoneSurface.buildingElement
                                Dim sName As String = notionalBuildingElement.name 'for debugging

                                Select Case zoneLitType
                                    Case LitType.Side_Lit
                                        If notionalZoneSurface.type = TBD.SurfaceType.tbdExposed And notionalBuildingElement Is notionalExternalWall And notionalZoneSurface.inclination < 170 Then
                                            ' Surfaces with an internal area of 0.05 or less are
                                            ' skipped and get no pane or frame children.
                                            If notionalZoneSurface.internalArea > 0.05 Then
                                                ' The pane child takes the pane share of the
                                                ' parent's internal area. With a 10 m² wall and
                                                ' share 0.2925, the child is 2.925.
                                                notionalZoneSurface2 = notionalZoneSurface.AddChildSurface(CSng(notionalZoneSurface.internalArea * sngNewSurfaceArea))
                                                sngTemp = notionalZoneSurface.internalArea
                                                l = 0
                                                Do While notionalZoneSurface.GetRoomSurface(l) IsNot Nothing
                                                    notionalRoomSurface = notionalZoneSurface.GetRoomSurface(l)
                                                    If notionalRoomSurface.area > 0 Then
                                                        ' The child's internal area is taken off every room
                                                        ' surface with positive area, in proportion to that
                                                        ' room surface's share of the parent's internal area
                                                        ' (read after the child is added). With room
                                                        ' surfaces of 6 and 4 out of 10, a 2.925 child
                                                        ' removes 1.755 and 1.17.
                                                        notionalRoomSurface.area -= notionalZoneSurface2.internalArea * (notionalRoomSurface.area / sngTemp)
                                                    End If
                                                    l += 1
                                                Loop
                                                notionalZoneSurface2.buildingElement = notionalSideLitGlazing
                                                ' If the zone is tall enough, the band is centred
                                                ' 1.1 above the minimum altitude. With min 0, max 4
                                                ' and range 1.444: 4 > 2.544, so altitude = 1.822
                                                ' and the band runs from 1.1 to about 2.544.
                                                If sngMaxAltitude > sngMinAltitude + 1.1 + sngAltitudeRange Then
                                                    notionalZoneSurface2.altitude = CSng(sngMinAltitude + 1.1 + sngAltitudeRange / 2)
                                                    notionalZoneSurface2.altitudeRange = sngAltitudeRange
                                                ElseIf sngMaxAltitude - sngMinAltitude > sngAltitudeRange Then
                                                    notionalZoneSurface2.altitudeRange = sngAltitudeRange
                                                Else
                                                    'nothing - this is the case when a full -height roof lit feature is used where the altitude and range are already assigned in tbd export
                                                End If

                                                ' The frame child is sized from the same parent with
                                                ' the frame share and is given the same altitude
                                                ' placement as the pane, so both sit in one band.
                                                notionalZoneSurface2 = notionalZoneSurface.AddChildSurface(CSng(notionalZoneSurface.internalArea * sngGlazingArea))
                                                sngTemp = notionalZoneSurface.internalArea
                                                l = 0
                                                Do While notionalZoneSurface.GetRoomSurface(l) IsNot Nothing
                                                    notionalRoomSurface = notionalZoneSurface.GetRoomSurface(l)
                                                    If notionalRoomSurface.area > 0 Then
                                                        notionalRoomSurface.area -= notionalZoneSurface2.internalArea * (notionalRoomSurface.area / sngTemp)
                                                    End If
                                                    l += 1
                                                Loop
                                                notionalZoneSurface2.buildingElement = notionalFrame
                                                If sngMaxAltitude > sngMinAltitude + 1.1 + sngAltitudeRange Then
                                                    notionalZoneSurface2.altitude = CSng(sngMinAltitude + 1.1 + sngAltitudeRange / 2)
                                                    notionalZoneSurface2.altitudeRange = sngAltitudeRange
                                                ElseIf sngMaxAltitude - sngMinAltitude > sngAltitudeRange Then
                                                    notionalZoneSurface2.altitudeRange = sngAltitudeRange
                                                Else
                                                    'nothing - this is the case when a full -height roof lit feature is used where the altitude and range are already assigned in tbd export
                                                End If
                                            End If
                                        End If
                                    Case LitType.Roof_Lit
                                        ' Only surfaces moved to Roof 2 in the counting loop of
                                        ' this zone are glazed. The roof-lit children get no
                                        ' altitude or range settings.
                                        If notionalZoneSurface.type = TBD.SurfaceType.tbdExposed And notionalBuildingElement Is notionalRoof2 Then
                                            If notionalZoneSurface.internalArea > 0.05 Then
                                                notionalZoneSurface2 = notionalZoneSurface.AddChildSurface(CSng(notionalZoneSurface.internalArea * sngNewSurfaceArea))
                                                sngTemp = notionalZoneSurface.internalArea
                                                l = 0
                                                Do While notionalZoneSurface.GetRoomSurface(l) IsNot Nothing
                                                    notionalRoomSurface = notionalZoneSurface.GetRoomSurface(l)
                                                    If notionalRoomSurface.area > 0 Then
                                                        notionalRoomSurface.area -= notionalZoneSurface2.internalArea * (notionalRoomSurface.area / sngTemp)
                                                    End If
                                                    l += 1
                                                Loop
                                                notionalZoneSurface2.buildingElement = notionalRoofLitGlazing

                                                ' The frame child is taken from the same roof
                                                ' surface, and its room-surface areas are reduced in
                                                ' the same proportional way as for the pane.
                                                notionalZoneSurface2 = notionalZoneSurface.AddChildSurface(CSng(notionalZoneSurface.internalArea * sngGlazingArea))
                                                sngTemp = notionalZoneSurface.internalArea
                                                l = 0
                                                Do While notionalZoneSurface.GetRoomSurface(l) IsNot Nothing
                                                    notionalRoomSurface = notionalZoneSurface.GetRoomSurface(l)
                                                    If notionalRoomSurface.area > 0 Then
                                                        notionalRoomSurface.area -= notionalZoneSurface2.internalArea * (notionalRoomSurface.area / sngTemp)
                                                    End If
                                                    l += 1
                                                Loop
                                                notionalZoneSurface2.buildingElement = notionalFrame
                                            End If
                                        End If
                                End Select

                                j += 1
                                notionalZoneSurface = notionalTBDZone.GetSurface(j)
                            Loop
                        End If
                    End If
                    i += 1
                Loop

                errorStep = 2033
                'we are going to tpd a construction file so load one for notional materials
                Dim bWait As Boolean
                ' TCDThreads counts the workers that are using or waiting for the TCD file. Only
                ' the first worker in proceeds at once, and each later one blocks on TCDAccess
                ' until a finishing worker releases it.
                SyncLock Project.Building
                    Project.Building.TCDThreads += 1
                    bWait = Project.Building.TCDThreads > 1
                End SyncLock
                If bWait Then Project.Building.TCDAccess.WaitOne()
                tcdFile = Nothing

                ' The COM document is created through Retry.RetryAction with arguments 5 and 100.
                ' tcdFile is set to Nothing first, so the cleanup after the Try sees Nothing if
                ' creation never succeeds.
                Retry.RetryAction(Sub() tcdFile = New TCD.Document, 5, 100)
                'right now assume nothing opened
                If FileAccess.TryOpenFileReadOnly(Project.Building.TCDPath, False) = False Then
                    tcdFile.close()
                    FileAccess.ClearCOMObject(tcdFile)
                    tcdFile = Nothing
                    SyncLock Project.Building
                        Project.Building.TCDThreads -= 1
                        If Project.Building.TCDThreads > 0 Then Project.Building.TCDAccess.Release(1)
                    End SyncLock
                    Throw New Exception
                End If
                ' This path, like the one above, releases and then throws, so the Catch reports step 2033.
                ' tcdFile is set to Nothing first, so the cleanup after the Try does not close it
                ' and release the count a second time.
                If tcdFile.openReadOnly((Project.Building.TCDPath)) = False Then
                    tcdFile.close()
                    FileAccess.ClearCOMObject(tcdFile)
                    tcdFile = Nothing
                    SyncLock Project.Building
                        Project.Building.TCDThreads -= 1
                        If Project.Building.TCDThreads > 0 Then Project.Building.TCDAccess.Release(1)
                    End SyncLock
                    Throw New Exception
                End If

                errorStep = 2034
                ' The root is read only after a successful read-only open. From here a failure
                ' reports 2034, and the open file is closed by the cleanup after the Try.
                tcdRootFolder = tcdFile.constructionRoot 'add in any notional constructions

                i = 1
                ' Child folders and the constructions in them are indexed from 1 until Nothing is
                ' returned. Only a folder named exactly "Notional Constructions" is read, and
                ' every such folder is processed.
                Do While tcdRootFolder.childFolders(i) IsNot Nothing
                    notionalConstructionFolder = tcdFile.constructionRoot.childFolders(i)
                    If notionalConstructionFolder.name = "Notional Constructions" Then
                        'found the folder 
                        j = 1
                        Do While notionalConstructionFolder.constructions(j) IsNot Nothing
                            notionalTCDConstruction = notionalConstructionFolder.constructions(j)

                            Dim blnGotOne As Boolean = False

                            ' Each TCD construction name is compared with every notional element
                            ' name. A match adds a fresh TBD construction and assigns it to that
                            ' element, so a name that appears twice creates two TBD constructions
                            ' for the same element.
                            If notionalTCDConstruction.name = "Notional External Wall 1" Then
                                'add a construction to the TBD file 
                                notionalConstruction = tbdBuilding.AddConstruction(Nothing)
                                notionalExternalWall.AssignConstruction(notionalConstruction)
                                blnGotOne = True
                            End If

                            If notionalTCDConstruction.name = "Notional Ground Floor" Then
                                'add a construction to the TBD file 
                                notionalConstruction = tbdBuilding.AddConstruction(Nothing)
                                notionalGroundFloor.AssignConstruction(notionalConstruction)
                                blnGotOne = True
                            End If

                            If notionalTCDConstruction.name = "Notional Exposed Floor" Then
                                'add a construction to the TBD file 
                                notionalConstruction = tbdBuilding.AddConstruction(Nothing)
                                notionalExposedFloor.AssignConstruction(notionalConstruction)
                                blnGotOne = True
                            End If

                            If notionalTCDConstruction.name = "Notional Frame" Then
                                'add a construction to the TBD file 
                                notionalConstruction = tbdBuilding.AddConstruction(Nothing)
                                notionalFrame.AssignConstruction(notionalConstruction)
                                blnGotOne = True
                            End If

                            If notionalTCDConstruction.name = "Notional External Wall 2" Then
                                'add a construction to the TBD file 
                                notionalConstruction = tbdBuilding.AddConstruction(Nothing)
                                notionalExternalWall2.AssignConstruction(notionalConstruction)
                                blnGotOne = True
                            End If

                            If notionalTCDConstruction.name = "Notional Roof 2" Then
                                'add a construction to the TBD file 
                                notionalConstruction = tbdBuilding.AddConstruction(Nothing)
                                notionalRoof2.AssignConstruction(notionalConstruction)
                                blnGotOne = True
                            End If

                            If notionalTCDConstruction.name = "Notional Side Lit Glazing" Then
                                'add a construction to the TBD file 
                                notionalConstruction = tbdBuilding.AddConstruction(Nothing)
                                notionalSideLitGlazing.AssignConstruction(notionalConstruction)
                                blnGotOne = True
                            End If

                            If notionalTCDConstruction.name = "Notional Roof Lit Glazing" Then
                                'add a construction to the TBD file 
                                notionalConstruction = tbdBuilding.AddConstruction(Nothing)
                                notionalRoofLitGlazing.AssignConstruction(notionalConstruction)
                                blnGotOne = True
                            End If

                            If notionalTCDConstruction.name = "Notional Internal Floor" Then
                                'add a construction to the TBD file 
                                notionalConstruction = tbdBuilding.AddConstruction(Nothing)
                                notionalInternalFloor.AssignConstruction(notionalConstruction)
                                blnGotOne = True
                            End If

                            If notionalTCDConstruction.name = "Notional Internal Partition" Then
                                'add a construction to the TBD file 
                                notionalConstruction = tbdBuilding.AddConstruction(Nothing)
                                notionalInternalPartition.AssignConstruction(notionalConstruction)
                                blnGotOne = True
                            End If

                            If notionalTCDConstruction.name = "Notional Pedestrian Door" Then
                                'add a construction to the TBD file 
                                notionalConstruction = tbdBuilding.AddConstruction(Nothing)
                                notionalPedestrianDoor.AssignConstruction(notionalConstruction)
                                blnGotOne = True
                            End If

                            If notionalTCDConstruction.name = "Notional Roof 1" Then
                                'add a construction to the TBD file 
                                notionalConstruction = tbdBuilding.AddConstruction(Nothing)
                                notionalRoof1.AssignConstruction(notionalConstruction)
                                blnGotOne = True
                            End If

                            If notionalTCDConstruction.name = "Notional Vehicle Door" Then
                                'add a construction to the TBD file 
                                notionalConstruction = tbdBuilding.AddConstruction(Nothing)
                                notionalVehicleDoor.AssignConstruction(notionalConstruction)
                                blnGotOne = True
                            End If

                            ' Only when a name matched are the construction's properties copied.
                            ' notionalConstruction then refers to the construction just added for
                            ' this TCD entry.
                            If blnGotOne = True Then
                                notionalConstruction.name = notionalTCDConstruction.name
                                notionalConstruction.description = notionalTCDConstruction.name
                                notionalConstruction.type = notionalTCDConstruction.type
                                notionalConstruction.conductance = notionalTCDConstruction.conductance
                                notionalConstruction.externalBlind = notionalTCDConstruction.externalBlind
                                notionalConstruction.externalEmissivity = notionalTCDConstruction.externalEmissivity
                                notionalConstruction.externalSolarAbsorptanceExtSurf = notionalTCDConstruction.externalSolarAbsorptanceExtSurf
                                notionalConstruction.externalSolarAbsorptanceIntSurf = notionalTCDConstruction.externalSolarAbsorptanceIntSurf
                                notionalConstruction.internalBlind = notionalTCDConstruction.internalBlind
                                notionalConstruction.internalEmissivity = notionalTCDConstruction.internalEmissivity
                                notionalConstruction.internalSolarAbsorptanceExtSurf = notionalTCDConstruction.internalSolarAbsorptanceExtSurf
                                notionalConstruction.internalSolarAbsorptanceIntSurf = notionalTCDConstruction.internalSolarAbsorptanceIntSurf
                                notionalConstruction.lightTransmittance = notionalTCDConstruction.lightTransmittance
                                notionalConstruction.solarTransmittance = notionalTCDConstruction.solarTransmittance
                                notionalConstruction.timeConstant = notionalTCDConstruction.timeConstant
                                notionalConstruction.additionalHeatTransfer = notionalTCDConstruction.additionalHeatTransfer
                                notionalConstruction.FFactor = notionalTCDConstruction.FFactor
                                'now replicate all the materials
                                k = 1
                                ' Materials are indexed from 1 and added in order, so the k-th
                                ' material added lines up with materialWidth(k) copied from the
                                ' TCD construction.
                                Do While notionalTCDConstruction.materials(k) IsNot Nothing
                                    notionalMaterial = notionalConstruction.AddMaterial()
                                    notionalTCDMaterial = notionalTCDConstruction.materials(k)
                                    notionalMaterial.name = notionalTCDMaterial.name
                                    notionalMaterial.description = notionalTCDMaterial.description
                                    notionalMaterial.type = notionalTCDMaterial.type
                                    notionalMaterial.width = notionalTCDMaterial.width
                                    notionalMaterial.conductivity = notionalTCDMaterial.conductivity
                                    notionalMaterial.convectionCoefficient = notionalTCDMaterial.convectionCoefficient
                                    notionalMaterial.density = notionalTCDMaterial.density
                                    notionalMaterial.externalEmissivity = notionalTCDMaterial.externalEmissivity
                                    notionalMaterial.externalLightReflectance = notionalTCDMaterial.externalLightReflectance
                                    notionalMaterial.externalSolarReflectance = notionalTCDMaterial.externalSolarReflectance
                                    notionalMaterial.internalEmissivity = notionalTCDMaterial.internalEmissivity
                                    notionalMaterial.internalLightReflectance = notionalTCDMaterial.internalLightReflectance
                                    notionalMaterial.internalSolarReflectance = notionalTCDMaterial.internalSolarReflectance
                                    notionalMaterial.isBlind = notionalTCDMaterial.isBlind
                                    notionalMaterial.lightTransmittance = notionalTCDMaterial.lightTransmittance
                                    notionalMaterial.solarTransmittance = notionalTCDMaterial.solarTransmittance
                                    notionalMaterial.specificHeat = notionalTCDMaterial.specificHeat
                                    notionalMaterial.vapourDiffusionFactor = notionalTCDMaterial.vapourDiffusionFactor
                                    notionalConstruction.materialWidth(k) = notionalTCDConstruction.materialWidth(k)
                                    k += 1
                                Loop
                            End If

                            ' j advances for every construction, matched or not. A construction
                            ' whose name is not a notional element name is therefore skipped.
                            j += 1

                        Loop

                    End If

                    i += 1

                Loop

            Catch ex As Exception
                ' The exception is not rethrown. The caller learns of the failure only through
                ' this progress report, and any model changes made before the failure stay in
                ' place.
                If bgw IsNot Nothing Then bgw.ReportProgress(-10, errorStep)
            End Try

            ' This cleanup runs after success and after any exception raised while the TCD file is
            ' still held. It closes the file and gives back the counter slot. If other workers are
            ' still counted, it releases one of them from TCDAccess.
            If tcdFile IsNot Nothing Then
                tcdFile.close()
                FileAccess.ClearCOMObject(tcdFile)
                tcdFile = Nothing
                SyncLock Project.Building
                    Project.Building.TCDThreads -= 1
                    If Project.Building.TCDThreads > 0 Then Project.Building.TCDAccess.Release(1)
                End SyncLock
            End If

        End Sub


    End Class




End Class

' Builds the notional version of a TBD building. It creates a set of notional building elements,
' plus extra Wales- or Scotland-only variants, and moves zone surfaces onto them. It then adds
' notional glazing and frame child surfaces, and finally copies matching constructions and
' material layers from the construction database file into the building. The work runs as ordered
' passes over shared local element references. Pass one classifies the source elements and totals
' roof area into mySourceSet.RoofArea. Pass two assigns exposed surfaces to notional walls or
' roofs and folds curtain-wall panes into their frames. Pass three sizes glazing per zone from its
' lit type. Pass four copies constructions under a thread counter shared through Project.Building.
' Later passes find surfaces by reference identity with elements assigned earlier, so the order
' cannot change. Any exception is caught and only the stage code in e is reported through the
' BackgroundWorker.
Imports EDSL.Controls

Partial Public Class Building
    Implements TPDx.IXmlSerialise

    Partial Private Class NotionalGenerationObj

        ''' <summary>
        ''' Creates the notional building elements
        ''' </summary>
        ''' <param name="tbdBuilding">TBD building of the notional model</param>
        Private Sub NotionalBE(ByVal tbdBuilding As TBD.Building, ByVal mySourceSet As SourceSet, ByVal bgw As System.ComponentModel.BackgroundWorker)
            ' Index counters reused by every pass. The TBD collections are not indexed alike:
            ' GetBuildingElement, GetZone, GetSurface and GetRoomSurface are read from 0, while
            ' zoneSurfaces, childFolders, constructions and materials are read from 1. So each
            ' loop sets its counter to its own start value, and a loop that starts at the wrong
            ' base silently skips or misses an item.
            Dim i As Integer
            Dim j As Integer
            Dim rdSurface As TBD.RoomSurface

            Dim tbdSurface As TBD.zoneSurface
            Dim tbdZone As TBD.zone

            Dim tpdxZone As TPDx.Zone
            Dim zoneHeatedAndNatVentFlag As Boolean
            Dim zoneHeatedOnlyFlag As Boolean

            Dim lengthB As Single

            'Variables for glazing calculations

            Dim newBuildingElement As Single
            ' Despite its name, this totals the internal area of exposed notional door surfaces
            ' (pedestrian, vehicle and Scottish pedestrian) in the current zone. The side-lit
            ' sizing treats it as door area: it is added to the wall area to form the whole facade
            ' area, and it is subtracted from the glazing target.
            Dim totalHorizontalGlazingDepth As Single
            ' Door width along the facade, taken from Project.Building.GetTotalDoorWidth for
            ' side-lit zones only. It is subtracted from the facade length only when some door
            ' area was found, before the glazing area is divided into a height.
            Dim totalDoorWidth As Single
            ' Despite its name, this totals the internal area of exposed notional external wall
            ' surfaces (any of the six wall elements) whose inclination is below 170. It is the
            ' wall area that side-lit glazing is shared over. When it is zero, the zone gets no
            ' side-lit glazing.
            Dim WallGlazingArea As Single
            ' Starts as the zone's facadeLength. It is shortened by totalDoorWidth before dividing
            ' the glazing area by it. A value of zero or less after that stops the glazing for the
            ' zone.
            Dim TotalExternalWidth As Single

            ' Fraction of each host surface's internal area that becomes glazing plus frame. It is
            ' computed for side-lit zones and fixed for roof-lit zones. Zero means no child
            ' surfaces are added to the zone.
            Dim WallGlazingProportion As Single
            ' Frame fraction of the host surface's internal area. It is the glazing proportion
            ' times the frame split, so the frame child gets internalArea × this value.
            Dim full_pitchedRooflightsWT As Single
            ' Glazing fraction of the host surface's internal area. The glazing child surface gets
            ' internalArea × this value.
            Dim full_pitchedRooflightsWC As Single
            ' Height of the side-lit glazing band: glazing area divided by the remaining facade
            ' width. It places side-lit child surfaces vertically and stays 0 when the facade
            ' length is zero.
            Dim pitchedGlazingHeight As Single

            ' Stage code. It is raised as the method moves through its passes, and its value when
            ' an exception happens is the only detail passed to bgw in the Catch below.
            Dim e As Integer = 2029
            ' Declared outside the Try so that the cleanup after End Try can see it. Nothing means
            ' there is no open construction document to close and no thread slot to hand back.
            Dim tbdConstructionFile As TCD.Document = Nothing

            Try

                ' The country picks which notional element variants are created, and which one
                ' each surface, glazing pane and construction maps to. Branches only handle
                ' England, Wales and Scotland.
                Dim buildingCountryType As CountryType = Me.Project.Building.Country

                tpdxZone = Nothing

                ' Reset before any zone is examined. They are overwritten per surface in pass one
                ' and two, and per zone in the glazing pass.
                zoneHeatedOnlyFlag = False
                zoneHeatedAndNatVentFlag = False

                ' The base notional elements, created for every country. Later passes recognise
                ' surfaces by reference identity (Is) with these objects, not by name. A surface
                ' counts as a notional wall or roof only if it points at one of these exact
                ' instances.
                Dim tbdBuildingElementNG As TBD.buildingElement
                Dim tbdBuildingElementNE As TBD.buildingElement
                Dim tbdBuildingElementNWE1 As TBD.buildingElement
                Dim tbdBuildingElementNIP As TBD.buildingElement
                Dim tbdBuildingElementNIF As TBD.buildingElement
                Dim tbdBuildingElementNF As TBD.buildingElement
                Dim tbdBuildingElementNR1 As TBD.buildingElement
                Dim tbdBuildingElementNPD As TBD.buildingElement
                Dim tbdBuildingElementNVD As TBD.buildingElement
                Dim tbdBuildingElementNWE2 As TBD.buildingElement
                Dim tbdBuildingElementNR2 As TBD.buildingElement
                Dim tbdBuildingElementNSL As TBD.buildingElement
                Dim tbdBuildingElementNRLF As TBD.buildingElement
                Dim tbdBuildingElementNRLP As TBD.buildingElement

                ' Country variants start as Nothing, and only those for the current country are
                ' created. The construction copy relies on this: it skips a database construction
                ' whose target element is still Nothing.
                Dim tbdBuildingElementNSLHO As TBD.buildingElement = Nothing
                Dim tbdBuildingElementNSLHC As TBD.buildingElement = Nothing
                Dim tbdBuildingElementNRLFW As TBD.buildingElement = Nothing
                Dim tbdBuildingElementNRLPW As TBD.buildingElement = Nothing
                Dim tbdBuildingElementNR1HNVS As TBD.buildingElement = Nothing
                Dim tbdBuildingElementNR2HNVS As TBD.buildingElement = Nothing
                Dim tbdBuildingElementNR1HCS As TBD.buildingElement = Nothing
                Dim tbdBuildingElementNR2HCS As TBD.buildingElement = Nothing
                Dim tbdBuildingElementNWE1HNVS As TBD.buildingElement = Nothing
                Dim tbdBuildingElementNWE2HNVS As TBD.buildingElement = Nothing
                Dim tbdBuildingElementNWE1HCS As TBD.buildingElement = Nothing
                Dim tbdBuildingElementNWE2HCS As TBD.buildingElement = Nothing
                Dim tbdBuildingElementNEFHNVS As TBD.buildingElement = Nothing
                Dim tbdBuildingElementNGFHNVS As TBD.buildingElement = Nothing
                Dim tbdBuildingElementNEFHCS As TBD.buildingElement = Nothing
                Dim tbdBuildingElementNGFHCS As TBD.buildingElement = Nothing
                Dim tbdBuildingElementNSLHNVS As TBD.buildingElement = Nothing
                Dim tbdBuildingElementNSLHCS As TBD.buildingElement = Nothing
                Dim tbdBuildingElementNRLGS As TBD.buildingElement = Nothing
                Dim tbdBuildingElementNPDS As TBD.buildingElement = Nothing
                Dim tbdBuildingElementNIPS As TBD.buildingElement = Nothing

                ' Set when a database construction name matched an element that exists here. Only
                ' then are properties and materials copied into tbdConstruction.
                Dim constructionFound As Boolean
                Dim tbdBuildingElement As TBD.buildingElement
                Dim childSurface As TBD.zoneSurface
                Dim roomSurface As TBD.RoomSurface
                Dim surfaceArea As Single
                Dim k As Integer
                Dim tbdConstruction As TBD.Construction = Nothing

                Dim n As Integer
                Dim o As Integer

                Dim tbdConstructionFolderArray As TCD.ConstructionFolder
                Dim tbdConstructionFolderF As TCD.ConstructionFolder
                Dim tbdConstructionArray As TCD.Construction
                Dim tbdMaterial As TCD.material

                ' Fixed fractions for glazing sizing. Roof-lit zones use 0.12 of roof area.
                ' Side-lit zones are capped at 0.4 of facade area. The side-lit proportion splits
                ' 0.1 frame and 0.9 glazing, and the roof-lit proportion splits 0.15 frame and
                ' 0.85 glazing, so each pair adds up to the whole proportion.
                Dim half_WallGlazingProportion As Single = 0.12
                Dim maxBREGWallGlazingProportion As Single = 0.4
                Dim full_pitchedRooflightsWE As Single = 0.1
                Dim full_pitchedRooflightsSC As Single = 0.9
                Dim full_pitchedRooflightsSF As Single = 0.15
                Dim full_pitchedRooflightsSA As Single = 0.85

                ' Highest and lowest points of the zone. They are reset per zone to 99999 and
                ' -99999 and filled only for side-lit zones, so roof-lit zones never use them.
                Dim ZoneMinimumAltitude As Single
                Dim ZoneMaximumAltitude As Single

                Dim ZoneLightType As LitType

                ' Receives GetMinMaxZoneAltitude's result, which packs the zone's maximum altitude
                ' in X and its minimum in Y.
                Dim cGraph As System.Drawing.Point

                Dim internalGain As TBD.InternalGain
                Dim tbdActivity As HelperClasses.ActivityData
                Dim isMetalCladZone As Boolean

                Dim sName As String

                e = 2030

                ' Fourteen base elements are added to the building whatever the country, so
                ' England, Wales and Scotland builds all contain them. Some may end up with no
                ' surfaces.
                tbdBuildingElementNG = (tbdBuilding.AddBuildingElement())
                tbdBuildingElementNE = (tbdBuilding.AddBuildingElement())
                tbdBuildingElementNWE1 = (tbdBuilding.AddBuildingElement())
                tbdBuildingElementNIP = (tbdBuilding.AddBuildingElement())
                tbdBuildingElementNIF = (tbdBuilding.AddBuildingElement())
                tbdBuildingElementNF = (tbdBuilding.AddBuildingElement())
                tbdBuildingElementNR1 = (tbdBuilding.AddBuildingElement())
                tbdBuildingElementNPD = (tbdBuilding.AddBuildingElement())
                tbdBuildingElementNVD = (tbdBuilding.AddBuildingElement())
                tbdBuildingElementNWE2 = (tbdBuilding.AddBuildingElement())
                tbdBuildingElementNR2 = (tbdBuilding.AddBuildingElement())
                tbdBuildingElementNSL = (tbdBuilding.AddBuildingElement())
                tbdBuildingElementNRLF = (tbdBuilding.AddBuildingElement())
                tbdBuildingElementNRLP = (tbdBuilding.AddBuildingElement())

                ' These element names do not end in "-pane" or "-frame". So a surface moved onto a
                ' notional element is no longer treated as a curtain-wall piece by the suffix test
                ' in the zone pass. Constructions are matched later by database construction name,
                ' not by these element names.
                tbdBuildingElementNG.name = "Notional Ground Floor"
                tbdBuildingElementNE.name = "Notional Exposed Floor"
                tbdBuildingElementNWE1.name = "Notional External Wall 1"
                tbdBuildingElementNIP.name = "Notional Internal Partition"
                tbdBuildingElementNIF.name = "Notional Internal Floor"
                tbdBuildingElementNF.name = "Notional Frame"
                tbdBuildingElementNR1.name = "Notional Roof 1"
                tbdBuildingElementNPD.name = "Notional Pedestrian Door"
                tbdBuildingElementNVD.name = "Notional Vehicle Door"
                tbdBuildingElementNWE2.name = "Notional External Wall 2"
                tbdBuildingElementNR2.name = "Notional Roof 2"
                tbdBuildingElementNSL.name = "Notional Side Lit Glazing"
                tbdBuildingElementNRLF.name = "Notional Roof Lit Glazing Flat"
                tbdBuildingElementNRLP.name = "Notional Roof Lit Glazing Pitched"

                ' Display colours are shared by category: floors, walls, roofs, doors, partitions
                ' and frame, and glazing are all blue. The country variants below reuse the same
                ' colours as their base kinds.
                tbdBuildingElementNG.colour = RGB(64, 128, 128)
                tbdBuildingElementNE.colour = RGB(128, 255, 255)
                tbdBuildingElementNWE1.colour = RGB(255, 180, 0)
                tbdBuildingElementNIP.colour = RGB(125, 125, 125)
                tbdBuildingElementNIF.colour = RGB(128, 255, 255)
                tbdBuildingElementNF.colour = RGB(125, 125, 125)
                tbdBuildingElementNR1.colour = RGB(255, 128, 128)
                tbdBuildingElementNPD.colour = RGB(120, 120, 60)
                tbdBuildingElementNVD.colour = RGB(120, 120, 60)
                tbdBuildingElementNWE2.colour = RGB(255, 180, 0)
                tbdBuildingElementNR2.colour = RGB(255, 128, 128)
                tbdBuildingElementNSL.colour = RGB(0, 0, 255)
                tbdBuildingElementNRLF.colour = RGB(0, 0, 255)
                tbdBuildingElementNRLP.colour = RGB(0, 0, 255)


                ' Wales adds four glazing variants: side-lit heated only, side-lit heated and
                ' cooled, and flat and pitched roof-lit. Walls, roofs, floors and doors keep the
                ' base elements.
                If buildingCountryType = CountryType.Wales Then
                    tbdBuildingElementNSLHO = (tbdBuilding.AddBuildingElement())
                    tbdBuildingElementNSLHC = (tbdBuilding.AddBuildingElement())
                    tbdBuildingElementNRLFW = (tbdBuilding.AddBuildingElement())
                    tbdBuildingElementNRLPW = (tbdBuilding.AddBuildingElement())

                    tbdBuildingElementNSLHO.name = "Notional Side Lit Glazing Heated Only (Wales)"
                    tbdBuildingElementNSLHC.name = "Notional Side Lit Glazing Heated And Cooled (Wales)"
                    tbdBuildingElementNRLFW.name = "Notional Roof Lit Glazing Flat (Wales)"
                    tbdBuildingElementNRLPW.name = "Notional Roof Lit Glazing Pitched (Wales)"

                    tbdBuildingElementNSLHO.colour = RGB(0, 0, 255)
                    tbdBuildingElementNSLHC.colour = RGB(0, 0, 255)
                    tbdBuildingElementNRLFW.colour = RGB(0, 0, 255)
                    tbdBuildingElementNRLPW.colour = RGB(0, 0, 255)

                ElseIf buildingCountryType = CountryType.Scotland Then
                    ' Scotland adds seventeen variants. Roofs, walls, exposed floors, ground
                    ' floors and side-lit glazing are split by zone servicing (heated with natural
                    ' ventilation versus heated and cooled). There is also one roof-lit glazing,
                    ' one pedestrian door and one internal partition. Any country other than Wales
                    ' or Scotland adds none.
                    tbdBuildingElementNR1HNVS = (tbdBuilding.AddBuildingElement())
                    tbdBuildingElementNR2HNVS = (tbdBuilding.AddBuildingElement())
                    tbdBuildingElementNR1HCS = (tbdBuilding.AddBuildingElement())
                    tbdBuildingElementNR2HCS = (tbdBuilding.AddBuildingElement())
                    tbdBuildingElementNWE1HNVS = (tbdBuilding.AddBuildingElement())
                    tbdBuildingElementNWE2HNVS = (tbdBuilding.AddBuildingElement())
                    tbdBuildingElementNWE1HCS = (tbdBuilding.AddBuildingElement())
                    tbdBuildingElementNWE2HCS = (tbdBuilding.AddBuildingElement())
                    tbdBuildingElementNEFHNVS = (tbdBuilding.AddBuildingElement())
                    tbdBuildingElementNGFHNVS = (tbdBuilding.AddBuildingElement())
                    tbdBuildingElementNEFHCS = (tbdBuilding.AddBuildingElement())
                    tbdBuildingElementNGFHCS = (tbdBuilding.AddBuildingElement())
                    tbdBuildingElementNSLHNVS = (tbdBuilding.AddBuildingElement())
                    tbdBuildingElementNSLHCS = (tbdBuilding.AddBuildingElement())
                    tbdBuildingElementNRLGS = (tbdBuilding.AddBuildingElement())
                    tbdBuildingElementNPDS = (tbdBuilding.AddBuildingElement())
                    tbdBuildingElementNIPS = (tbdBuilding.AddBuildingElement())

                    tbdBuildingElementNR1HNVS.name = "Notional Roof 1 Heated NatVent (Scotland)"
                    tbdBuildingElementNR2HNVS.name = "Notional Roof 2 Heated NatVent (Scotland)"
                    tbdBuildingElementNR1HCS.name = "Notional Roof 1 Heated and Cooled (Scotland)"
                    tbdBuildingElementNR2HCS.name = "Notional Roof 2 Heated and Cooled (Scotland)"
                    tbdBuildingElementNWE1HNVS.name = "Notional External Wall 1 Heated NatVent (Scotland)"
                    tbdBuildingElementNWE2HNVS.name = "Notional External Wall 2 Heated NatVent (Scotland)"
                    tbdBuildingElementNWE1HCS.name = "Notional External Wall 1 Heated and Cooled (Scotland)"
                    tbdBuildingElementNWE2HCS.name = "Notional External Wall 2 Heated and Cooled (Scotland)"
                    tbdBuildingElementNEFHNVS.name = "Notional Exposed Floor Heated NatVent (Scotland)"
                    tbdBuildingElementNGFHNVS.name = "Notional Ground Floor Heated NatVent (Scotland)"
                    tbdBuildingElementNEFHCS.name = "Notional Exposed Floor Heated and Cooled (Scotland)"
                    tbdBuildingElementNGFHCS.name = "Notional Ground Floor Heated and Cooled (Scotland)"
                    tbdBuildingElementNSLHNVS.name = "Notional Side Lit Heated NatVent (Scotland)"
                    tbdBuildingElementNSLHCS.name = "Notional Side Lit Heated and Cooled (Scotland)"
                    tbdBuildingElementNRLGS.name = "Notional Roof Lit Glazing (Scotland)"
                    tbdBuildingElementNPDS.name = "Notional Pedestrian Door (Scotland)"
                    tbdBuildingElementNIPS.name = "Notional Internal Partition (Scotland)"

                    tbdBuildingElementNR1HNVS.colour = RGB(255, 128, 128)
                    tbdBuildingElementNR2HNVS.colour = RGB(255, 128, 128)
                    tbdBuildingElementNR1HCS.colour = RGB(255, 128, 128)
                    tbdBuildingElementNR2HCS.colour = RGB(255, 128, 128)
                    tbdBuildingElementNWE1HNVS.colour = RGB(255, 180, 0)
                    tbdBuildingElementNWE2HNVS.colour = RGB(255, 180, 0)
                    tbdBuildingElementNWE1HCS.colour = RGB(255, 180, 0)
                    tbdBuildingElementNWE2HCS.colour = RGB(255, 180, 0)
                    tbdBuildingElementNEFHNVS.colour = RGB(128, 255, 255)
                    tbdBuildingElementNGFHNVS.colour = RGB(64, 128, 128)
                    tbdBuildingElementNEFHCS.colour = RGB(128, 255, 255)
                    tbdBuildingElementNGFHCS.colour = RGB(64, 128, 128)
                    tbdBuildingElementNSLHNVS.colour = RGB(0, 0, 255)
                    tbdBuildingElementNSLHCS.colour = RGB(0, 0, 255)
                    tbdBuildingElementNRLGS.colour = RGB(0, 0, 255)
                    tbdBuildingElementNPDS.colour = RGB(120, 120, 60)
                    tbdBuildingElementNIPS.colour = RGB(125, 125, 125)

                End If

                e = 2031

                'Work out the area of roof (horizontal external surfaces of roof type building elements)
                Dim TBDExternalRoofArea As Single = 0
                ' Cleared before summing, so an earlier value is never added to. If an exception
                ' stops this pass, RoofArea stays 0 because the total is only stored after the
                ' loop.
                mySourceSet.RoofArea = 0

                i = 0
                ' Walks every building element until GetBuildingElement returns Nothing, including
                ' the notional ones just added. Only elements that mySourceSet can find by GUID
                ' are classified.
                Do While Not (tbdBuilding.GetBuildingElement(i) Is Nothing)
                    tbdBuildingElement = tbdBuilding.GetBuildingElement(i)

                    If Not mySourceSet.BEByGUID(tbdBuildingElement.GUID) Is Nothing Then

                        ' The source element's BEType picks the mapping. Doors, floors and
                        ' internal surfaces are reassigned here. The Roof, Rooflights and
                        ' RoofWindows case only measures area, and every other type is left for
                        ' the zone pass.
                        Select Case mySourceSet.BEByGUID(tbdBuildingElement.GUID).BEType
                            Case BuildingElementType.HighUsageEntranceDoors
                                ' zoneSurfaces is read from 1. j advances only for surfaces that
                                ' are not reassigned. After an exposed surface gets a new element,
                                ' the same index j is read again.
                                j = 1
                                Do While Not tbdBuildingElement.zoneSurfaces(j) Is Nothing
                                    tbdSurface = tbdBuildingElement.zoneSurfaces(j)
                                    If tbdSurface.type = TBD.SurfaceType.tbdExposed Then
                                        Select Case buildingCountryType
                                            Case CountryType.England, CountryType.Wales
                                                tbdSurface.buildingElement = tbdBuildingElementNPD
                                            Case CountryType.Scotland
                                                tbdSurface.buildingElement = tbdBuildingElementNPDS
                                            Case Else
                                        End Select
                                    Else
                                        j = j + 1
                                    End If
                                Loop

                            ' Handled exactly like high-usage entrance doors: exposed surfaces go
                            ' to the pedestrian door element (the Scottish one in Scotland).
                            Case BuildingElementType.PedestrianDoors
                                j = 1
                                Do While Not tbdBuildingElement.zoneSurfaces(j) Is Nothing
                                    tbdSurface = tbdBuildingElement.zoneSurfaces(j)
                                    If tbdSurface.type = TBD.SurfaceType.tbdExposed Then
                                        Select Case buildingCountryType
                                            Case CountryType.England, CountryType.Wales
                                                tbdSurface.buildingElement = tbdBuildingElementNPD
                                            Case CountryType.Scotland
                                                tbdSurface.buildingElement = tbdBuildingElementNPDS
                                            Case Else
                                        End Select
                                    Else
                                        j = j + 1
                                    End If
                                Loop

                            ' Vehicle doors map to the single vehicle-door element in every
                            ' country, since no Scottish variant exists.
                            Case BuildingElementType.VehicleAccessDoors
                                j = 1
                                Do While Not tbdBuildingElement.zoneSurfaces(j) Is Nothing
                                    tbdSurface = tbdBuildingElement.zoneSurfaces(j)
                                    If tbdSurface.type = TBD.SurfaceType.tbdExposed Then
                                        tbdSurface.buildingElement = tbdBuildingElementNVD
                                    Else
                                        j = j + 1
                                    End If
                                Loop

                            ' Ground-type surfaces become ground floor and exposed surfaces become
                            ' exposed floor. In Scotland, the choice between the
                            ' natural-ventilation (HNVS) and heated-and-cooled (HCS) variant
                            ' follows the servicing of the surface's zone.
                            Case BuildingElementType.ExposedAndGroundFloors
                                j = 1
                                Do While Not tbdBuildingElement.zoneSurfaces(j) Is Nothing
                                    tbdSurface = tbdBuildingElement.zoneSurfaces(j)
                                    If tbdSurface.type = TBD.SurfaceType.tbdGround Then
                                        Select Case buildingCountryType
                                            Case CountryType.England, CountryType.Wales
                                                tbdSurface.buildingElement = tbdBuildingElementNG
                                            Case CountryType.Scotland
                                                ' The TPDx zone is found by the TBD zone's GUID.
                                                ' IsTPDxZoneHeatedAndNatVent then selects HNVS. Any
                                                ' zone failing that test gets the HCS element.
                                                tpdxZone = Me.Project.Building.TPDxSource.ZoneByGUID(tbdSurface.zone.GUID)
                                                zoneHeatedAndNatVentFlag = Me.Project.IsTPDxZoneHeatedAndNatVent(tpdxZone)
                                                If zoneHeatedAndNatVentFlag = True Then
                                                    tbdSurface.buildingElement = tbdBuildingElementNGFHNVS
                                                Else
                                                    tbdSurface.buildingElement = tbdBuildingElementNGFHCS
                                                End If
                                            Case Else
                                        End Select
                                    ElseIf tbdSurface.type = TBD.SurfaceType.tbdExposed Then
                                        Select Case buildingCountryType
                                            Case CountryType.England, CountryType.Wales
                                                tbdSurface.buildingElement = tbdBuildingElementNE
                                            Case CountryType.Scotland
                                                tpdxZone = Me.Project.Building.TPDxSource.ZoneByGUID(tbdSurface.zone.GUID)
                                                zoneHeatedAndNatVentFlag = Me.Project.IsTPDxZoneHeatedAndNatVent(tpdxZone)
                                                If zoneHeatedAndNatVentFlag = True Then
                                                    tbdSurface.buildingElement = tbdBuildingElementNEFHNVS
                                                Else
                                                    tbdSurface.buildingElement = tbdBuildingElementNEFHCS
                                                End If
                                            Case Else
                                        End Select
                                    Else
                                        j = j + 1
                                    End If
                                Loop

                            ' Internal floors take the internal, link and null-link surface types
                            ' and map to one element in every country. Exposed or ground surfaces
                            ' of such an element are stepped over.
                            Case BuildingElementType.InternalFloors
                                j = 1
                                Do While Not tbdBuildingElement.zoneSurfaces(j) Is Nothing
                                    tbdSurface = tbdBuildingElement.zoneSurfaces(j)
                                    If tbdSurface.type = TBD.SurfaceType.tbdInternal Or tbdSurface.type = TBD.SurfaceType.tbdLink Or tbdSurface.type = TBD.SurfaceType.tbdNullLink Then
                                        tbdSurface.buildingElement = tbdBuildingElementNIF
                                    Else
                                        j = j + 1
                                    End If
                                Loop

                            ' Internal walls take the same three surface types as internal floors.
                            ' Only Scotland has its own partition element.
                            Case BuildingElementType.InternalWalls
                                j = 1
                                Do While Not tbdBuildingElement.zoneSurfaces(j) Is Nothing
                                    tbdSurface = tbdBuildingElement.zoneSurfaces(j)
                                    If tbdSurface.type = TBD.SurfaceType.tbdInternal Or tbdSurface.type = TBD.SurfaceType.tbdLink Or tbdSurface.type = TBD.SurfaceType.tbdNullLink Then
                                        Select Case buildingCountryType
                                            Case CountryType.England, CountryType.Wales
                                                tbdSurface.buildingElement = tbdBuildingElementNIP
                                            Case CountryType.Scotland
                                                tbdSurface.buildingElement = tbdBuildingElementNIPS
                                            Case Else
                                        End Select
                                    Else
                                        j = j + 1
                                    End If
                                Loop

                            ' Exposed curtain-walling surfaces become notional external wall 2 if
                            ' the zone's activity is metal clad, otherwise wall 1. In Scotland the
                            ' wall variant is also split by zone servicing.
                            Case BuildingElementType.CurtainWalling
                                j = 1
                                Do While Not tbdBuildingElement.zoneSurfaces(j) Is Nothing
                                    tbdSurface = tbdBuildingElement.zoneSurfaces(j)
                                    If tbdSurface.type = TBD.SurfaceType.tbdExposed Then

                                        Dim isMetalClad As Boolean = False

                                        'Older data may leave the activityID as 0 when no activity was known,
                                        'so only look up the activity when there is one.
                                        If tbdSurface.zone.GetIC(0) IsNot Nothing AndAlso CType(tbdSurface.zone.GetIC(0), TBD.InternalCondition).GetInternalGain().activityID <> 0 Then
                                            ' The zone's first internal condition supplies the
                                            ' activity ID, and the activity table says whether the
                                            ' zone is metal clad. With no internal condition or an
                                            ' ID of 0, isMetalClad stays False.
                                            isMetalClad = Me.Project.ActivityLookupv5_2(tbdSurface.zone.GetIC(0).GetInternalGain.activityID).isMetalClad
                                        End If

                                        Select Case buildingCountryType
                                            Case CountryType.England, CountryType.Wales
                                                If isMetalClad Then
                                                    tbdSurface.buildingElement = tbdBuildingElementNWE2
                                                Else
                                                    tbdSurface.buildingElement = tbdBuildingElementNWE1
                                                End If
                                            Case CountryType.Scotland
                                                tpdxZone = Me.Project.Building.TPDxSource.ZoneByGUID(tbdSurface.zone.GUID)
                                                zoneHeatedAndNatVentFlag = Me.Project.IsTPDxZoneHeatedAndNatVent(tpdxZone)
                                                If zoneHeatedAndNatVentFlag = True Then
                                                    If isMetalClad Then
                                                        tbdSurface.buildingElement = tbdBuildingElementNWE2HNVS
                                                    Else
                                                        tbdSurface.buildingElement = tbdBuildingElementNWE1HNVS
                                                    End If
                                                Else
                                                    If isMetalClad Then
                                                        tbdSurface.buildingElement = tbdBuildingElementNWE2HCS
                                                    Else
                                                        tbdSurface.buildingElement = tbdBuildingElementNWE1HCS
                                                    End If
                                                End If
                                            Case Else
                                        End Select
                                    Else
                                        j = j + 1
                                    End If
                                Loop

                            ' Roof-type elements are only measured in this pass. Their exposed
                            ' surfaces get notional roof or wall elements in the zone pass, so j
                            ' advances on every surface here.
                            Case BuildingElementType.Roof, BuildingElementType.Rooflights, BuildingElementType.RoofWindows

                                j = 1
                                Do While Not tbdBuildingElement.zoneSurfaces(j) Is Nothing
                                    tbdSurface = tbdBuildingElement.zoneSurfaces(j)
                                    If tbdSurface.type = TBD.SurfaceType.tbdExposed Then
                                        ' Check whether it is a horizontal roof
                                        If tbdSurface.inclination < 70.0# Then
                                            ' Each counted surface adds the external area returned
                                            ' by GetExternalArea. The total is written to
                                            ' mySourceSet once the loop ends.
                                            TBDExternalRoofArea += GetExternalArea(tbdSurface)
                                        End If
                                    End If
                                    j = j + 1
                                Loop

                            Case Else
                                'Do nothing

                        End Select
                    End If
                    i = i + 1
                Loop

                mySourceSet.RoofArea = TBDExternalRoofArea



                e = 2031
                'Assign the notional walls and roofs to the external surfaces, folding curtain wall panes into their frames

                i = 0
                ' Zone pass: visits every zone and each of its surfaces, reading both from index
                ' 0.
                tbdZone = tbdBuilding.GetZone(i)

                Do Until (tbdZone Is Nothing)
                    ' Metal cladding is decided once per zone from the first internal condition's
                    ' activity, and is False when there is no condition or the activity ID is 0.
                    ' It picks the wall or roof variant 2 instead of 1 for every surface in the
                    ' zone.
                    Dim metalClad As Boolean = False
                    If tbdZone.GetIC(0) IsNot Nothing AndAlso CType(tbdZone.GetIC(0), TBD.InternalCondition).GetInternalGain().activityID <> 0 Then
                        metalClad = Me.Project.ActivityLookupv5_2(tbdZone.GetIC(0).GetInternalGain.activityID).isMetalClad
                    End If

                    j = 0
                    tbdSurface = tbdZone.GetSurface(j)

                    Do Until (tbdSurface Is Nothing)
                        tbdBuildingElement = tbdSurface.buildingElement
                        ' Source element names ending in "-pane" or "-frame" mark curtain-wall
                        ' pieces. The suffix test is case-sensitive and compares the exact
                        ' trailing characters.
                        sName = tbdBuildingElement.name

                        ' Only exposed curtain-wall pieces are handled here. Doors and exposed
                        ' floors assigned in pass one are excluded by reference, so they keep
                        ' their notional door or floor element. Ground and internal surfaces fail
                        ' the exposed test.
                        If (Right(sName, 5) = "-pane" Or Right(sName, 6) = "-frame") And
                            tbdSurface.type = TBD.SurfaceType.tbdExposed And
                            tbdBuildingElement IsNot tbdBuildingElementNPD And
                            tbdBuildingElement IsNot tbdBuildingElementNVD And
                            tbdBuildingElement IsNot tbdBuildingElementNE And
                            tbdBuildingElement IsNot tbdBuildingElementNPDS And
                            tbdBuildingElement IsNot tbdBuildingElementNEFHNVS And
                            tbdBuildingElement IsNot tbdBuildingElementNEFHCS Then

                            ' A piece whose first room surface has a parent is a pane set into a
                            ' frame. It is merged into that parent rather than kept as its own
                            ' surface.
                            If Not tbdSurface.GetRoomSurface(0).parentSurface Is Nothing Then
                                'existing curtain wall window is a pane with a parent surface which is a curtain wall (frame)
                                rdSurface = tbdSurface.GetRoomSurface(0).parentSurface
                                If Not rdSurface Is Nothing Then
                                    ' The parent's zone surface gains the pane's area, and the
                                    ' parent room surface gains the pane's internal area, so no
                                    ' envelope area is lost when the pane is removed. For example,
                                    ' a frame of 20/18 m² with a pane of 5/4.5 m² becomes 25/22.5
                                    ' m².
                                    rdSurface.zoneSurface.area += tbdSurface.area
                                    rdSurface.area += tbdSurface.internalArea
                                    ' After the deletion j is not advanced, so the GetSurface(j)
                                    ' below reads whatever now sits at that index.
                                    tbdSurface = Nothing
                                    If tbdZone.DeleteSurface(j) Then
                                    End If
                                Else
                                    j = j + 1
                                End If
                            Else

                                ' A piece with no parent is classified by inclination: 70° or more
                                ' becomes wall, less becomes roof. This branch does not step j. On
                                ' the next loop the same surface, now on a notional element
                                ' without the suffix, falls to the Else branch, gets the same
                                ' assignment again, and only then advances.
                                If tbdSurface.inclination >= 70.0# Then
                                    'Not a roof -> Conventional Window or Curtain walling
                                    Select Case buildingCountryType
                                        Case CountryType.England, CountryType.Wales
                                            If metalClad = True Then
                                                tbdSurface.buildingElement = tbdBuildingElementNWE2
                                            Else
                                                tbdSurface.buildingElement = tbdBuildingElementNWE1
                                            End If
                                        Case CountryType.Scotland
                                            tpdxZone = Me.Project.Building.TPDxSource.ZoneByGUID(tbdSurface.zone.GUID)
                                            zoneHeatedAndNatVentFlag = Me.Project.IsTPDxZoneHeatedAndNatVent(tpdxZone)
                                            If zoneHeatedAndNatVentFlag = True Then
                                                If metalClad = True Then
                                                    tbdSurface.buildingElement = tbdBuildingElementNWE2HNVS
                                                Else
                                                    tbdSurface.buildingElement = tbdBuildingElementNWE1HNVS
                                                End If
                                            Else
                                                If metalClad = True Then
                                                    tbdSurface.buildingElement = tbdBuildingElementNWE2HCS
                                                Else
                                                    tbdSurface.buildingElement = tbdBuildingElementNWE1HCS
                                                End If
                                            End If
                                        Case Else
                                    End Select

                                Else
                                    'Roof/rooflights
                                    Select Case buildingCountryType
                                        Case CountryType.England, CountryType.Wales
                                            If metalClad = True Then
                                                tbdSurface.buildingElement = tbdBuildingElementNR2
                                            Else
                                                tbdSurface.buildingElement = tbdBuildingElementNR1
                                            End If
                                        Case CountryType.Scotland
                                            tpdxZone = Me.Project.Building.TPDxSource.ZoneByGUID(tbdSurface.zone.GUID)
                                            zoneHeatedAndNatVentFlag = Me.Project.IsTPDxZoneHeatedAndNatVent(tpdxZone)
                                            If zoneHeatedAndNatVentFlag = True Then
                                                If metalClad = True Then
                                                    tbdSurface.buildingElement = tbdBuildingElementNR2HNVS
                                                Else
                                                    tbdSurface.buildingElement = tbdBuildingElementNR1HNVS
                                                End If
                                            Else
                                                If metalClad = True Then
                                                    tbdSurface.buildingElement = tbdBuildingElementNR2HCS
                                                Else
                                                    tbdSurface.buildingElement = tbdBuildingElementNR1HCS
                                                End If
                                            End If
                                        Case Else
                                    End Select

                                End If
                            End If

                        Else
                            ' Every other exposed surface, except doors and exposed floors, is
                            ' reassigned by inclination. This overrides pass one's curtain-walling
                            ' choice with the same wall mapping. Ground and internal surfaces are
                            ' left as they are.
                            If tbdSurface.type = TBD.SurfaceType.tbdExposed And
                                tbdBuildingElement IsNot tbdBuildingElementNPD And
                                tbdBuildingElement IsNot tbdBuildingElementNVD And
                                tbdBuildingElement IsNot tbdBuildingElementNE And
                                tbdBuildingElement IsNot tbdBuildingElementNPDS And
                                tbdBuildingElement IsNot tbdBuildingElementNEFHNVS And
                                tbdBuildingElement IsNot tbdBuildingElementNEFHCS Then
                                ' With inclination of 70° or more the surface becomes a notional
                                ' external wall. Below that it becomes a notional roof. Both use
                                ' the zone's metal-clad flag, and in Scotland also the zone's
                                ' servicing.
                                If tbdSurface.inclination >= 70.0# Then
                                    'Not a roof -> External Wall or Windows

                                    Select Case buildingCountryType
                                        Case CountryType.England, CountryType.Wales
                                            If metalClad = True Then
                                                tbdSurface.buildingElement = tbdBuildingElementNWE2
                                            Else
                                                tbdSurface.buildingElement = tbdBuildingElementNWE1
                                            End If
                                        Case CountryType.Scotland
                                            tpdxZone = Me.Project.Building.TPDxSource.ZoneByGUID(tbdSurface.zone.GUID)
                                            zoneHeatedAndNatVentFlag = Me.Project.IsTPDxZoneHeatedAndNatVent(tpdxZone)
                                            If zoneHeatedAndNatVentFlag = True Then
                                                If metalClad = True Then
                                                    tbdSurface.buildingElement = tbdBuildingElementNWE2HNVS
                                                Else
                                                    tbdSurface.buildingElement = tbdBuildingElementNWE1HNVS
                                                End If
                                            Else
                                                If metalClad = True Then
                                                    tbdSurface.buildingElement = tbdBuildingElementNWE2HCS
                                                Else
                                                    tbdSurface.buildingElement = tbdBuildingElementNWE1HCS
                                                End If
                                            End If
                                        Case Else
                                    End Select

                                Else

                                    'Roof/rooflights
                                    Select Case buildingCountryType
                                        Case CountryType.England, CountryType.Wales
                                            If metalClad = True Then
                                                tbdSurface.buildingElement = tbdBuildingElementNR2
                                            Else
                                                tbdSurface.buildingElement = tbdBuildingElementNR1
                                            End If
                                        Case CountryType.Scotland
                                            tpdxZone = Me.Project.Building.TPDxSource.ZoneByGUID(tbdSurface.zone.GUID)
                                            zoneHeatedAndNatVentFlag = Me.Project.IsTPDxZoneHeatedAndNatVent(tpdxZone)
                                            If zoneHeatedAndNatVentFlag = True Then
                                                If metalClad = True Then
                                                    tbdSurface.buildingElement = tbdBuildingElementNR2HNVS
                                                Else
                                                    tbdSurface.buildingElement = tbdBuildingElementNR1HNVS
                                                End If
                                            Else
                                                If metalClad = True Then
                                                    tbdSurface.buildingElement = tbdBuildingElementNR2HCS
                                                Else
                                                    tbdSurface.buildingElement = tbdBuildingElementNR1HCS
                                                End If
                                            End If
                                        Case Else
                                    End Select
                                End If
                            End If
                            ' j steps only in this branch. Curtain-wall pieces either are deleted
                            ' in place or are processed again on the next loop, as explained
                            ' above.
                            j = j + 1
                        End If
                        tbdSurface = tbdZone.GetSurface(j)

                    Loop

                    i = i + 1
                    tbdZone = tbdBuilding.GetZone(i)

                Loop

                ' Blocks the current worker thread for 2.5 seconds between the reassignment pass
                ' and the glazing pass. Nothing is read or changed during the pause.
                System.Threading.Thread.Sleep(2500)

                e = 2032
                'Add the notional glazing and frames to the walls of side lit zones and the roofs of roof lit zones
                i = 0
                ' Glazing pass. For each zone, it totals wall, door and roof areas, derives
                ' glazing and frame fractions from the zone's lit type, and adds child surfaces to
                ' the notional walls or roofs.
                Do While Not (tbdBuilding.GetZone(i) Is Nothing)
                    tbdZone = tbdBuilding.GetZone(i)

                    ' Zones that the source building will not import get no glazing. The counter
                    ' is stepped before Continue so the loop moves on to the next zone.
                    If mySourceSet.Building.ZoneOKToImport(tbdZone) = False Then
                        i = i + 1
                        Continue Do
                    End If

                    'initialise variables
                    totalHorizontalGlazingDepth = 0
                    lengthB = 0
                    WallGlazingArea = 0
                    totalDoorWidth = 0
                    pitchedGlazingHeight = 0
                    full_pitchedRooflightsWC = 0
                    full_pitchedRooflightsWT = 0
                    ' Sentinel extremes. For zones that are not side lit they are never replaced,
                    ' and the altitude rules below are not used for them.
                    ZoneMinimumAltitude = 99999
                    ZoneMaximumAltitude = -99999

                    'Get the tpdxZone to find out how the zone is serviced
                    tpdxZone = Me.Project.Building.TPDxSource.ZoneByGUID(tbdZone.GUID)

                    ' Servicing flags for the zone. Heated-only picks the Welsh side-lit variant,
                    ' and heated-with-natural-ventilation picks the Scottish side-lit variant.
                    zoneHeatedOnlyFlag = Me.Project.IsTPDxZoneHeatedOnly(tpdxZone)
                    zoneHeatedAndNatVentFlag = Me.Project.IsTPDxZoneHeatedAndNatVent(tpdxZone)

                    ' Only zones whose TPDx zone has a system get glazing. Zones without one keep
                    ' plain walls and roofs.
                    If tpdxZone.System Is Nothing = False Then

                        TotalExternalWidth = tbdZone.facadeLength

                        ' The zone's first internal condition gives the activity, and the activity
                        ' gives the lit type (side lit, roof lit or other) used by the sizing
                        ' below.
                        internalGain = tbdZone.GetIC(0).GetInternalGain()
                        tbdActivity = Me.Project.ActivityLookupv5_2(internalGain.activityID)
                        ZoneLightType = tbdActivity.TopLitSideLit
                        isMetalCladZone = tbdActivity.isMetalClad

                        'SideLit Zone
                        If ZoneLightType = LitType.Side_Lit Then

                            'get the total external door width
                            totalDoorWidth = Me.Project.Building.GetTotalDoorWidth(tbdZone, If(buildingCountryType = CountryType.Scotland, tbdBuildingElementNPDS, tbdBuildingElementNPD), tbdBuildingElementNVD)

                            'determine the highest and lowest points of the zone
                            cGraph = Me.Project.Building.GetMinMaxZoneAltitude(tbdZone)
                            ' X holds the maximum altitude and Y the minimum. The glazing band
                            ' placement compares these with 1.1 plus the glazing height.
                            ZoneMaximumAltitude = cGraph.X
                            ZoneMinimumAltitude = cGraph.Y

                        End If

                        j = 0
                        tbdSurface = tbdZone.GetSurface(j)

                        Do Until (tbdSurface Is Nothing)

                            'Get the external wall areas
                            tbdBuildingElement = tbdSurface.buildingElement
                            sName = tbdBuildingElement.name
                            ' Areas are summed over surfaces already moved to notional elements,
                            ' so this pass depends on the zone pass having run. Walls at 170° or
                            ' more are neither counted nor glazed.
                            If tbdSurface.type = TBD.SurfaceType.tbdExposed And (tbdBuildingElement Is tbdBuildingElementNWE1 Or tbdBuildingElement Is tbdBuildingElementNWE2 Or tbdBuildingElement Is tbdBuildingElementNWE2HNVS Or tbdBuildingElement Is tbdBuildingElementNWE1HNVS Or tbdBuildingElement Is tbdBuildingElementNWE2HCS Or tbdBuildingElement Is tbdBuildingElementNWE1HCS) And tbdSurface.inclination < 170 Then
                                WallGlazingArea = WallGlazingArea + tbdSurface.internalArea
                            End If

                            'Get the external door areas
                            If tbdSurface.type = TBD.SurfaceType.tbdExposed And (tbdBuildingElement Is tbdBuildingElementNPD Or tbdBuildingElement Is tbdBuildingElementNVD Or tbdBuildingElement Is tbdBuildingElementNPDS) Then
                                ' Notional door surfaces add to the door-area total, which is used
                                ' in the facade fraction and subtracted from the glazing target.
                                totalHorizontalGlazingDepth = totalHorizontalGlazingDepth + tbdSurface.internalArea
                            End If

                            'Get the roof areas
                            If tbdSurface.type = TBD.SurfaceType.tbdExposed And (tbdBuildingElement Is tbdBuildingElementNR1 Or tbdBuildingElement Is tbdBuildingElementNR2 Or tbdBuildingElement Is tbdBuildingElementNR2HNVS Or tbdBuildingElement Is tbdBuildingElementNR1HNVS Or tbdBuildingElement Is tbdBuildingElementNR2HCS Or tbdBuildingElement Is tbdBuildingElementNR1HCS) Then
                                lengthB = lengthB + tbdSurface.internalArea
                            End If
                            j = j + 1
                            tbdSurface = tbdZone.GetSurface(j)
                        Loop

                        'find the proportion of window area to wall area
                        WallGlazingProportion = 0
                        ' Side-lit sizing needs both wall area and facade length. Zones with no
                        ' wall area get no glazing, and a zero facade length falls back to the
                        ' full 0.4 proportion.
                        If ZoneLightType = LitType.Side_Lit Then
                            If WallGlazingArea <> 0 Then
                                If TotalExternalWidth <> 0 Then
                                    ' Glazing goes ahead only if doors are under 40% of
                                    ' wall-plus-door area. Example: walls 100 m², doors 10 m²
                                    ' gives 10/110 ≈ 0.09, so the zone proceeds.
                                    If totalHorizontalGlazingDepth / (WallGlazingArea + totalHorizontalGlazingDepth) < 0.4 Then
                                        WallGlazingProportion = maxBREGWallGlazingProportion
                                        ' The target glazing area is the facade length times 1.5,
                                        ' capped at 0.4 of wall-plus-door area, minus the door
                                        ' area. Example: length 20 gives 30, the cap is 0.4×110 =
                                        ' 44, so 30−10 = 20 m².
                                        newBuildingElement = TotalExternalWidth * 1.5
                                        If newBuildingElement < WallGlazingProportion * (totalHorizontalGlazingDepth + WallGlazingArea) Then
                                            newBuildingElement = newBuildingElement - totalHorizontalGlazingDepth
                                        Else
                                            newBuildingElement = WallGlazingProportion * (totalHorizontalGlazingDepth + WallGlazingArea)
                                            newBuildingElement = newBuildingElement - totalHorizontalGlazingDepth
                                        End If

                                        If totalHorizontalGlazingDepth <> 0 Then
                                            ' The door width comes off the facade length only when
                                            ' door area exists. Example: 20 − 4 = 16 m of glazable
                                            ' length.
                                            TotalExternalWidth = TotalExternalWidth - totalDoorWidth
                                        End If

                                        If TotalExternalWidth > 0 Then
                                            ' The band height is target area over remaining
                                            ' length, e.g. 20/16 = 1.25. The proportion becomes
                                            ' target over wall area, e.g. 20/100 = 0.2. That gives
                                            ' frame 0.02 and glazing 0.18 of each wall.
                                            pitchedGlazingHeight = newBuildingElement / TotalExternalWidth
                                            WallGlazingProportion = newBuildingElement / WallGlazingArea
                                            full_pitchedRooflightsWT = WallGlazingProportion * full_pitchedRooflightsWE 'frame fraction
                                            full_pitchedRooflightsWC = WallGlazingProportion * full_pitchedRooflightsSC 'glazing fraction
                                        Else
                                            WallGlazingProportion = 0
                                        End If

                                        ' A proportion of 0.0001 or less, including a negative one
                                        ' when door area exceeds the target, is treated as zero,
                                        ' so the zone gets no glazing children.
                                        If WallGlazingProportion <= 0.0001 Then
                                            WallGlazingProportion = 0
                                        End If

                                    Else
                                        'doors take up too much of the walls, so no glazing
                                        WallGlazingProportion = 0
                                    End If

                                Else
                                    'no facade length, so use the default proportion
                                    WallGlazingProportion = 0.4
                                    ' With zero facade length there is no height to work from. The
                                    ' full 0.4 proportion is used directly, giving 0.04 frame and
                                    ' 0.36 glazing, and pitchedGlazingHeight stays 0.
                                    full_pitchedRooflightsWT = WallGlazingProportion * full_pitchedRooflightsWE
                                    full_pitchedRooflightsWC = WallGlazingProportion * full_pitchedRooflightsSC
                                End If
                            Else
                                'zone has no external walls and therefore no glazing
                                WallGlazingProportion = 0
                            End If
                        ElseIf ZoneLightType = LitType.Roof_Lit Then
                            ' Roof-lit zones always get 0.12 of each roof. Frame is 0.12×0.15 =
                            ' 0.018 and glazing is 0.12×0.85 = 0.102, so a 200 m² roof gets 20.4
                            ' m² glazing and 3.6 m² frame.
                            full_pitchedRooflightsWT = half_WallGlazingProportion * full_pitchedRooflightsSF
                            full_pitchedRooflightsWC = half_WallGlazingProportion * full_pitchedRooflightsSA
                            WallGlazingProportion = half_WallGlazingProportion
                        Else
                            ' Any lit type other than side or roof lit gets no glazing or frame.
                            WallGlazingProportion = 0
                            full_pitchedRooflightsWT = 0
                            full_pitchedRooflightsWC = 0
                        End If

                        'Add the glazing and the frames as child surfaces
                        If WallGlazingProportion <> 0 Then
                            ' Each host surface gets two child surfaces, glazing then frame, sized
                            ' from its own internal area. The host's room surfaces shrink by the
                            ' child's area so the total area stays the same.
                            j = 0
                            tbdSurface = tbdZone.GetSurface(j)
                            Do While Not tbdSurface Is Nothing
                                tbdBuildingElement = tbdSurface.buildingElement
                                sName = tbdBuildingElement.name
                                If ZoneLightType = LitType.Side_Lit Then
                                    If tbdSurface.type = TBD.SurfaceType.tbdExposed And (tbdBuildingElement Is tbdBuildingElementNWE1 Or tbdBuildingElement Is tbdBuildingElementNWE2 Or tbdBuildingElement Is tbdBuildingElementNWE2HNVS Or tbdBuildingElement Is tbdBuildingElementNWE1HNVS Or tbdBuildingElement Is tbdBuildingElementNWE2HCS Or tbdBuildingElement Is tbdBuildingElementNWE1HCS) And tbdSurface.inclination < 170 Then
                                        ' Hosts of 0.05 m² internal area or less are skipped, so
                                        ' tiny slivers get no glazing.
                                        If tbdSurface.internalArea > 0.05 Then
                                            'Side lit glazing
                                            childSurface = tbdSurface.AddChildSurface(tbdSurface.internalArea * full_pitchedRooflightsWC)
                                            ' surfaceArea is read after the child is added and is
                                            ' the base for sharing the reduction among the room
                                            ' surfaces.
                                            surfaceArea = tbdSurface.internalArea
                                            k = 0
                                            Do While Not tbdSurface.GetRoomSurface(k) Is Nothing
                                                roomSurface = tbdSurface.GetRoomSurface(k)
                                                If roomSurface.area > 0 Then
                                                    With roomSurface
                                                        ' Each room surface with positive area loses a share
                                                        ' of the child's area in proportion to its size.
                                                        ' Example: a 9 m² child on a 50 m² surface with room
                                                        ' surfaces of 30 and 20 m² takes 5.4 and 3.6 m² off
                                                        ' them.
                                                        .area -= childSurface.internalArea * (roomSurface.area / surfaceArea)
                                                    End With
                                                End If
                                                k = k + 1
                                            Loop
                                            ' England uses the single side-lit element. Wales
                                            ' chooses by heated-only and Scotland by
                                            ' heated-with-natural-ventilation, so one zone's panes
                                            ' all share one variant.
                                            Select Case buildingCountryType
                                                Case CountryType.England
                                                    childSurface.buildingElement = tbdBuildingElementNSL

                                                Case CountryType.Wales
                                                    If zoneHeatedOnlyFlag Then
                                                        childSurface.buildingElement = tbdBuildingElementNSLHO
                                                    Else
                                                        childSurface.buildingElement = tbdBuildingElementNSLHC
                                                    End If

                                                Case CountryType.Scotland
                                                    If zoneHeatedAndNatVentFlag = True Then
                                                        childSurface.buildingElement = tbdBuildingElementNSLHNVS
                                                    Else
                                                        childSurface.buildingElement = tbdBuildingElementNSLHCS
                                                    End If
                                            End Select

                                            ' If the zone is taller than 1.1 plus the band height,
                                            ' the band is centred 1.1 plus half its height above
                                            ' the lowest point. Example: min 0, max 4, height 1.25
                                            ' puts it at 1.725 with a range of 1.25. Otherwise
                                            ' only the range is set, and only when the zone is
                                            ' taller than the band.
                                            If ZoneMaximumAltitude > ZoneMinimumAltitude + 1.1 + pitchedGlazingHeight Then
                                                childSurface.altitude = ZoneMinimumAltitude + 1.1 + pitchedGlazingHeight / 2
                                                childSurface.altitudeRange = pitchedGlazingHeight
                                            ElseIf ZoneMaximumAltitude - ZoneMinimumAltitude > pitchedGlazingHeight Then
                                                childSurface.altitudeRange = pitchedGlazingHeight
                                            End If

                                            'Side lit framing
                                            childSurface = tbdSurface.AddChildSurface(tbdSurface.internalArea * full_pitchedRooflightsWT)
                                            ' The frame child follows the same area-sharing steps
                                            ' as the glazing child, with the frame fraction.
                                            surfaceArea = tbdSurface.internalArea
                                            k = 0
                                            Do While Not tbdSurface.GetRoomSurface(k) Is Nothing
                                                roomSurface = tbdSurface.GetRoomSurface(k)
                                                If roomSurface.area > 0 Then
                                                    With roomSurface
                                                        .area -= childSurface.internalArea * (roomSurface.area / surfaceArea)
                                                    End With
                                                End If
                                                k = k + 1
                                            Loop
                                            ' The frame uses the one notional frame element in
                                            ' every country, for both side-lit and roof-lit zones.
                                            childSurface.buildingElement = tbdBuildingElementNF

                                            ' The frame is given the same altitude band as its
                                            ' glazing, so the two children sit together on the
                                            ' wall.
                                            If ZoneMaximumAltitude > ZoneMinimumAltitude + 1.1 + pitchedGlazingHeight Then
                                                childSurface.altitude = ZoneMinimumAltitude + 1.1 + pitchedGlazingHeight / 2
                                                childSurface.altitudeRange = pitchedGlazingHeight
                                            ElseIf ZoneMaximumAltitude - ZoneMinimumAltitude > pitchedGlazingHeight Then
                                                childSurface.altitudeRange = pitchedGlazingHeight
                                            End If
                                        End If
                                    End If
                                ElseIf ZoneLightType = LitType.Roof_Lit Then
                                    ' For roof-lit zones only exposed notional roof surfaces, any
                                    ' of the six roof elements, take rooflights. Walls are left
                                    ' unglazed.
                                    If tbdSurface.type = TBD.SurfaceType.tbdExposed And (tbdBuildingElement Is tbdBuildingElementNR1 Or tbdBuildingElement Is tbdBuildingElementNR2 Or tbdBuildingElement Is tbdBuildingElementNR2HNVS Or tbdBuildingElement Is tbdBuildingElementNR1HNVS Or tbdBuildingElement Is tbdBuildingElementNR2HCS Or tbdBuildingElement Is tbdBuildingElementNR1HCS) Then
                                        If tbdSurface.internalArea > 0.05 Then
                                            'Rooflight glazing
                                            childSurface = tbdSurface.AddChildSurface(tbdSurface.internalArea * full_pitchedRooflightsWC)
                                            surfaceArea = tbdSurface.internalArea
                                            k = 0
                                            Do While Not tbdSurface.GetRoomSurface(k) Is Nothing
                                                roomSurface = tbdSurface.GetRoomSurface(k)
                                                If roomSurface.area > 0 Then
                                                    With roomSurface
                                                        .area -= childSurface.internalArea * (roomSurface.area / surfaceArea)
                                                    End With
                                                End If
                                                k = k + 1
                                            Loop

                                            Select Case buildingCountryType
                                                Case CountryType.England
                                                    ' A child with 0° inclination gets the flat
                                                    ' rooflight element, and any other angle gets the
                                                    ' pitched one. Scotland has one rooflight element
                                                    ' for both.
                                                    If childSurface.inclination = 0 Then
                                                        childSurface.buildingElement = tbdBuildingElementNRLF
                                                    Else
                                                        childSurface.buildingElement = tbdBuildingElementNRLP
                                                    End If
                                                Case CountryType.Wales
                                                    If childSurface.inclination = 0 Then
                                                        childSurface.buildingElement = tbdBuildingElementNRLFW
                                                    Else
                                                        childSurface.buildingElement = tbdBuildingElementNRLPW
                                                    End If
                                                Case CountryType.Scotland
                                                    childSurface.buildingElement = tbdBuildingElementNRLGS
                                            End Select

                                            'Rooflight framing
                                            childSurface = tbdSurface.AddChildSurface(tbdSurface.internalArea * full_pitchedRooflightsWT)
                                            surfaceArea = tbdSurface.internalArea
                                            k = 0
                                            Do While Not tbdSurface.GetRoomSurface(k) Is Nothing
                                                roomSurface = tbdSurface.GetRoomSurface(k)
                                                If roomSurface.area > 0 Then
                                                    With roomSurface
                                                        .area -= childSurface.internalArea * (roomSurface.area / surfaceArea)
                                                    End With
                                                End If
                                                k = k + 1
                                            Loop
                                            ' Rooflight frames get no altitude band, unlike
                                            ' side-lit frames.
                                            childSurface.buildingElement = tbdBuildingElementNF
                                        End If
                                    End If
                                End If
                                ' The host index advances after both children are added. The loop
                                ' ends when GetSurface returns Nothing.
                                j = j + 1
                                tbdSurface = tbdZone.GetSurface(j)
                            Loop
                        End If

                    End If

                    i = i + 1
                Loop

                e = 2033

                'Copy the notional constructions from the construction database
                Dim mustWaitForTCD As Boolean
                ' Threads share the construction file through a counter on Project.Building. The
                ' first caller (count 1) goes straight on, and any later caller waits on TCDAccess
                ' until a leaving thread calls Release(1).
                SyncLock Me.Project.Building
                    Me.Project.Building.TCDThreads += 1
                    mustWaitForTCD = Me.Project.Building.TCDThreads > 1
                End SyncLock
                ' Example: A enters (count 1) and runs. B enters (count 2) and waits. A leaves
                ' (count 1, still above 0) and releases one, so B runs. B leaves (count 0) and
                ' releases nothing.
                If mustWaitForTCD Then Me.Project.Building.TCDAccess.WaitOne()

                tbdConstructionFile = Nothing

                ' The COM document must exist before the checks below, since both failure paths
                ' call close on it.
                Retry.RetryAction(Sub() tbdConstructionFile = New TCD.Document(), 5, 100)

                'First check if the file can be opened
                If FileAccess.TryOpenFileReadOnly(Me.Project.Building.TCDPath, UKBRData.Project.AutomatedTest) = False Then

                    ' The file could not be opened read-only, so the COM document is released
                    ' and the thread slot given back before throwing.
                    tbdConstructionFile.close()
                    ' On a failed read-only check, the document is released, set to Nothing and
                    ' its thread slot given back here. Setting it to Nothing stops the cleanup
                    ' after End Try from closing it or decrementing the counter a second time.
                    FileAccess.ClearCOMObject(tbdConstructionFile)
                    tbdConstructionFile = Nothing
                    ' The decrement and the conditional Release happen under the same lock as the
                    ' increment, so the count and the waiters stay in step.
                    SyncLock Me.Project.Building
                        Me.Project.Building.TCDThreads -= 1
                        If Me.Project.Building.TCDThreads > 0 Then Me.Project.Building.TCDAccess.Release(1)
                    End SyncLock

                    ' The Catch below receives this throw and reports the current stage code.
                    Throw New Exception()

                End If

                'Then try and open it ...
                If tbdConstructionFile.openReadOnly(Me.Project.Building.TCDPath) = False Then

                    ' This second failure path repeats the same release-and-Nothing steps as the
                    ' first, so the cleanup after End Try does nothing for it.
                    tbdConstructionFile.close()
                    FileAccess.ClearCOMObject(tbdConstructionFile)
                    tbdConstructionFile = Nothing
                    SyncLock Me.Project.Building
                        Me.Project.Building.TCDThreads -= 1
                        If Me.Project.Building.TCDThreads > 0 Then Me.Project.Building.TCDAccess.Release(1)
                    End SyncLock

                    ' The exception carries no message. The Catch reports only stage code e.
                    Throw New Exception()
                End If
                e = 2034


                ' Only the root's direct child folders are searched, from index 1. A folder's
                ' subfolders are not visited.
                tbdConstructionFolderArray = CType(tbdConstructionFile, TCD.ITCD).constructionRoot
                j = 1
                Do While Not tbdConstructionFolderArray.childFolders(j) Is Nothing
                    tbdConstructionFolderF = CType(tbdConstructionFile, TCD.ITCD).constructionRoot.childFolders(j)

                    ' Constructions are taken only from the folder named exactly "Notional
                    ' Constructions". Other folders are passed over.
                    If tbdConstructionFolderF.name = "Notional Constructions" Then
                        n = 1
                        Do While Not tbdConstructionFolderF.constructions(n) Is Nothing
                            tbdConstructionArray = tbdConstructionFolderF.constructions(n)

                            constructionFound = False

                            ' Each database construction is matched by exact name to the element
                            ' it should feed. Names with no case here are ignored.
                            Select Case tbdConstructionArray.name

                                Case "Notional External Wall 1"
                                    ' A new empty construction is added to the building and
                                    ' assigned to the element. Its properties are filled from the
                                    ' database entry after the Select.
                                    tbdConstruction = tbdBuilding.AddConstruction(Nothing)
                                    tbdBuildingElementNWE1.AssignConstruction(tbdConstruction)
                                    constructionFound = True

                                Case "Notional Ground Floor"
                                    tbdConstruction = tbdBuilding.AddConstruction(Nothing)
                                    tbdBuildingElementNG.AssignConstruction(tbdConstruction)
                                    constructionFound = True

                                Case "Notional Exposed Floor"
                                    tbdConstruction = tbdBuilding.AddConstruction(Nothing)
                                    tbdBuildingElementNE.AssignConstruction(tbdConstruction)
                                    constructionFound = True

                                Case "Notional Frame"
                                    tbdConstruction = tbdBuilding.AddConstruction(Nothing)
                                    tbdBuildingElementNF.AssignConstruction(tbdConstruction)
                                    constructionFound = True

                                Case "Notional External Wall 2"
                                    tbdConstruction = tbdBuilding.AddConstruction(Nothing)
                                    tbdBuildingElementNWE2.AssignConstruction(tbdConstruction)
                                    constructionFound = True

                                Case "Notional Roof 2"
                                    tbdConstruction = tbdBuilding.AddConstruction(Nothing)
                                    tbdBuildingElementNR2.AssignConstruction(tbdConstruction)
                                    constructionFound = True

                                Case "Notional Side Lit Glazing"
                                    tbdConstruction = tbdBuilding.AddConstruction(Nothing)
                                    tbdBuildingElementNSL.AssignConstruction(tbdConstruction)
                                    constructionFound = True

                                Case "Notional Roof Lit Glazing Flat"
                                    tbdConstruction = tbdBuilding.AddConstruction(Nothing)
                                    tbdBuildingElementNRLF.AssignConstruction(tbdConstruction)
                                    constructionFound = True

                                Case "Notional Roof Lit Glazing Pitched"
                                    tbdConstruction = tbdBuilding.AddConstruction(Nothing)
                                    tbdBuildingElementNRLP.AssignConstruction(tbdConstruction)
                                    constructionFound = True

                                ' Wales-only constructions are copied only when the Welsh element
                                ' exists, that is, when the building is in Wales. Otherwise
                                ' constructionFound stays False and nothing is added.
                                Case "Notional Side Lit Heated Only (Wales)"
                                    If Not tbdBuildingElementNSLHO Is Nothing Then
                                        tbdConstruction = tbdBuilding.AddConstruction(Nothing)
                                        tbdBuildingElementNSLHO.AssignConstruction(tbdConstruction)
                                        constructionFound = True
                                    End If

                                Case "Notional Side Lit Heated and Cooled (Wales)"
                                    If Not tbdBuildingElementNSLHC Is Nothing Then
                                        tbdConstruction = tbdBuilding.AddConstruction(Nothing)
                                        tbdBuildingElementNSLHC.AssignConstruction(tbdConstruction)
                                        constructionFound = True
                                    End If

                                Case "Notional Roof Lit Glazing Flat (Wales)"
                                    If Not tbdBuildingElementNRLFW Is Nothing Then
                                        tbdConstruction = tbdBuilding.AddConstruction(Nothing)
                                        tbdBuildingElementNRLFW.AssignConstruction(tbdConstruction)
                                        constructionFound = True
                                    End If

                                Case "Notional Roof Lit Glazing Pitched (Wales)"
                                    If Not tbdBuildingElementNRLPW Is Nothing Then
                                        tbdConstruction = tbdBuilding.AddConstruction(Nothing)
                                        tbdBuildingElementNRLPW.AssignConstruction(tbdConstruction)
                                        constructionFound = True
                                    End If

                                Case "Notional Internal Floor"
                                    tbdConstruction = tbdBuilding.AddConstruction(Nothing)
                                    tbdBuildingElementNIF.AssignConstruction(tbdConstruction)
                                    constructionFound = True

                                Case "Notional Internal Partition"
                                    tbdConstruction = tbdBuilding.AddConstruction(Nothing)
                                    tbdBuildingElementNIP.AssignConstruction(tbdConstruction)
                                    constructionFound = True

                                Case "Notional Pedestrian Door"
                                    tbdConstruction = tbdBuilding.AddConstruction(Nothing)
                                    tbdBuildingElementNPD.AssignConstruction(tbdConstruction)
                                    constructionFound = True

                                Case "Notional Roof 1"
                                    tbdConstruction = tbdBuilding.AddConstruction(Nothing)
                                    tbdBuildingElementNR1.AssignConstruction(tbdConstruction)
                                    constructionFound = True

                                Case "Notional Vehicle Door"
                                    tbdConstruction = tbdBuilding.AddConstruction(Nothing)
                                    tbdBuildingElementNVD.AssignConstruction(tbdConstruction)
                                    constructionFound = True

                                ' Scotland-only constructions follow the same rule: they are added
                                ' only when the building is in Scotland and the matching variant
                                ' was created.
                                Case "Notional Roof 1 Heated NatVent (Scotland)"
                                    If Not tbdBuildingElementNR1HNVS Is Nothing Then
                                        tbdConstruction = tbdBuilding.AddConstruction(Nothing)
                                        tbdBuildingElementNR1HNVS.AssignConstruction(tbdConstruction)
                                        constructionFound = True
                                    End If

                                Case "Notional Roof 2 Heated NatVent (Scotland)"
                                    If Not tbdBuildingElementNR2HNVS Is Nothing Then
                                        tbdConstruction = tbdBuilding.AddConstruction(Nothing)
                                        tbdBuildingElementNR2HNVS.AssignConstruction(tbdConstruction)
                                        constructionFound = True
                                    End If

                                Case "Notional Roof 1 Heated and Cooled (Scotland)"
                                    If Not tbdBuildingElementNR1HCS Is Nothing Then
                                        tbdConstruction = tbdBuilding.AddConstruction(Nothing)
                                        tbdBuildingElementNR1HCS.AssignConstruction(tbdConstruction)
                                        constructionFound = True
                                    End If

                                Case "Notional Roof 2 Heated and Cooled (Scotland)"
                                    If Not tbdBuildingElementNR2HCS Is Nothing Then
                                        tbdConstruction = tbdBuilding.AddConstruction(Nothing)
                                        tbdBuildingElementNR2HCS.AssignConstruction(tbdConstruction)
                                        constructionFound = True
                                    End If

                                Case "Notional External Wall 1 Heated NatVent (Scotland)"
                                    If Not tbdBuildingElementNWE1HNVS Is Nothing Then
                                        tbdConstruction = tbdBuilding.AddConstruction(Nothing)
                                        tbdBuildingElementNWE1HNVS.AssignConstruction(tbdConstruction)
                                        constructionFound = True
                                    End If

                                Case "Notional External Wall 2 Heated NatVent (Scotland)"
                                    If Not tbdBuildingElementNWE2HNVS Is Nothing Then
                                        tbdConstruction = tbdBuilding.AddConstruction(Nothing)
                                        tbdBuildingElementNWE2HNVS.AssignConstruction(tbdConstruction)
                                        constructionFound = True
                                    End If

                                Case "Notional External Wall 1 Heated and Cooled (Scotland)"
                                    If Not tbdBuildingElementNWE1HCS Is Nothing Then
                                        tbdConstruction = tbdBuilding.AddConstruction(Nothing)
                                        tbdBuildingElementNWE1HCS.AssignConstruction(tbdConstruction)
                                        constructionFound = True
                                    End If

                                Case "Notional External Wall 2 Heated and Cooled (Scotland)"
                                    If Not tbdBuildingElementNWE2HCS Is Nothing Then
                                        tbdConstruction = tbdBuilding.AddConstruction(Nothing)
                                        tbdBuildingElementNWE2HCS.AssignConstruction(tbdConstruction)
                                        constructionFound = True
                                    End If

                                Case "Notional Exposed Floor Heated NatVent (Scotland)"
                                    If Not tbdBuildingElementNEFHNVS Is Nothing Then
                                        tbdConstruction = tbdBuilding.AddConstruction(Nothing)
                                        tbdBuildingElementNEFHNVS.AssignConstruction(tbdConstruction)
                                        constructionFound = True
                                    End If

                                Case "Notional Ground Floor Heated NatVent (Scotland)"
                                    If Not tbdBuildingElementNGFHNVS Is Nothing Then
                                        tbdConstruction = tbdBuilding.AddConstruction(Nothing)
                                        tbdBuildingElementNGFHNVS.AssignConstruction(tbdConstruction)
                                        constructionFound = True
                                    End If

                                Case "Notional Exposed Floor Heated and Cooled (Scotland)"
                                    If Not tbdBuildingElementNEFHCS Is Nothing Then
                                        tbdConstruction = tbdBuilding.AddConstruction(Nothing)
                                        tbdBuildingElementNEFHCS.AssignConstruction(tbdConstruction)
                                        constructionFound = True
                                    End If

                                Case "Notional Ground Floor Heated and Cooled (Scotland)"
                                    If Not tbdBuildingElementNGFHCS Is Nothing Then
                                        tbdConstruction = tbdBuilding.AddConstruction(Nothing)
                                        tbdBuildingElementNGFHCS.AssignConstruction(tbdConstruction)
                                        constructionFound = True
                                    End If

                                Case "Notional Side Lit Heated NatVent (Scotland)"
                                    If Not tbdBuildingElementNSLHNVS Is Nothing Then
                                        tbdConstruction = tbdBuilding.AddConstruction(Nothing)
                                        tbdBuildingElementNSLHNVS.AssignConstruction(tbdConstruction)
                                        constructionFound = True
                                    End If

                                Case "Notional Side Lit Heated and Cooled (Scotland)"
                                    If Not tbdBuildingElementNSLHCS Is Nothing Then
                                        tbdConstruction = tbdBuilding.AddConstruction(Nothing)
                                        tbdBuildingElementNSLHCS.AssignConstruction(tbdConstruction)
                                        constructionFound = True
                                    End If

                                Case "Notional Roof Lit Glazing (Scotland)"
                                    If Not tbdBuildingElementNRLGS Is Nothing Then
                                        tbdConstruction = tbdBuilding.AddConstruction(Nothing)
                                        tbdBuildingElementNRLGS.AssignConstruction(tbdConstruction)
                                        constructionFound = True
                                    End If

                                Case "Notional Pedestrian Door (Scotland)"
                                    If Not tbdBuildingElementNPDS Is Nothing Then
                                        tbdConstruction = tbdBuilding.AddConstruction(Nothing)
                                        tbdBuildingElementNPDS.AssignConstruction(tbdConstruction)
                                        constructionFound = True
                                    End If

                                Case "Notional Internal Partition (Scotland)"
                                    If Not tbdBuildingElementNIPS Is Nothing Then
                                        tbdConstruction = tbdBuilding.AddConstruction(Nothing)
                                        tbdBuildingElementNIPS.AssignConstruction(tbdConstruction)
                                        constructionFound = True
                                    End If

                            End Select

                            ' Every scalar property is copied from the database construction, with
                            ' the name also used as the description, and then each material layer
                            ' is copied in order.
                            If constructionFound Then
                                tbdConstruction.name = tbdConstructionArray.name
                                tbdConstruction.description = tbdConstructionArray.name
                                tbdConstruction.type = tbdConstructionArray.type
                                tbdConstruction.conductance = tbdConstructionArray.conductance
                                tbdConstruction.externalBlind = tbdConstructionArray.externalBlind
                                tbdConstruction.externalEmissivity = tbdConstructionArray.externalEmissivity
                                tbdConstruction.externalSolarAbsorptanceExtSurf = tbdConstructionArray.externalSolarAbsorptanceExtSurf
                                tbdConstruction.externalSolarAbsorptanceIntSurf = tbdConstructionArray.externalSolarAbsorptanceIntSurf
                                tbdConstruction.internalBlind = tbdConstructionArray.internalBlind
                                tbdConstruction.internalEmissivity = tbdConstructionArray.internalEmissivity
                                tbdConstruction.internalSolarAbsorptanceExtSurf = tbdConstructionArray.internalSolarAbsorptanceExtSurf
                                tbdConstruction.internalSolarAbsorptanceIntSurf = tbdConstructionArray.internalSolarAbsorptanceIntSurf
                                tbdConstruction.lightTransmittance = tbdConstructionArray.lightTransmittance
                                tbdConstruction.solarTransmittance = tbdConstructionArray.solarTransmittance
                                tbdConstruction.timeConstant = tbdConstructionArray.timeConstant
                                tbdConstruction.additionalHeatTransfer = tbdConstructionArray.additionalHeatTransfer
                                tbdConstruction.FFactor = tbdConstructionArray.FFactor
                                ' Materials are read from index 1 until Nothing. Each adds a new
                                ' TBD material in the same order, so layer o of the copy matches
                                ' layer o of the source.
                                o = 1
                                Do While Not tbdConstructionArray.materials(o) Is Nothing
                                    Dim newMaterial As TBD.material = tbdConstruction.AddMaterial()
                                    tbdMaterial = tbdConstructionArray.materials(o)
                                    newMaterial.name = tbdMaterial.name
                                    newMaterial.description = tbdMaterial.description
                                    newMaterial.type = tbdMaterial.type
                                    newMaterial.width = tbdMaterial.width
                                    newMaterial.conductivity = tbdMaterial.conductivity
                                    newMaterial.convectionCoefficient = tbdMaterial.convectionCoefficient
                                    newMaterial.density = tbdMaterial.density
                                    newMaterial.externalEmissivity = tbdMaterial.externalEmissivity
                                    newMaterial.externalLightReflectance = tbdMaterial.externalLightReflectance
                                    newMaterial.externalSolarReflectance = tbdMaterial.externalSolarReflectance
                                    newMaterial.internalEmissivity = tbdMaterial.internalEmissivity
                                    newMaterial.internalLightReflectance = tbdMaterial.internalLightReflectance
                                    newMaterial.internalSolarReflectance = tbdMaterial.internalSolarReflectance
                                    ' isBlind is converted with CInt before being stored on the
                                    ' TBD material.
                                    newMaterial.isBlind = CInt(tbdMaterial.isBlind)
                                    newMaterial.lightTransmittance = tbdMaterial.lightTransmittance
                                    newMaterial.solarTransmittance = tbdMaterial.solarTransmittance
                                    newMaterial.specificHeat = tbdMaterial.specificHeat
                                    newMaterial.vapourDiffusionFactor = tbdMaterial.vapourDiffusionFactor
                                    ' Layer widths are set on the construction by index after the
                                    ' material is added, so layer o already exists when its width
                                    ' is written.
                                    tbdConstruction.materialWidth(o) = tbdConstructionArray.materialWidth(o)
                                    o = o + 1
                                Loop
                            End If
                            ' Steps to the next construction in the folder. The outer index j then
                            ' steps to the next root folder.
                            n = n + 1
                        Loop
                    End If
                    j = j + 1
                Loop

            Catch ex As Exception
                ' The exception itself is not passed on: bgw receives progress -10 with the stage
                ' code e as its state. Constructions copied before the failure stay in the
                ' building.
                bgw.ReportProgress(-10, e)
            End Try

            ' Runs after success or after an exception raised once the file was open. It closes
            ' and releases the COM document, then gives back this thread's slot so one waiting
            ' thread can proceed.
            If Not tbdConstructionFile Is Nothing Then
                tbdConstructionFile.close()
                FileAccess.ClearCOMObject(tbdConstructionFile)
                tbdConstructionFile = Nothing
                SyncLock Me.Project.Building
                    Me.Project.Building.TCDThreads -= 1
                    If Me.Project.Building.TCDThreads > 0 Then Me.Project.Building.TCDAccess.Release(1)
                End SyncLock
            End If

        End Sub

    End Class

End Class

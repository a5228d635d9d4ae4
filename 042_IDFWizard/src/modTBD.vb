' Builds a TBD building model from the imported IDF data held by the project manager, and supplies
' the glazing-fitting and later reassignment helpers that step needs. WriteTBDAll sets the order
' of work: calendar, weather, constructions, building elements, internal conditions, zones, then
' surfaces with their windows and frames, internal mass, daylight factors and shading. Each stage
' reads indices that an earlier stage wrote, such as ConstrIndex, BEIndex, TBDParentSurface and
' the positions of zones and conditions. Building elements, constructions, zones and conditions
' are later found by position, so each setup routine must add objects in the order the IDF
' collections list them. Simple glazing becomes a two-pane construction whose properties DGUValue,
' DGShadingCoeff and DGLightTrans nudge until the computed values meet the targets.
' AssignTBDICsConstructions later reopens the TBD file at PM.TBDPath and reattaches constructions
' and internal conditions by name.
Option Strict Off
Option Explicit On

Imports System.IO
Imports TBD

Module modTBD


    ''' <summary>
    ''' Runs every setup stage against PM.TBD.Building in dependency order. Constructions come
    ''' before building elements, which fetch constructions by index, and internal conditions come
    ''' before zones, which fetch conditions by index. Zones come before surfaces, and a first pass
    ''' over all surfaces runs before any window or frame so that each fenestration's
    ''' TBDParentSurface is already set. theWeatherYear is used only when the GALDAVIA weather
    ''' option is on. When PM.useTas3D is set, only the calendar, weather, constructions and
    ''' internal conditions are written.
    ''' </summary>
    Public Sub WriteTBDAll(ByVal PM As clsProjectManager, ByVal theWeatherYear As GALDAVIA.WeatherYear)
        Dim myBuilding As Building = PM.TBD.Building

        ' The step and stage bars are reset and shown before any work, so progress is visible from
        ' the first stage.
        ProgStepValue(PM, 0)
        ProgStepShow(PM, True)
        ProgStageValue(PM, 0)
        ProgStageShow(PM, True)
        ProgRefresh(PM)

        'Establish building parameters
        myBuilding.northAngle = 0.0 'Always true north

        ' The null element is added before TBDBESetup, so it takes building element position 0.
        ' TBDBESetup starts at IDF index 1, which keeps each IDF building element index equal to
        ' its TBD position.
        If Not PM.useTas3D Then
            'Create null building element for use with ghost surfaces
            CreateNullBE(myBuilding)
            Application.DoEvents()
        End If

        'Set up calendar
        TBDCalendarSetup(PM)
        Application.DoEvents()

        'Set up weather data
        If PM.Options.WeatherGALDAVIA Then
            ' A GALDAVIA weather year takes precedence over an EPW file. With neither, only latitude,
            ' longitude and time zone are set.
            Functions.CopyWeatherToTBD(myBuilding, theWeatherYear)
        ElseIf PM.Options.WeatherEPW Then
            CopyEPWToTBD(myBuilding, PM.Options.FilePathEPW)
        Else
            myBuilding.latitude = PM.Options.Latitude
            myBuilding.longitude = PM.Options.Longitude
            myBuilding.timeZone = PM.Options.TimeZone
        End If

        ' Seven nominal steps drive the stage bar. At the start of step k the stage value is (k -
        ' 1) * 100 / 7, for example 200 / 7 ≈ 28.6 for step 3. Skipped steps leave a jump in the
        ' bar rather than reshuffling the fractions.
        Dim numSteps As Integer
        numSteps = 7

        'Constructions
        ProgStatusText2(PM, FmtStr("STR_TBDStep1of7"))
        ProgStepValue(PM, 0)
        ProgStepShow(PM, True)
        ProgStageValue(PM, 0)
        ProgRefresh(PM)
        ' This also runs in Tas3D mode, and its frame loop records each frame's ConstrIndex, which
        ' TBDBESetup needs.
        TBDConstructionSetup(PM, numSteps)
        Application.DoEvents()

        'Building Elements
        If Not PM.useTas3D Then
            ' Must follow TBDConstructionSetup, because each building element looks up its
            ' construction by position and each frame element uses the frame's ConstrIndex. It
            ' also records the frame BEIndex values that TBDFrameSurfaceSetup reads later.
            TBDBESetup(PM, numSteps)
            Application.DoEvents()
        End If

        'Internal Conditions
        If PM.Options.InternalConditions Then
            ProgStatusText2(PM, FmtStr("STR_TBDStep2of7"))
            ProgStepValue(PM, 0)
            ProgStageValue(PM, 100 / numSteps)
            ProgRefresh(PM)
            TBDICSetup(PM, numSteps)
            Application.DoEvents()
        End If

        'Zones
        If Not PM.useTas3D Then
            ProgStatusText2(PM, FmtStr("STR_TBDStep3of7"))
            ProgStepValue(PM, 0)
            ProgStageValue(PM, 200 / numSteps)
            ProgRefresh(PM)

            ' Zones are added in IDF order, so the later GetZone(ParentZoneIndex) and
            ' GetZone(OBoundCondObjIndex) calls land on the matching zone.
            TBDZoneSetup(PM, numSteps)
            Application.DoEvents()

            'Surfaces - Includes Windows
            ProgStatusText2(PM, FmtStr("STR_TBDStep4of7"))
            ProgStepValue(PM, 0)
            ProgStageValue(PM, 300 / numSteps)
            ProgRefresh(PM)

            ' Both surface passes share CurVal and oldVal. The first pass fills the step bar from
            ' 0 to 50 and the second from 50 to 100. oldVal only grows, so a repaint happens only
            ' when the whole-number value rises.
            Dim CurVal As Integer
            Dim oldVal As Integer
            Dim numSurfaces As Integer

            CurVal = 0
            oldVal = 0
            numSurfaces = 0

            ' First pass: each surface and any linked partner is created with holes where its
            ' windows sit. Each fenestration's TBDParentSurface is recorded here for use in the
            ' second pass.
            For Each Surf As clsIDFSurface In PM.IDF.Surfaces

                numSurfaces += 1

                TBDSurfaceSetup(PM, Surf)

                ' Example: with 10 surfaces, the third gives CInt(50 * 0.3) = 15. CInt rounds, so
                ' the bar moves in whole units.
                CurVal = CInt(50 * (numSurfaces / PM.IDF.Surfaces.Count))

                ProgStepValue(PM, CurVal)
                ProgStageValue(PM, CalculateStageBarValue(4, numSteps, CurVal))
                ProgMainValue(PM, CalculateMainBarValue(4, 5, 4, numSteps, CurVal))

                If CurVal > oldVal Then
                    ProgRefresh(PM)
                    oldVal = CurVal
                End If

                Application.DoEvents()

            Next Surf

            numSurfaces = 0

            ' Second pass: windows and frames are added only after every parent surface exists. A
            ' linked window reads the TBDParentSurface of its partner fenestration, which may sit
            ' on a surface that comes later in the first pass.
            For Each Surf As clsIDFSurface In PM.IDF.Surfaces

                numSurfaces += 1

                ' FenSurfIndex holds positions in PM.IDF.FenestrationSurfaces for the windows
                ' hosted by this surface.
                For Each z As Long In Surf.FenSurfIndex

                    Dim fs As clsIDFFenestrationSurface
                    fs = PM.IDF.FenestrationSurfaces(z)

                    'Set up created frame sub-surfaces
                    If fs.FrameAndDividerName <> "" Then
                        TBDFrameSurfaceSetup(PM, fs)
                    End If


                    'Set up windows
                    TBDFenestrationSurfaceSetup(PM, fs)
                    Application.DoEvents()

                Next

                ' Example: in the second pass with 10 surfaces, the fourth gives 50 + 50 * 0.4 =
                ' 70.
                CurVal = CInt(50 + 50 * (numSurfaces / PM.IDF.Surfaces.Count))

                ProgStepValue(PM, CurVal)
                ProgStageValue(PM, CalculateStageBarValue(4, numSteps, CurVal))
                ProgMainValue(PM, CalculateMainBarValue(4, 5, 4, numSteps, CurVal))

                If CurVal > oldVal Then
                    ProgRefresh(PM)
                    oldVal = CurVal
                End If

                Application.DoEvents()

            Next Surf

            ' Internal mass needs zones and building elements, so it stays inside the non-Tas3D
            ' branch.
            If PM.Options.InternalMass Then
                'Internal Mass
                ProgStatusText2(PM, FmtStr("STR_TBDStep5of7"))
                ProgStepValue(PM, 0)
                ProgStageValue(PM, 400 / numSteps)
                ProgRefresh(PM)
                TBDInternalMassSetup(PM)
                Application.DoEvents()
            End If


            'Daylight factors
            If PM.Options.DaylightFactorsBRE Then
                ProgStatusText2(PM, FmtStr("STR_TBDStep6of7"))
                ProgStepValue(PM, 0)
                ProgStageValue(PM, 500 / numSteps)
                ProgRefresh(PM)
                ' CalcDF reads only what is already in the TBD building (zones, surfaces, elements
                ' and constructions), so it runs after every surface and window has been added.
                CalcDF(myBuilding)
                Application.DoEvents()

            End If

            'Surface Shading
            If PM.Options.SurfaceShadingEP Then
                ProgStatusText2(PM, FmtStr("STR_TBDStep7of7"))
                ProgStepValue(PM, 0)
                ProgStageValue(PM, 600 / numSteps)
                ProgRefresh(PM)

                ApplySurfaceShading(PM)

                Application.DoEvents()
            End If

            ' Clears the status text and hides the step bar once the non-Tas3D stages finish.
            ProgStatusText2(PM, "")
            ProgStepShow(PM, False)
            ProgRefresh(PM)
            Application.DoEvents()

        End If

    End Sub


    ''' <summary>
    ''' Returns True only for a type 3 surface whose linked partner belongs to a zone with
    ''' facadeLength -1. A missing link or a missing zone gives False. CalcDF uses this to count
    ''' such surfaces like external ones.
    ''' </summary>
    Public Function isLinkToExternalZone(ByVal tbdSurf As zoneSurface) As Boolean
        isLinkToExternalZone = False
        If tbdSurf.type = CType(3, SurfaceType) Then
            If Not tbdSurf.linkSurface Is Nothing Then
                Dim s As zoneSurface
                s = tbdSurf.linkSurface

                If Not s.zone Is Nothing Then
                    If s.zone.facadeLength = -1 Then
                        'We only really need to check one such value for every surface in the zone
                        isLinkToExternalZone = True
                    End If
                End If
            End If
        End If
    End Function


    ''' <summary>
    ''' Sets each zone's daylightFactor from its glazed surfaces. For each external or externally
    ''' linked glazed surface on a non-ghost element, it adds an angle-weighted light transmittance
    ''' times area, then divides the total by the area of all the zone's surfaces. Zones and
    ''' surfaces are read by index from 0 until GetZone or GetSurface returns Nothing.
    ''' </summary>
    Public Sub CalcDF(tbdBuilding As TBD.Building)

        '*** This routine calculates the light transmittance (for external glazing only) and uses this for the DF calculation
        Dim myZone As TBD.zone
        Dim sNo As Integer

        Dim zoneAreaSum As Double

        Dim surfLightTransSum As Double

        Dim isLinkToExtZ As Boolean

        Dim ez As TBD.zoneSurface
        Dim myBE As TBD.buildingElement
        Dim myCons As Construction

        Dim myLightTrans As Single
        Dim mySurfArea As Single
        Dim mySurfInc As Single

        Dim anglePastEmbrasure As Single

        'For each zone
        Dim z As Integer
        z = 0
        Do While Not tbdBuilding.GetZone(z) Is Nothing

            myZone = tbdBuilding.GetZone(z)

            'Find sum of floor areas and surface transmittance x area. DF = (surfL x surfArea) / ZoneArea
            zoneAreaSum = 0
            ' Example: a zone whose surfaces total 200 of area, with one qualifying term of 90,
            ' ends with daylightFactor 90 / 200 = 0.45.
            surfLightTransSum = 0

            'For each surface
            sNo = 0
            Do While Not myZone.GetSurface(sNo) Is Nothing

                ez = myZone.GetSurface(sNo)

                'Sum zone areas
                zoneAreaSum = zoneAreaSum + ez.area

                'Find other end of connection where surfaces are back to back
                isLinkToExtZ = isLinkToExternalZone(ez)

                'If link to external zone, or external surface then calculate surface area
                If ez.type = CType(0, TBD.SurfaceType) Or isLinkToExtZ Then
                    myBE = ez.buildingElement

                    If Not myBE.ghost Then
                        myCons = myBE.GetConstruction

                        If myCons.type = CType(2, TBD.ConstructionTypes) Then

                            myLightTrans = myCons.lightTransmittance

                            mySurfArea = ez.area
                            mySurfInc = ez.inclination

                            ' Below inclination 90 the weight falls linearly, from 90 at
                            ' inclination 0 to just over 45 near 90. Example: inclination 60 gives
                            ' 60 / 90 * 45 = 30 and a weight of 90 - 30 = 60. With light
                            ' transmittance 0.76 and area 2, the term is 60 * 0.76 / 0.76 * 2 =
                            ' 120.
                            If ez.inclination < 90 Then
                                anglePastEmbrasure = CSng(mySurfInc / 90.0#)

                                Dim anglePastEmbrasureDEG, adjacentAngleDEG As Single
                                anglePastEmbrasureDEG = CSng(anglePastEmbrasure * 45.0#)
                                adjacentAngleDEG = CSng(90.0# - anglePastEmbrasureDEG)
                                Dim heightOfDoorWithEmbrasure As Single
                                'Assume FH ratio = 1
                                heightOfDoorWithEmbrasure = CSng(adjacentAngleDEG * myLightTrans / 0.76) * mySurfArea

                                surfLightTransSum = surfLightTransSum + heightOfDoorWithEmbrasure

                            Else

                                ' Inclination 90 or more uses a fixed weight of 45. With
                                ' transmittance 0.76 and area 2, the term is 45 * 2 = 90.
                                Dim planOfDoorsAllDEG, planOfDoorsAllArea As Single

                                planOfDoorsAllDEG = CSng(45.0# * myLightTrans) / 0.76
                                'FH ratio assumed to be 1.
                                planOfDoorsAllArea = planOfDoorsAllDEG * mySurfArea

                                surfLightTransSum = surfLightTransSum + planOfDoorsAllArea

                            End If

                        End If
                    End If

                End If

                sNo = sNo + 1
            Loop

            'Calculate DF
            myZone.daylightFactor = CSng(surfLightTransSum / zoneAreaSum)

            z = z + 1
        Loop


    End Sub


    ''' <summary>
    ''' Adds one ghost building element named by the LBL_Null string. Setting ghost to 1 is what
    ''' CalcDF's Not myBE.ghost test excludes.
    ''' </summary>
    Public Sub CreateNullBE(ByRef myBuilding As Building)

        Dim myBE As buildingElement

        myBE = myBuilding.AddBuildingElement
        myBE.name = FmtStr("LBL_Null")
        myBE.ghost = 1

    End Sub


    ''' <summary>
    ''' Adds one TBD zone per IDF zone, in IDF order, each with a single room, and files each zone
    ''' into zone groups. Group 0 is created first and collects every zone whose multiplier is below
    ''' 2. A zone named in an IDF zone list also joins a group named after that list. A zone with a
    ''' multiplier of 2 or more joins a group named for that multiplier instead of group 0. When the
    ''' internal conditions option is on, a condition is assigned by index, so TBDICSetup must have
    ''' run first.
    ''' </summary>
    Public Sub TBDZoneSetup(ByVal PM As clsProjectManager, ByVal numSteps As Integer)

        Dim i As Long

        Dim IDFImportF As clsIDFZone
        Dim myZone As TBD.zone

        Dim z As Long
        Dim found As Boolean

        Dim zoneGroupName As String
        Dim myBuilding As TBD.Building

        Dim zoneGroup As TBD.ZoneGroup
        Dim zoneGroupIns As TBD.ZoneGroup

        Dim CurVal As Integer
        Dim oldVal As Integer

        CurVal = 0
        oldVal = 0

        myBuilding = PM.TBD.Building

        ' This group is added before any other, so it is always group 0; the Else branch below and
        ' the final rename both rely on that.
        zoneGroupIns = myBuilding.AddZoneGroup

        zoneGroupIns.name = FmtStr("LBL_Zones")

        For i = 0 To PM.IDF.Zones.Count - 1

            IDFImportF = PM.IDF.Zones(i)

            myZone = myBuilding.AddZone

            'Zone grouping by zone lists
            For n As Integer = 0 To PM.IDF.ZoneLists.Count - 1
                Dim myZoneList As clsIDFZoneList
                myZoneList = PM.IDF.ZoneLists(n)
                For m As Integer = 0 To myZoneList.ZoneNames.Count - 1
                    If myZoneList.ZoneNames(m) = IDFImportF.Name Then
                        zoneGroupName = myZoneList.Name

                        'Get zone group if it exists.

                        found = False
                        z = 0

                        ' Searches by name over the groups added so far, reading indices from 0
                        ' until GetZoneGroup returns Nothing or a match is found. A group is
                        ' created only when no match exists.
                        Do While Not myBuilding.GetZoneGroup(z) Is Nothing And Not found

                            zoneGroup = myBuilding.GetZoneGroup(z)

                            If zoneGroup.name = zoneGroupName Then
                                found = True
                                zoneGroup.InsertZone(myZone)

                            End If

                            z = z + 1
                        Loop

                        'Create new zone group if none is found
                        If Not found Then
                            Dim newZoneGroup As TBD.ZoneGroup
                            newZoneGroup = myBuilding.AddZoneGroup
                            newZoneGroup.name = zoneGroupName
                            newZoneGroup.InsertZone(myZone)
                        End If

                        Exit For
                    End If
                Next
            Next

            'Juggle zone groups, or create new zone group if specified zone multiplicity > 1.
            If IDFImportF.Multiplier >= 2 Then
                'Get zone group if it exists.

                zoneGroupName = FmtStr("FMT_Multiplicity", CStr(IDFImportF.Multiplier))

                ' Zones with the same multiplier share one group: for example, every zone with
                ' multiplier 3 goes into the group named by FMT_Multiplicity with "3". The group
                ' is created the first time it is needed.
                found = False
                z = 0

                Do While Not myBuilding.GetZoneGroup(z) Is Nothing And Not found

                    zoneGroup = myBuilding.GetZoneGroup(z)

                    If zoneGroup.name = zoneGroupName Then
                        found = True
                        zoneGroup.InsertZone(myZone)

                    End If

                    z = z + 1
                Loop

                'Create new zone group if none is found
                If Not found Then
                    Dim newZoneGroup As TBD.ZoneGroup
                    newZoneGroup = myBuilding.AddZoneGroup
                    newZoneGroup.name = zoneGroupName
                    newZoneGroup.InsertZone(myZone)
                End If


            Else
                ' Zones with a multiplier of 0 or 1 go to group 0, in addition to any list groups
                ' they joined above.
                myBuilding.GetZoneGroup(0).InsertZone(myZone)
            End If

            myZone.name = IDFImportF.Name
            myZone.description = IDFImportF.OurDescription

            'Set colour of zone based on colour of index.
            myZone.colour = NewColourFromIndex(i)

            myZone.floorArea = IDFImportF.Area
            myZone.volume = IDFImportF.Volume

            myZone.facadeLength = IDFImportF.FacadeLength
            myZone.exposedPerimeter = IDFImportF.ExposedPerimeter

            'Assume square floor dimensions
            myZone.length = Math.Pow(myZone.floorArea, 0.5)

            ' Length assumes a square floor, so an area of 25 gives 5. A zero area falls back to
            ' the diagonal of a square with side FacadeLength / 4: a facade length of 20 gives
            ' Hypot(5, 5) ≈ 7.07.
            If myZone.length = 0 Then
                DBGMSG(PM, "Zone length zero")
                myZone.length = Hypot(IDFImportF.FacadeLength / 4, IDFImportF.FacadeLength / 4)
            End If

            ' With GroupICs the zone takes the shared condition at its TBDICIndex. Otherwise
            ' TBDICSetup created one condition per zone in zone order, so condition i belongs to
            ' zone i.
            If PM.Options.InternalConditions Then
                If PM.Options.GroupICs Then
                    myZone.AssignIC(myBuilding.GetIC(IDFImportF.TBDICIndex), True)
                Else
                    myZone.AssignIC(myBuilding.GetIC(CInt(i)), True)
                End If
            End If

            'Could introduce a parameter here to decide how many rooms to assign to each zone.
            Dim myRoom As TBD.room
            ' Each zone gets one room. TBDSurfaceSetup and the window routines always attach room
            ' surfaces to GetRoom(0).
            myRoom = myZone.AddRoom

            myRoom.name = FmtStr("FMT_Room", myZone.name)
            myRoom.floorArea = myZone.floorArea
            myRoom.volume = myZone.volume

            ' Example: the 2nd of 8 zones gives CInt(100 * 2 / 8) = 25.
            CurVal = CInt(100 * ((i + 1) / PM.IDF.Zones.Count))
            ProgStepValue(PM, CurVal)
            ProgStageValue(PM, CalculateStageBarValue(3, numSteps, CSng(100 * ((i + 1) / PM.IDF.Zones.Count))))
            ProgMainValue(PM, CalculateMainBarValue(4, 5, 3, numSteps, CSng(100 * ((i + 1) / PM.IDF.Zones.Count))))

            If CurVal > oldVal Then
                ProgRefresh(PM)
                oldVal = CurVal
            End If

            Application.DoEvents()

        Next


        ' Group 0 is renamed only when at least one other group was created by the zone lists or
        ' multipliers.
        If Not myBuilding.GetZoneGroup(1) Is Nothing Then
            myBuilding.GetZoneGroup(0).name = FmtStr("LBL_UniqueZones")
        End If

    End Sub


    ''' <summary>
    ''' Called when construction skipIndex is left out of the TBD file. Every building element
    ''' pointing at a later construction has its AdjustConstructionIndex raised by one, so
    ''' TBDBESetup can subtract it to get the TBD position. Example: with constructions 0, 1 and 2,
    ''' and 1 skipped, an element using 2 gains one adjustment and maps to TBD construction 1.
    ''' </summary>
    Private Sub AdjustConstructionIndices(ByVal PM As clsProjectManager, ByVal skipIndex As Integer)
        For Each IDFTBDBE As clsIDFTBDBuildingElement In PM.IDF.TBDBEs
            If IDFTBDBE.ConstructionIndex > skipIndex Then
                IDFTBDBE.AdjustConstructionIndex += 1
            End If
        Next
    End Sub


    ''' <summary>
    ''' Adds TBD constructions, then one single-layer opaque construction per frame, and counts them
    ''' in numCons so that each frame's ConstrIndex equals its TBD position. With
    ''' UnusedConstructions set, every IDF construction except those flagged IsIRT is written.
    ''' Otherwise one construction is written per building element from index 1, stopping at the
    ''' first element whose AdjustConstructionIndex is -789. Layers are added from the last IDF
    ''' layer to the first.
    ''' </summary>
    Public Sub TBDConstructionSetup(ByVal PM As clsProjectManager, ByVal numSteps As Integer)

        Dim cMat As Long
        Dim iMat As Long

        Dim IDFImportBE As clsIDFTBDBuildingElement
        Dim cons As clsIDFConstruction

        Dim TBDCons As TBD.Construction

        Dim mat As clsIDFMaterial
        Dim myPane As clsIDFPane
        Dim myGas As clsIDFWindowGas

        Dim TBDMat As TBD.material
        Dim i As Long
        Dim myBuilding As TBD.Building

        Dim myFrame As clsIDFFrame

        myBuilding = PM.TBD.Building

        Dim numCons As Long
        numCons = 0

        ' A skipped IsIRT construction shifts the TBD positions of all later constructions, and
        ' AdjustConstructionIndices records that shift for TBDBESetup.
        If PM.Options.UnusedConstructions Then

            For i = 0 To PM.IDF.Constructions.Count - 1

                cons = PM.IDF.Constructions(i)

                If cons.IsIRT Then
                    AdjustConstructionIndices(PM, CInt(i))
                Else
                    numCons = numCons + 1

                    TBDCons = myBuilding.AddConstruction(Nothing)
                    TBDCons.name = cons.Name

                    ' Additional heat transfer is added only when the thermal bridging option is
                    ' on and the construction is exposed or on the ground.
                    If PM.Options.ThermalBridging Then
                        If cons.IsExposedOrGround Then
                            TBDCons.additionalHeatTransfer = PM.Options.AdditionalHeatTransfer
                        End If
                    End If

                    iMat = cons.MaterialName.Count - 1

                    If Not cons.IsGlass Then
                        TBDCons.type = CType(1, TBD.ConstructionTypes) 'Opaque

                        ' Layers are walked backwards, so TBD material 1 is the last IDF layer.
                        ' Example: layers 0, 1 and 2 are added in the order 2, 1, 0.
                        For cMat = iMat To 0 Step -1

                            mat = PM.IDF.Materials(cons.MaterialIndex(cMat))

                            TBDMat = TBDCons.AddMaterial

                            TBDMat.name = mat.Name

                            If mat.IsAirGap Then

                                'Air gap modelled as a gas layer sized to give the gap's thermal resistance
                                TBDMat.description = mat.OurDescription
                                TBDMat.type = 4
                                TBDMat.width = 0.01
                                TBDMat.vapourDiffusionFactor = 1

                                ' The width of 0.01 and coefficient of 1.25 are only starting
                                ' values; OpaqueGasFromRVal replaces both from the gap's thermal
                                ' resistance.
                                TBDMat.convectionCoefficient = 1.25
                                OpaqueGasFromRVal(PM, TBDMat, mat.ThermResist)

                            Else

                                TBDMat.convectionCoefficient = 0
                                TBDMat.externalEmissivity = mat.ThermalAbs
                                ' Each reflectance is one minus the matching absorptance on both
                                ' faces; for example, a solar absorptance of 0.7 gives 0.3.
                                TBDMat.externalLightReflectance = 1 - mat.VisibleAbs
                                TBDMat.externalSolarReflectance = 1 - mat.SolarAbs
                                TBDMat.internalEmissivity = mat.ThermalAbs
                                TBDMat.internalLightReflectance = 1 - mat.VisibleAbs
                                TBDMat.internalSolarReflectance = 1 - mat.SolarAbs
                                TBDMat.type = 2
                                TBDMat.vapourDiffusionFactor = 99999

                                If mat.HasProperties Then
                                    TBDMat.conductivity = mat.Conductivity
                                    TBDMat.density = mat.Density
                                    TBDMat.description = mat.OurDescription
                                    TBDMat.specificHeat = mat.SpecificHeat
                                    TBDMat.width = mat.Thickness
                                Else
                                    'Define uninsulated laminar layers in structure (zero thermal mass)
                                    'k = 1 / (0.01 / R)
                                    TBDMat.conductivity = CSng(0.01 / mat.ThermResist)
                                    ' With width 0.01, the layer resistance (width / conductivity)
                                    ' equals the given R: R 0.5 gives conductivity 0.02, and 0.01
                                    ' / 0.02 = 0.5. A density of 0.001 and specific heat of 100
                                    ' leave almost no heat capacity.
                                    TBDMat.density = 0.001
                                    TBDMat.description = LinkStrings(FmtStr("STR_ZeroThermalMassLayer"), mat.OurDescription)
                                    TBDMat.specificHeat = 100
                                    TBDMat.type = 2
                                    TBDMat.vapourDiffusionFactor = 99999
                                    TBDMat.width = 0.01
                                End If

                            End If


                        Next

                    Else
                        ' Glazing is either a simple glazing system, turned into a fitted double
                        ' pane by CreateNewDG, or a layer list of alternating panes and gases.
                        TBDCons.type = CType(2, TBD.ConstructionTypes) 'Glazing

                        If cons.IsSimpleGlazing Then
                            CreateNewDG(PM, TBDCons, cons)

                        Else
                            For iMat = iMat To 0 Step -1

                                ' Even IDF positions are panes and odd ones are gases: for
                                ' example, pane, gas, pane at positions 0, 1 and 2.
                                If iMat Mod 2 = 0 Then
                                    myPane = PM.IDF.Panes(cons.MaterialIndex(iMat))

                                    TBDMat = TBDCons.AddMaterial()

                                    TBDMat.type = 3
                                    TBDMat.name = myPane.Name
                                    TBDMat.width = myPane.Thickness
                                    TBDMat.conductivity = myPane.Conductivity
                                    TBDMat.vapourDiffusionFactor = 99999

                                    TBDMat.solarTransmittance = myPane.SolarTrans
                                    TBDMat.externalSolarReflectance = myPane.FrontSolarRefl
                                    TBDMat.internalSolarReflectance = myPane.BackSolarRefl

                                    TBDMat.lightTransmittance = myPane.VisTrans
                                    TBDMat.externalLightReflectance = myPane.FrontVisRefl
                                    TBDMat.internalLightReflectance = myPane.BackVisRefl

                                    TBDMat.externalEmissivity = myPane.FrontIREmiss
                                    TBDMat.internalEmissivity = myPane.BackIREmiss

                                Else  'Gas
                                    myGas = PM.IDF.WindowGases(cons.MaterialIndex(iMat))

                                    TBDMat = TBDCons.AddMaterial()

                                    TBDMat.type = 4
                                    TBDMat.name = myGas.Name
                                    TBDMat.width = myGas.Thickness
                                    TBDMat.convectionCoefficient = myGas.ConvCoeff
                                    TBDMat.vapourDiffusionFactor = 1
                                    ' The gas layer keeps the IDF convection coefficient; its
                                    ' description is a fixed label string.
                                    TBDMat.description = FmtStr("LBL_ConvCoeffBSEN673")
                                End If

                            Next

                        End If

                    End If

                    ' Constructions fill the step bar from 0 to 90; TBDBESetup then fills it from
                    ' 90 to 100.
                    ProgStepValue(PM, CInt(90 * ((i + 1) / PM.IDF.Constructions.Count)))
                    ProgStageValue(PM, CalculateStageBarValue(1, numSteps, CSng(90 * ((i + 1) / PM.IDF.Constructions.Count))))
                    ProgMainValue(PM, CalculateMainBarValue(4, 5, 1, numSteps, CSng(90 * ((i + 1) / PM.IDF.Constructions.Count))))

                    ProgRefresh(PM)

                    Application.DoEvents()

                End If

            Next

        Else

            ' Index 0 of TBDBEs is not written, so construction k here comes from element k + 1.
            ' This matches cn = i - 1 in TBDBESetup.
            For i = 1 To PM.IDF.TBDBEs.Count - 1 'Do not start from index of instance variables

                'Functional array distributed by record type.
                IDFImportBE = PM.IDF.TBDBEs(i)

                ' A value of -789 ends the loop: setting i to the last index makes Next leave it,
                ' so no construction is written for this element or any later one.
                If IDFImportBE.AdjustConstructionIndex = -789 Then
                    'quit for loop
                    i = PM.IDF.TBDBEs.Count - 1
                Else

                    cons = PM.IDF.Constructions(IDFImportBE.ConstructionIndex)

                    numCons = numCons + 1

                    TBDCons = myBuilding.AddConstruction(Nothing)
                    TBDCons.name = cons.Name

                    If PM.Options.ThermalBridging Then
                        If cons.IsExposedOrGround Then
                            TBDCons.additionalHeatTransfer = PM.Options.AdditionalHeatTransfer
                        End If
                    End If

                    iMat = cons.MaterialName.Count - 1

                    If Not cons.IsGlass Then
                        TBDCons.type = CType(1, TBD.ConstructionTypes) 'Opaque

                        For cMat = iMat To 0 Step -1

                            mat = PM.IDF.Materials(cons.MaterialIndex(cMat))

                            TBDMat = TBDCons.AddMaterial

                            TBDMat.name = mat.Name

                            If mat.IsAirGap Then

                                'Air gap modelled as a gas layer sized to give the gap's thermal resistance
                                TBDMat.description = mat.OurDescription
                                TBDMat.type = 4
                                TBDMat.width = 0.01
                                TBDMat.vapourDiffusionFactor = 1

                                TBDMat.convectionCoefficient = 1.25
                                OpaqueGasFromRVal(PM, TBDMat, mat.ThermResist)

                            Else

                                TBDMat.convectionCoefficient = 0
                                TBDMat.externalEmissivity = mat.ThermalAbs
                                TBDMat.externalLightReflectance = 1 - mat.VisibleAbs
                                TBDMat.externalSolarReflectance = 1 - mat.SolarAbs
                                TBDMat.internalEmissivity = mat.ThermalAbs
                                TBDMat.internalLightReflectance = 1 - mat.VisibleAbs
                                TBDMat.internalSolarReflectance = 1 - mat.SolarAbs
                                TBDMat.type = 2
                                TBDMat.vapourDiffusionFactor = 99999

                                If mat.HasProperties Then
                                    TBDMat.conductivity = mat.Conductivity
                                    TBDMat.density = mat.Density
                                    TBDMat.description = mat.OurDescription
                                    TBDMat.specificHeat = mat.SpecificHeat
                                    TBDMat.width = mat.Thickness
                                Else
                                    'Define uninsulated laminar layers in structure (zero thermal mass)
                                    'k = 1 / (0.01 / R)
                                    TBDMat.conductivity = CSng(0.01 / mat.ThermResist)
                                    TBDMat.density = 0.001
                                    TBDMat.description = LinkStrings(FmtStr("STR_ZeroThermalMassLayer"), mat.OurDescription)
                                    TBDMat.specificHeat = 100
                                    TBDMat.width = 0.01

                                End If

                                ' materialWidth is 1-based and uses the same reversed order as the
                                ' layers. With iMat 2, cMat 2 fills slot 1 and cMat 0 fills slot
                                ' 3.
                                TBDCons.materialWidth(1 + iMat - cMat) = TBDMat.width


                            End If

                        Next

                    Else
                        TBDCons.type = CType(2, TBD.ConstructionTypes) 'Glazing

                        If cons.IsSimpleGlazing Then
                            CreateNewDG(PM, TBDCons, cons)

                        Else
                            For cMat = iMat To 0 Step -1

                                If cMat Mod 2 = 0 Then
                                    myPane = PM.IDF.Panes(cons.MaterialIndex(cMat))

                                    TBDMat = TBDCons.AddMaterial()

                                    TBDCons.materialWidth(1 + iMat - cMat) = myPane.Thickness

                                    TBDMat.type = 3
                                    TBDMat.name = myPane.Name
                                    TBDMat.width = myPane.Thickness
                                    TBDMat.conductivity = myPane.Conductivity
                                    TBDMat.vapourDiffusionFactor = 99999

                                    TBDMat.solarTransmittance = myPane.SolarTrans
                                    TBDMat.externalSolarReflectance = myPane.FrontSolarRefl
                                    TBDMat.internalSolarReflectance = myPane.BackSolarRefl

                                    TBDMat.lightTransmittance = myPane.VisTrans
                                    TBDMat.externalLightReflectance = myPane.FrontVisRefl
                                    TBDMat.internalLightReflectance = myPane.BackVisRefl

                                    TBDMat.externalEmissivity = myPane.FrontIREmiss
                                    TBDMat.internalEmissivity = myPane.BackIREmiss

                                Else  'Gas
                                    myGas = PM.IDF.WindowGases(cons.MaterialIndex(cMat))
                                    TBDMat = TBDCons.AddMaterial()

                                    TBDCons.materialWidth(1 + iMat - cMat) = myGas.Thickness

                                    TBDMat.type = 4
                                    TBDMat.name = myGas.Name
                                    TBDMat.width = myGas.Thickness
                                    TBDMat.convectionCoefficient = myGas.ConvCoeff
                                    TBDMat.vapourDiffusionFactor = 1

                                    TBDMat.description = FmtStr("LBL_ConvCoeffBSEN673")
                                End If

                            Next

                        End If

                    End If


                    ProgStepValue(PM, CInt(90 * ((i + 1) / PM.IDF.TBDBEs.Count)))
                    ProgStageValue(PM, CalculateStageBarValue(1, numSteps, CSng(90 * ((i + 1) / PM.IDF.TBDBEs.Count))))
                    ProgMainValue(PM, CalculateMainBarValue(4, 5, 1, numSteps, CSng(90 * ((i + 1) / PM.IDF.TBDBEs.Count))))

                    ProgRefresh(PM)

                    Application.DoEvents()

                End If

            Next

        End If

        ' Frame constructions are appended after all others. Each frame records numCons before the
        ' add as its ConstrIndex, which TBDBESetup reads; for example, with 12 constructions
        ' already written, the first frame gets ConstrIndex 12.
        For i = 0 To PM.IDF.Frames.Count - 1
            myFrame = PM.IDF.Frames(CInt(i))

            myFrame.ConstrIndex = numCons

            'Create new dummy construction for frame
            TBDCons = myBuilding.AddConstruction(Nothing)
            numCons = numCons + 1

            TBDCons.name = myFrame.Name
            TBDCons.type = CType(1, TBD.ConstructionTypes) 'Opaque

            TBDMat = TBDCons.AddMaterial

            ' The frame becomes one layer 0.01 wide whose conductivity is 0.01 times the
            ' conductance, so width / conductivity gives back 1 / conductance. A conductance of 5
            ' gives conductivity 0.05 and resistance 0.01 / 0.05 = 0.2.
            TBDMat.conductivity = CSng(0.01 * myFrame.FrameConductance)
            TBDMat.convectionCoefficient = 0
            TBDMat.density = 0.001
            TBDMat.description = FmtStr("STR_ZeroThermalMassLayer")
            TBDMat.externalEmissivity = myFrame.FrameEmissivity
            TBDMat.externalLightReflectance = 1 - myFrame.FrameVisibleAbs
            TBDMat.externalSolarReflectance = 1 - myFrame.FrameSolarAbs
            TBDMat.internalEmissivity = myFrame.FrameEmissivity
            TBDMat.internalLightReflectance = 1 - myFrame.FrameVisibleAbs
            TBDMat.internalSolarReflectance = 1 - myFrame.FrameSolarAbs
            TBDMat.name = myFrame.Name
            TBDMat.specificHeat = 100
            TBDMat.type = 2
            TBDMat.vapourDiffusionFactor = 99999
            TBDMat.width = 0.01

            ' A zero conductance would give zero conductivity, so it is logged and replaced by
            ' 0.0001.
            If myFrame.FrameConductance = 0 Then
                AddCommentToLogFile(PM, FmtStr("FMT_ZeroConductivityNotAllowedForNAME", myFrame.Name))
                TBDMat.conductivity = 0.0001
            End If

            TBDCons.materialWidth(1) = TBDMat.width

            ' Frames add heat transfer when exposed, whether or not the thermal bridging option is
            ' set.
            If myFrame.IsExposed Then
                TBDCons.additionalHeatTransfer = PM.Options.AdditionalHeatTransfer
            End If

        Next

    End Sub


    ''' <summary>
    ''' Sets a gas layer's convection coefficient h to 1 / R minus the constant aisl, and its width
    ''' to 0.025 / h. Example: R 0.18 gives h ≈ 5.556 - 4.206 = 1.350 and width ≈ 0.0185. A negative
    ''' h, which occurs when R exceeds 1 / aisl (about 0.238), is replaced by 0.25 with width 0.1
    ''' and a log entry. An h from 0 up to 1.25 only raises a debug message.
    ''' </summary>
    Public Sub OpaqueGasFromRVal(ByVal PM As clsProjectManager, ByRef myMat As TBD.material, ByVal myRVal As Single)

        Dim h As Double
        Dim aisl As Double

        aisl = 4.205834518581818

        h = 1 / myRVal - aisl
        myMat.convectionCoefficient = CSng(h)
        myMat.width = CSng(0.025 / h)

        If h < 1.25 Then
            DBGMSG(PM, "Small convection coefficient. Probably downward flow.")
            If h < 0 Then
                h = 0.25
                myMat.convectionCoefficient = CSng(h)
                myMat.width = CSng(0.025 / h)
                AddCommentToLogFile(PM, FmtStr("FMT_SmallConvCoeffPlaceholder", myMat.name))

            End If
        End If

    End Sub

    ''' <summary>
    ''' Adds one TBD building element per IDF element from index 1, in order, then one per frame.
    ''' Each element gets the construction at its mapped position, a thickness from UpdateThickness,
    ''' a colour by index and the IDF element type. Frame elements get type 15 and record their
    ''' BEIndex for TBDFrameSurfaceSetup.
    ''' </summary>
    Public Sub TBDBESetup(ByVal PM As clsProjectManager, ByVal numSteps As Integer)

        Dim i As Long
        Dim IDFImportBE As clsIDFTBDBuildingElement

        Dim myBE As TBD.buildingElement
        Dim myBuilding As TBD.Building
        Dim cn As Long

        Dim myFrame As clsIDFFrame

        myBuilding = PM.TBD.Building

        Dim numBEs As Long
        ' numBEs counts as though position 0 were already taken, matching the null element that
        ' CreateNullBE adds first. After the loop it equals TBDBEs.Count.
        numBEs = 1  'Starts at unity as skips first counter.

        For i = 1 To PM.IDF.TBDBEs.Count - 1

            IDFImportBE = PM.IDF.TBDBEs(i)

            myBE = myBuilding.AddBuildingElement()

            numBEs = numBEs + 1

            If PM.Options.UnusedConstructions Then
                ' Subtracting the adjustment gives the construction's TBD position after any
                ' skipped constructions; see AdjustConstructionIndices.
                cn = IDFImportBE.ConstructionIndex - IDFImportBE.AdjustConstructionIndex
                myBE.AssignConstruction(myBuilding.GetConstruction(cn))
            Else
                ' Without skipping, TBDConstructionSetup wrote construction i - 1 for element i.
                cn = i - 1
                myBE.AssignConstruction(myBuilding.GetConstruction(cn))

            End If

            UpdateThickness(myBE)

            myBE.colour = NewColourFromIndex(i - 1)
            myBE.name = IDFImportBE.Name

            myBE.BEType = IDFImportBE.BEType

            ' Elements fill the step bar from 90 to 100, after the constructions' 0 to 90.
            ProgStepValue(PM, CInt(90 + 10 * ((i + 1) / PM.IDF.TBDBEs.Count)))
            ProgStageValue(PM, CalculateStageBarValue(1, numSteps, CSng(90 + 10 * ((i + 1) / PM.IDF.TBDBEs.Count))))
            ProgMainValue(PM, CalculateMainBarValue(4, 5, 1, numSteps, CSng(90 + 10 * ((i + 1) / PM.IDF.TBDBEs.Count))))

            ProgRefresh(PM)

            Application.DoEvents()

        Next

        'Create dummy construction elements to represent frames
        For i = 0 To PM.IDF.Frames.Count - 1

            myFrame = PM.IDF.Frames(CInt(i))
            ' Frame elements follow the regular ones. With TBDBEs.Count 5 (indices 1 to 4 plus the
            ' null element at 0), the first frame gets BEIndex 5.
            myFrame.BEIndex = numBEs

            myBE = myBuilding.AddBuildingElement()
            myBE.name = myFrame.Name
            myBE.AssignConstruction(myBuilding.GetConstruction(CInt(myFrame.ConstrIndex)))

            UpdateThickness(myBE)

            ' The colour index continues the i - 1 sequence used for the regular elements.
            myBE.colour = NewColourFromIndex(numBEs - 1)
            myBE.BEType = 15

            numBEs = numBEs + 1

        Next


    End Sub

    ''' <summary>
    ''' Sets the element's width to the sum of its construction's layer widths times 10000, walking
    ''' the materials from 1 until Nothing. Example: layers of 0.1 and 0.02 give 0.12 * 10000 =
    ''' 1200.
    ''' </summary>
    Public Sub UpdateThickness(ByRef myBE As TBD.buildingElement)
        Dim i As Integer
        Dim myCons As TBD.Construction

        Dim thickness As Single
        Dim totalThickness As Single

        totalThickness = 0

        myCons = myBE.GetConstruction

        i = 1

        Do While Not myCons.materials(i) Is Nothing
            thickness = myCons.materials(i).width
            totalThickness = totalThickness + thickness
            i = i + 1
        Loop

        myBE.width = totalThickness * 10000

    End Sub


    ''' <summary>
    ''' Adds a zone surface and a room surface for one IDF surface in its parent zone, with one hole
    ''' per hosted window. For linked surfaces it also adds a mirrored partner in the other zone.
    ''' Reverse-side surfaces are skipped because their partner creates both sides. Vertices are
    ''' stored relative to their zone, so each coordinate is offset by the owning zone's origin;
    ''' mySurf.TBDSurface and each window's TBDParentSurface are recorded for later stages.
    ''' </summary>
    Public Sub TBDSurfaceSetup(ByVal PM As clsProjectManager, ByRef mySurf As clsIDFSurface)

        Dim ZOut As clsIDFZone
        Dim WindowOut As clsIDFFenestrationSurface
        Dim myBuilding As TBD.Building
        Dim ez As TBD.zoneSurface
        Dim exz As TBD.zoneSurface

        Dim myRS As TBD.RoomSurface
        Dim exm As TBD.RoomSurface

        Dim sx As Single
        Dim sy As Single
        Dim sz As Single

        Dim v As Long

        myBuilding = PM.TBD.Building

        If mySurf.IsTheReverseSide Then
            'Skip
        Else
            'Find parent zone
            ZOut = mySurf.ParentZone(PM)

            Dim myZone As TBD.zone
            myZone = myBuilding.GetZone(CInt(mySurf.ParentZoneIndex))

            ez = myZone.AddSurface
            ' Altitude is the zone origin height plus the midpoint of the surface's height range.
            ' For example, ZOrigin 3 with MinZ 0 and MaxZ 2.5 gives 4.25.
            ez.altitude = ZOut.ZOrigin + (mySurf.MinZ + mySurf.MaxZ) / 2
            ez.altitudeRange = mySurf.MaxZ - mySurf.MinZ
            ez.area = mySurf.SurfaceArea

            'Look up corresponding element index.
            ez.buildingElement = myBuilding.GetBuildingElement(CInt(mySurf.BEIndex))

            ez.inclination = mySurf.Inclination
            ez.orientation = mySurf.Orientation

            ez.planHydraulicDiameter = mySurf.PlanPerimeter

            mySurf.TBDSurface = ez

            ez.type = mySurf.TBDSurfType(PM)

            'Add room
            myRS = myZone.GetRoom(0).AddSurface
            myRS.area = ez.area
            myRS.zoneSurface = ez
            ' Each room surface gets one perimeter with one face; the window holes below are added
            ' to that same perimeter.
            myRS.CreatePerimeter()
            myRS.GetPerimeter.CreateFace()

            'Add vertices
            For v = mySurf.noVertices() - 1 To 0 Step -1

                ' The primary side's vertices are added in reverse, from the last to the first.
                ' The linked copy below walks the same list forwards, giving it the opposite
                ' winding.
                sx = ZOut.XOrigin + mySurf.VH(v, 0)
                sy = ZOut.YOrigin + mySurf.VH(v, 1)
                sz = ZOut.ZOrigin + mySurf.VH(v, 2)

                myRS.GetPerimeter.GetFace.AddCoordinate(sx, sy, sz)

            Next

            'Add windows / holes / doors with coords
            For f As Integer = 0 To mySurf.FenSurfIndex.Count - 1

                WindowOut = PM.IDF.FenestrationSurfaces(CInt(mySurf.FenSurfIndex(f)))

                ' Recorded here so the second pass in WriteTBDAll can attach the window's pane and
                ' frame room surfaces to this room surface.
                WindowOut.TBDParentSurface = myRS 'Need to do room windows too

                myRS.GetPerimeter.AddHole()

                For v = WindowOut.noVertices() - 1 To 0 Step -1

                    sx = ZOut.XOrigin + WindowOut.FrVH(v, 0)
                    sy = ZOut.YOrigin + WindowOut.FrVH(v, 1)
                    sz = ZOut.ZOrigin + WindowOut.FrVH(v, 2)

                    ' Hole f matches position f in FenSurfIndex, because holes are added in the
                    ' same loop order.
                    myRS.GetPerimeter.GetHole(f).AddCoordinate(sx, sy, sz)

                Next
            Next

            ' For linked surfaces, OBoundCondObjIndex is used as the index of the partner zone.
            If mySurf.isLink() Then

                Dim myZoneOB As TBD.zone
                myZoneOB = myBuilding.GetZone(CInt(mySurf.OBoundCondObjIndex))

                'Add the linked surface
                exz = myZoneOB.AddSurface
                exz.altitude = ez.altitude
                exz.altitudeRange = ez.altitudeRange
                exz.area = ez.area

                exz.buildingElement = ez.buildingElement

                ' The partner faces the other way: inclination 90 stays 90, 0 becomes 180, and
                ' orientation 270 becomes 450 - 360 = 90.
                exz.inclination = 180 - ez.inclination
                exz.orientation = ez.orientation + 180
                If exz.orientation >= 360 Then
                    exz.orientation = exz.orientation - 360
                End If

                exz.planHydraulicDiameter = ez.planHydraulicDiameter

                ' The partner is marked reversed, given type 3 and cross-linked;
                ' isLinkToExternalZone later follows that link.
                exz.reversed = True
                exz.type = CType(3, SurfaceType)

                exz.linkSurface = ez
                ez.linkSurface = exz

                'Add room for boundary surface.
                exm = myZoneOB.GetRoom(0).AddSurface
                exm.zoneSurface = exz
                exm.area = exz.area

                exm.CreatePerimeter()
                exm.GetPerimeter.CreateFace()

                'Add vertices
                v = mySurf.noVertices() - 1

                ' Boundary condition 4 takes the partner's own IDF surface, found by name, with
                ' that zone's origin. Other conditions copy this surface's vertices, walked
                ' forwards.
                If mySurf.OBoundaryCondition = 4 Then

                    Dim surfOB As clsIDFSurface
                    Dim zoneOB As clsIDFZone

                    zoneOB = PM.IDF.Zones(CInt(mySurf.OBoundCondObjIndex))
                    surfOB = PM.IDF.Surfaces(CInt(SurfaceNameToIndex(PM, mySurf.OBoundCondObjName, True)))

                    For v = surfOB.VH.NumVerts - 1 To 0 Step -1
                        sx = zoneOB.XOrigin + surfOB.VH(v, 0)
                        sy = zoneOB.YOrigin + surfOB.VH(v, 1)
                        sz = zoneOB.ZOrigin + surfOB.VH(v, 2)

                        exm.GetPerimeter.GetFace.AddCoordinate(sx, sy, sz)
                    Next

                Else


                    ' v already holds noVertices - 1 here, so this loop runs from 0 to the last
                    ' vertex in forward order.
                    For v = 0 To v
                        sx = ZOut.XOrigin + mySurf.VH(v, 0)
                        sy = ZOut.YOrigin + mySurf.VH(v, 1)
                        sz = ZOut.ZOrigin + mySurf.VH(v, 2)
                        exm.GetPerimeter.GetFace.AddCoordinate(sx, sy, sz)
                    Next
                End If

                'Add windows / holes / doors with coords
                For f As Integer = 0 To mySurf.FenSurfIndex.Count - 1

                    Dim WindowOutOB As clsIDFFenestrationSurface

                    WindowOut = PM.IDF.FenestrationSurfaces(CInt(mySurf.FenSurfIndex(f)))
                    ' WindowOut.OBoundCondObjIndex is read as a fenestration index for every
                    ' linked surface, not only under condition 4.
                    WindowOutOB = PM.IDF.FenestrationSurfaces(CInt(WindowOut.OBoundCondObjIndex))

                    If mySurf.OBoundaryCondition = 4 Then
                        ' Only condition 4 has a separate partner window, whose TBDParentSurface
                        ' becomes the linked room surface.
                        WindowOutOB.TBDParentSurface = exm 'Need to do room windows too
                    End If

                    exm.GetPerimeter.AddHole()

                    If mySurf.OBoundaryCondition = 4 Then
                        Dim zoneOB As clsIDFZone
                        zoneOB = PM.IDF.Zones(CInt(mySurf.OBoundCondObjIndex))
                        ' Uses the partner window's frame vertices with the partner zone's origin,
                        ' in forward order.
                        For v = 0 To WindowOut.noVertices() - 1
                            sx = zoneOB.XOrigin + WindowOutOB.FrVH(v, 0)
                            sy = zoneOB.YOrigin + WindowOutOB.FrVH(v, 1)
                            sz = zoneOB.ZOrigin + WindowOutOB.FrVH(v, 2)

                            exm.GetPerimeter.GetHole(f).AddCoordinate(sx, sy, sz)
                        Next
                    Else

                        For v = 0 To WindowOut.noVertices() - 1

                            sx = ZOut.XOrigin + WindowOut.FrVH(v, 0)
                            sy = ZOut.YOrigin + WindowOut.FrVH(v, 1)
                            sz = ZOut.ZOrigin + WindowOut.FrVH(v, 2)

                            exm.GetPerimeter.GetHole(f).AddCoordinate(sx, sy, sz)

                        Next
                    End If

                Next

            End If


        End If

    End Sub


    ''' <summary>
    ''' Adds the frame of one window as its own zone surface on the frame's building element. The
    ''' frame outline is the face and the pane outline is the hole, and the surface is parented to
    ''' the host room surface. Reverse-side windows are skipped, as are frames with area below
    ''' 0.00001, the latter with a log entry. Under boundary conditions 4 and 5, a reversed,
    ''' cross-linked copy is added in the adjacent zone.
    ''' </summary>
    Public Sub TBDFrameSurfaceSetup(ByVal PM As clsProjectManager, ByRef myFS As clsIDFFenestrationSurface)

        'The frame is modelled as a separate surface surrounding the pane, within the same building element.

        If myFS.IsTheReverseSide Then
            Exit Sub
        End If

        If myFS.FrameArea < 0.00001 Then
            AddCommentToLogFile(PM, FmtStr("FMT_FrameAreaVerySmallOrZero", myFS.Name))
            Exit Sub
        End If

        Dim sx As Single
        Dim sy As Single
        Dim sz As Single

        Dim v As Long
        Dim myBuilding As TBD.Building
        Dim ZOut As clsIDFZone
        Dim zoneOB As clsIDFZone
        Dim myFrame As clsIDFFrame
        Dim mySurf As clsIDFSurface

        Dim ez As TBD.zoneSurface
        Dim exz As TBD.zoneSurface
        Dim myZone As TBD.zone

        Dim myRS As TBD.RoomSurface
        Dim exm As TBD.RoomSurface

        Dim WindowOut As clsIDFFenestrationSurface

        myBuilding = PM.TBD.Building

        ' FrameAndDividerIndex selects the frame whose BEIndex was set by TBDBESetup.
        myFrame = PM.IDF.Frames(CInt(myFS.FrameAndDividerIndex))
        mySurf = myFS.ParentSurface(PM)
        ZOut = myFS.ParentZone(PM)
        ' The zone comes from the host surface's ParentZoneIndex, while the vertex offsets use the
        ' window's ParentZone.
        myZone = myBuilding.GetZone(CInt(mySurf.ParentZoneIndex))

        ez = myZone.AddSurface
        myFS.TBDFrameSurface = ez

        ez.altitude = ZOut.ZOrigin + (myFS.MaxZ + myFS.MinZ) / 2
        ez.altitudeRange = myFS.MaxZ - myFS.MinZ
        ez.area = myFS.FrameArea

        'Look up corresponding element index.
        ez.buildingElement = myBuilding.GetBuildingElement(CInt(myFrame.BEIndex))

        ez.inclination = myFS.Inclination
        ez.orientation = myFS.Orientation

        ' Boundaries 5 and 4 give a linked type 3 surface, and 3 gives the outdoor wall's type. Any
        ' other value, including 1, goes to ErrorAndExit for frames.
        If mySurf.OBoundaryCondition = 5 Or mySurf.OBoundaryCondition = 4 Then
            ez.type = CType(3, SurfaceType)
        ElseIf mySurf.OBoundaryCondition = 3 Then
            ez.type = CType(mySurf.TBDSurfType(PM), SurfaceType)
        Else
            ErrorAndExit(PM, FmtStr("FMT_UnrecognisedBoundaryCondition", mySurf.Name, CStr(mySurf.OBoundaryCondition)), "0055")
        End If

        ez.planHydraulicDiameter = myFS.FramePlanPerimeter

        'Add room surface for frame.
        myRS = myZone.GetRoom(0).AddSurface
        myRS.area = ez.area
        myRS.zoneSurface = ez
        myRS.CreatePerimeter()
        myRS.GetPerimeter.CreateFace()
        ' TBDSurfaceSetup set TBDParentSurface in the first pass; if it is Nothing here, only a
        ' debug message results.
        myRS.parentSurface = myFS.TBDParentSurface
        If myRS.parentSurface Is Nothing Then
            DBGMSG(PM, "DEBUG: Missing parent surface for frame")
        End If

        For v = myFS.noVertices() - 1 To 0 Step -1
            sx = ZOut.XOrigin + myFS.FrVH(v, 0)
            sy = ZOut.YOrigin + myFS.FrVH(v, 1)
            sz = ZOut.ZOrigin + myFS.FrVH(v, 2)
            myRS.GetPerimeter.GetFace.AddCoordinate(sx, sy, sz)
        Next

        'Pane forms the hole in the frame

        myRS.GetPerimeter.AddHole()

        ' The hole uses the pane vertices with the frame's vertex count, so the pane and frame
        ' outlines must have the same number of points.
        For v = myFS.noVertices - 1 To 0 Step -1

            'Pane vertices define inside of frame. Outer contour is assigned as face.
            sx = ZOut.XOrigin + myFS.PaVH(v, 0)
            sy = ZOut.YOrigin + myFS.PaVH(v, 1)
            sz = ZOut.ZOrigin + myFS.PaVH(v, 2)

            myRS.GetPerimeter.GetHole(0).AddCoordinate(sx, sy, sz)
        Next

        If mySurf.OBoundaryCondition = 5 Or mySurf.OBoundaryCondition = 4 Then

            ' zoneOB supplies the origin for the partner's vertices in the condition 4 branch.
            zoneOB = PM.IDF.Zones(CInt(mySurf.OBoundCondObjIndex))

            Dim myZoneOB As TBD.zone
            myZoneOB = myBuilding.GetZone(CInt(mySurf.OBoundCondObjIndex))

            'Add the linked surface
            exz = myZoneOB.AddSurface
            exz.altitude = ez.altitude
            exz.altitudeRange = ez.altitudeRange
            exz.area = ez.area
            exz.buildingElement = ez.buildingElement
            exz.inclination = 180 - ez.inclination
            exz.orientation = ez.orientation + 180
            If exz.orientation >= 360 Then
                exz.orientation = exz.orientation - 360
            End If
            exz.planHydraulicDiameter = ez.planHydraulicDiameter

            exz.reversed = True
            exz.type = CType(3, SurfaceType)

            exz.linkSurface = ez
            ez.linkSurface = exz

            'Add room for boundary surface.
            exm = myZoneOB.GetRoom(0).AddSurface
            exm.zoneSurface = exz
            exm.area = exz.area
            exm.CreatePerimeter()
            exm.GetPerimeter.CreateFace()


            ' Under condition 4, the partner window's frame and pane vertices are used with the
            ' partner zone's origin. Otherwise this window's own vertices are reused, walked
            ' forwards.
            If mySurf.OBoundaryCondition = 4 Then
                'Linked window
                WindowOut = PM.IDF.FenestrationSurfaces(CInt(myFS.OBoundCondObjIndex))

                exm.parentSurface = WindowOut.TBDParentSurface
                If exm.parentSurface Is Nothing Then
                    DBGMSG(PM, "DEBUG: Missing parent surface for frame")
                End If

                For v = 0 To myFS.noVertices - 1
                    sx = zoneOB.XOrigin + WindowOut.FrVH(v, 0)
                    sy = zoneOB.YOrigin + WindowOut.FrVH(v, 1)
                    sz = zoneOB.ZOrigin + WindowOut.FrVH(v, 2)

                    exm.GetPerimeter.GetFace.AddCoordinate(sx, sy, sz)
                Next

                exm.GetPerimeter.AddHole()
                For v = 0 To myFS.noVertices - 1
                    sx = zoneOB.XOrigin + WindowOut.PaVH(v, 0)
                    sy = zoneOB.YOrigin + WindowOut.PaVH(v, 1)
                    sz = zoneOB.ZOrigin + WindowOut.PaVH(v, 2)

                    exm.GetPerimeter.GetHole(0).AddCoordinate(sx, sy, sz)
                Next
            Else

                For v = 0 To myFS.noVertices - 1
                    sx = ZOut.XOrigin + myFS.FrVH(v, 0)
                    sy = ZOut.YOrigin + myFS.FrVH(v, 1)
                    sz = ZOut.ZOrigin + myFS.FrVH(v, 2)

                    exm.GetPerimeter.GetFace.AddCoordinate(sx, sy, sz)
                Next

                exm.GetPerimeter.AddHole()
                For v = 0 To myFS.noVertices - 1
                    sx = ZOut.XOrigin + myFS.PaVH(v, 0)
                    sy = ZOut.YOrigin + myFS.PaVH(v, 1)
                    sz = ZOut.ZOrigin + myFS.PaVH(v, 2)

                    exm.GetPerimeter.GetHole(0).AddCoordinate(sx, sy, sz)
                Next
            End If

        End If


    End Sub


    ''' <summary>
    ''' Adds the glazed pane of one window as a zone surface on the window's building element,
    ''' outlined by the pane vertices and parented to the host room surface; no holes are added.
    ''' Reverse-side windows are skipped. Under boundary conditions 4 and 5, a reversed,
    ''' cross-linked copy goes into the adjacent zone, using the partner window's pane vertices
    ''' under condition 4.
    ''' </summary>
    Public Sub TBDFenestrationSurfaceSetup(ByVal PM As clsProjectManager, ByRef myFS As clsIDFFenestrationSurface)

        Dim ZOut As clsIDFZone
        Dim zoneOB As clsIDFZone

        Dim myBuilding As TBD.Building

        Dim ez As TBD.zoneSurface
        Dim exz As TBD.zoneSurface

        Dim myRS As TBD.RoomSurface
        Dim exm As TBD.RoomSurface

        Dim mySurf As clsIDFSurface
        Dim sx As Single
        Dim sy As Single
        Dim sz As Single

        Dim v As Long

        Dim myZone As TBD.zone
        Dim WindowOut As clsIDFFenestrationSurface

        myBuilding = PM.TBD.Building

        If myFS.IsTheReverseSide Then
            'Skip
        Else
            'Find parent zone
            mySurf = myFS.ParentSurface(PM)
            ZOut = myFS.ParentZone(PM)
            myZone = myBuilding.GetZone(CInt(mySurf.ParentZoneIndex))

            ez = myZone.AddSurface
            myFS.TBDPaneSurface = ez

            ez.altitude = ZOut.ZOrigin + (myFS.MaxZ + myFS.MinZ) / 2
            ez.altitudeRange = myFS.MaxZ - myFS.MinZ
            ' The area is the pane area only; the frame area belongs to the separate frame
            ' surface.
            ez.area = myFS.PaneArea

            'Look up corresponding element index.
            ez.buildingElement = myBuilding.GetBuildingElement(CInt(myFS.BEIndex))

            ez.inclination = myFS.Inclination
            ez.orientation = myFS.Orientation

            ' Unlike the frame routine, boundary condition 1 is accepted here and gives type 4.
            If mySurf.OBoundaryCondition = 5 Or mySurf.OBoundaryCondition = 4 Then
                ez.type = CType(3, SurfaceType)
            ElseIf mySurf.OBoundaryCondition = 3 Then
                ez.type = CType(mySurf.TBDSurfType(PM), SurfaceType)
            ElseIf mySurf.OBoundaryCondition = 1 Then
                ez.type = CType(4, SurfaceType)
                DBGMSG(PM, "DEBUG MESSAGE: Window in adiabatic surface.")
            Else
                ErrorAndExit(PM, FmtStr("FMT_UnrecognisedBoundaryCondition", mySurf.Name, CStr(mySurf.OBoundaryCondition)), "0056")
            End If
            ez.planHydraulicDiameter = myFS.PanePlanPerimeter

            'Add room surface for pane.
            myRS = myZone.GetRoom(0).AddSurface
            myRS.area = ez.area
            myRS.zoneSurface = ez
            myRS.CreatePerimeter()
            myRS.GetPerimeter.CreateFace()
            myRS.parentSurface = myFS.TBDParentSurface

            If myRS.parentSurface Is Nothing Then
                DBGMSG(PM, "DEBUG: No parent surface for pane")
            End If

            'Add vertices
            For v = myFS.noVertices - 1 To 0 Step -1

                sx = ZOut.XOrigin + myFS.PaVH(v, 0)
                sy = ZOut.YOrigin + myFS.PaVH(v, 1)
                sz = ZOut.ZOrigin + myFS.PaVH(v, 2)

                myRS.GetPerimeter.GetFace.AddCoordinate(sx, sy, sz)

            Next

            If mySurf.OBoundaryCondition = 5 Or mySurf.OBoundaryCondition = 4 Then

                zoneOB = PM.IDF.Zones(CInt(mySurf.OBoundCondObjIndex))

                Dim myZoneOB As TBD.zone
                myZoneOB = myBuilding.GetZone(CInt(mySurf.OBoundCondObjIndex))

                'Add the linked surface
                exz = myZoneOB.AddSurface
                exz.altitude = ez.altitude
                exz.altitudeRange = ez.altitudeRange
                exz.area = ez.area
                exz.buildingElement = ez.buildingElement
                exz.inclination = 180 - ez.inclination
                exz.orientation = ez.orientation + 180
                If exz.orientation >= 360 Then
                    exz.orientation = exz.orientation - 360
                End If
                exz.planHydraulicDiameter = ez.planHydraulicDiameter

                exz.reversed = True
                exz.type = CType(3, SurfaceType)

                exz.linkSurface = ez
                ez.linkSurface = exz

                'Add room for boundary surface.
                exm = myZoneOB.GetRoom(0).AddSurface
                exm.zoneSurface = exz
                exm.area = exz.area
                exm.CreatePerimeter()
                exm.GetPerimeter.CreateFace()

                'Add coordinates of linked face
                If mySurf.OBoundaryCondition = 4 Then
                    WindowOut = PM.IDF.FenestrationSurfaces(CInt(myFS.OBoundCondObjIndex))

                    ' A missing partner parent leaves exm.parentSurface unset and only logs a
                    ' debug message.
                    If WindowOut.TBDParentSurface Is Nothing Then
                        DBGMSG(PM, "DEBUG: No parent surface for pane")
                    Else
                        exm.parentSurface = WindowOut.TBDParentSurface
                    End If

                    For v = 0 To myFS.noVertices - 1

                        sx = zoneOB.XOrigin + WindowOut.PaVH(v, 0)
                        sy = zoneOB.YOrigin + WindowOut.PaVH(v, 1)
                        sz = zoneOB.ZOrigin + WindowOut.PaVH(v, 2)

                        exm.GetPerimeter.GetFace.AddCoordinate(sx, sy, sz)
                    Next

                Else

                    For v = 0 To myFS.noVertices - 1

                        sx = ZOut.XOrigin + myFS.PaVH(v, 0)
                        sy = ZOut.YOrigin + myFS.PaVH(v, 1)
                        sz = ZOut.ZOrigin + myFS.PaVH(v, 2)

                        exm.GetPerimeter.GetFace.AddCoordinate(sx, sy, sz)
                    Next

                End If


            End If

        End If

    End Sub

    ''' <summary>
    ''' Names and colours the calendar's day types and assigns one to each of 365 days. With split
    ''' weekdays there are eight types (Monday to Sunday plus holiday); otherwise there are four
    ''' (weekday, Saturday, Sunday and holiday). The first three day types are named without being
    ''' added, so they must already exist in the calendar; the rest are added with AddDayType.
    ''' </summary>
    Public Sub TBDCalendarSetup(ByVal PM As clsProjectManager)

        Dim yd As Long
        Dim sd As Long

        Dim myBuilding As TBD.Building
        Dim myCalendar As TBD.Calendar

        myBuilding = PM.TBD.Building
        myCalendar = myBuilding.GetCalendar

        If PM.IDF.SplitWeekdays Then

            myCalendar.dayTypes(1).name = FmtStr("LBL_Monday")
            myCalendar.dayTypes(2).name = FmtStr("LBL_Tuesday")
            myCalendar.dayTypes(3).name = FmtStr("LBL_Wednesday")

            myCalendar.AddDayType()
            myCalendar.dayTypes(4).name = FmtStr("LBL_Thursday")

            myCalendar.AddDayType()
            myCalendar.dayTypes(5).name = FmtStr("LBL_Friday")

            myCalendar.AddDayType()
            myCalendar.dayTypes(6).name = FmtStr("LBL_Saturday")

            myCalendar.AddDayType()
            myCalendar.dayTypes(7).name = FmtStr("LBL_Sunday")

            myCalendar.AddDayType()
            myCalendar.dayTypes(8).name = FmtStr("LBL_Holiday")

            'Assign colours

            myCalendar.dayTypes(1).color = ColourToUInt(Color.Red)
            myCalendar.dayTypes(2).color = ColourToUInt(Color.Yellow)
            myCalendar.dayTypes(3).color = ColourToUInt(Color.Cyan)
            myCalendar.dayTypes(4).color = ColourToUInt(Color.LightGreen)
            myCalendar.dayTypes(5).color = ColourToUInt(Color.Orange)
            myCalendar.dayTypes(6).color = ColourToUInt(Color.Magenta)
            myCalendar.dayTypes(7).color = ColourToUInt(Color.Green)
            myCalendar.dayTypes(8).color = ColourToUInt(Color.MediumBlue)

        Else
            myCalendar.dayTypes(1).name = FmtStr("LBL_Weekday")
            myCalendar.dayTypes(2).name = FmtStr("LBL_Saturday")
            myCalendar.dayTypes(3).name = FmtStr("LBL_Sunday")
            myCalendar.AddDayType()
            myCalendar.dayTypes(4).name = FmtStr("LBL_Holiday")


            myCalendar.dayTypes(1).color = ColourToUInt(Color.Red)
            myCalendar.dayTypes(2).color = ColourToUInt(Color.Yellow)
            myCalendar.dayTypes(3).color = ColourToUInt(Color.Cyan)
            myCalendar.dayTypes(4).color = ColourToUInt(Color.LightGreen)

        End If

        'Day of week index runs 1 (Monday) to 7 (Sunday)
        yd = 0

        ' yd cycles from 1 to 7, starting at 1 on day 1. Day 1 is therefore treated as Monday, and
        ' day 8 is Monday again.
        For sd = 1 To 365
            yd = yd + 1
            If yd = 8 Then
                yd = 1
            End If

            Dim holiday As Boolean
            holiday = False
            Dim x As Long
            x = 0

            ' Day sd is a holiday when it falls in a special day's range, StartYearDay to
            ' StartYearDay + Duration - 1; for example, start 359 with duration 2 covers days 359
            ' and 360. A covering special day whose type is not holiday, in any letter case, stops
            ' the run with ErrorAndExit if it is met before any holiday.
            Do While Not holiday And x < PM.IDF.SpecialDays.Count
                Dim d As Long
                For d = 0 To PM.IDF.SpecialDays(CInt(x)).Duration - 1
                    If PM.IDF.SpecialDays(CInt(x)).StartYearDay = sd - d Then
                        'Only holidays are supported as special days.
                        If LCase(PM.IDF.SpecialDays(CInt(x)).DayTypeName) = "holiday" Then
                            holiday = True
                        Else
                            ErrorAndExit(PM, FmtStr("FMT_UnsupportedSpecialDayType", PM.IDF.SpecialDays(CInt(x)).DayTypeName), "0057")
                        End If
                    End If
                Next d
                x = x + 1
            Loop

            If PM.IDF.SplitWeekdays Then
                If holiday Then
                    myCalendar.days(sd).dayType = myCalendar.dayTypes(8) 'Holiday
                Else
                    myCalendar.days(sd).dayType = myCalendar.dayTypes(yd)
                End If
            Else
                If holiday Then
                    myCalendar.days(sd).dayType = myCalendar.dayTypes(4) 'Holiday
                Else
                    ' Without split weekdays, yd 1 to 5 map to weekday, 6 to Saturday and 7 to
                    ' Sunday.
                    If yd < 6 Then
                        myCalendar.days(sd).dayType = myCalendar.dayTypes(1) 'Weekday
                    ElseIf yd = 6 Then
                        myCalendar.days(sd).dayType = myCalendar.dayTypes(2) 'Saturday
                    ElseIf yd = 7 Then
                        myCalendar.days(sd).dayType = myCalendar.dayTypes(3) 'Sunday
                    End If
                End If
            End If

        Next sd

    End Sub


    ''' <summary>
    ''' Reads an EPW weather file into a new weather year. The location comes from the first line,
    ''' the description from the first comments line, and then 8760 hourly rows are read for 365
    ''' days. Values are parsed into arrays while the reader is open and copied into the TBD weather
    ''' days after Finally closes it. The ground temperature is the annual mean dry bulb, and the
    ''' year is the mean of the year column rounded by CInt.
    ''' </summary>
    Public Sub CopyEPWToTBD(ByRef myBuilding As Building, ByVal EPWpath As String)

        Dim myWeatherYear As TBD.WeatherYear

        Dim myStreamReader As StreamReader
        Dim linePart() As String
        Dim longitude As String
        Dim latitude As String
        Dim timeZone As String
        Dim altitude As String

        Dim fileName As String
        Dim description As String

        Dim yearSum As Double
        Dim globalRadSum As Double
        Dim dryBulbSum As Double

        Dim avgYearTemp As Double

        Dim disYear As Integer

        'Hourly data for the year
        Dim DEMGlobalSolRad(8760) As Double
        ' Each array holds indices 0 to 8760, and the rows use 0 to 8759 at index (day - 1) * 24 +
        ' hour - 1; for example, day 2 hour 3 is index 26.
        Dim DEMDiffuseSolRad(8760) As Double
        Dim DEMCloudFraction(8760) As Double
        Dim DEMDryBulb(8760) As Double
        Dim DEMHumidity(8760) As Double
        Dim DEMWindSpeed(8760) As Double
        Dim DEMWindDirection(8760) As Double

        myStreamReader = New StreamReader(EPWpath, System.Text.Encoding.Default)
        Try
        linePart = Split(myStreamReader.ReadLine, ",", -1, CompareMethod.Text)

        'LOCATION: latitude, longitude, time zone and elevation
        fileName = System.IO.Path.GetFileName(EPWpath)
        latitude = linePart(6)
        longitude = linePart(7)
        timeZone = linePart(8)
        altitude = linePart(9)

        'Skip design conditions, typical/extreme periods, ground temperatures and holidays
        myStreamReader.ReadLine()
        myStreamReader.ReadLine()
        myStreamReader.ReadLine()
        myStreamReader.ReadLine()

        'First comments line is used as description
        linePart = Split(myStreamReader.ReadLine, ",", -1, CompareMethod.Text)
        ' Only the text up to the first comma of the comments line is kept, as field 1 after the
        ' keyword.
        description = linePart(1)

        'Second comments line and data periods
        myStreamReader.ReadLine()
        myStreamReader.ReadLine()

        For m As Integer = 1 To 365
            For n As Integer = 1 To 24

                linePart = Split(myStreamReader.ReadLine, ",", -1, CompareMethod.Text)

                'year; month; day; hour; minute; data source; dry bulb; dew point; relative humidity;
                'atmospheric pressure; extraterrestrial horizontal radiation, extraterrestrial direct normal radiation;
                'horizontal infrared radiation intensity; global horizontal radiation;
                'direct normal radiation; diffuse horizontal radiation; global horizontal illuminance;
                'direct normal illuminance; diffuse horizontal illuminance; zenith luminance;
                'wind direction; wind speed; total sky cover; ...
                yearSum = yearSum + CInt(linePart(0))

                ' Zero-based columns: 13 global, 15 diffuse, 22 sky cover, 6 dry bulb, 8 humidity,
                ' 21 wind speed and 20 wind direction.
                DEMGlobalSolRad((m - 1) * 24 + n - 1) = CDbl(linePart(13))
                globalRadSum = globalRadSum + DEMGlobalSolRad((m - 1) * 24 + n - 1)
                DEMDiffuseSolRad((m - 1) * 24 + n - 1) = CDbl(linePart(15))
                'Sky cover in tenths
                DEMCloudFraction((m - 1) * 24 + n - 1) = CDbl(linePart(22)) / 10
                DEMDryBulb((m - 1) * 24 + n - 1) = CDbl(linePart(6))
                dryBulbSum = dryBulbSum + DEMDryBulb((m - 1) * 24 + n - 1)
                DEMHumidity((m - 1) * 24 + n - 1) = CDbl(linePart(8))
                DEMWindSpeed((m - 1) * 24 + n - 1) = CDbl(linePart(21))
                DEMWindDirection((m - 1) * 24 + n - 1) = CDbl(linePart(20))

            Next
        Next

        Finally
            ' Finally closes the reader even when a read or a conversion throws. The exception
            ' still propagates, and no weather year is added.
            myStreamReader.Close()
        End Try

        'Annual mean dry bulb used as ground temperature
        avgYearTemp = dryBulbSum / 8760.0
        ' CInt rounds the mean year; for example, a mean of 2001.4 gives 2001.
        disYear = CInt(yearSum / 8760.0)

        myWeatherYear = myBuilding.AddWeatherYear

        ' The building's own location is overwritten with the file's values, as well as the
        ' weather year's.
        myBuilding.latitude = CSng(latitude)
        myBuilding.longitude = CSng(longitude)
        myBuilding.timeZone = CSng(timeZone)

        With myWeatherYear
            .altitude = CSng(altitude)
            .description = description
            .groundTemperature = CSng(avgYearTemp)
            .latitude = CSng(latitude)
            .longitude = CSng(longitude)
            .name = fileName
            .timeZone = CSng(timeZone)
            .year = disYear

            For y As Integer = 1 To 365
                For h As Integer = 1 To 24

                    ' weatherDays and their hourly arrays are 1-based, hence the - 1 when reading
                    ' the 0-based arrays.
                    .weatherDays(y).cloudCover(h) = CSng(DEMCloudFraction((y - 1) * 24 + h - 1))
                    .weatherDays(y).diffuseRadiation(h) = CSng(DEMDiffuseSolRad((y - 1) * 24 + h - 1))
                    .weatherDays(y).dryBulb(h) = CSng(DEMDryBulb((y - 1) * 24 + h - 1))
                    .weatherDays(y).globalRadiation(h) = CSng(DEMGlobalSolRad((y - 1) * 24 + h - 1))
                    .weatherDays(y).humidity(h) = CSng(DEMHumidity((y - 1) * 24 + h - 1))
                    .weatherDays(y).windDirection(h) = CSng(DEMWindDirection((y - 1) * 24 + h - 1))
                    .weatherDays(y).windSpeed(h) = CSng(DEMWindSpeed((y - 1) * 24 + h - 1))

                Next
            Next
        End With

    End Sub


    ''' <summary>
    ''' Adds each IDF internal mass to its zone as a pair of linked type 2 surfaces, one facing up
    ''' (inclination 0) and one down (180, marked reversed). Both use the mass's building element
    ''' and the full mass area. Altitude is the zone's mid-height, with zero range. No room surfaces
    ''' or vertices are created.
    ''' </summary>
    Public Sub TBDInternalMassSetup(ByVal PM As clsProjectManager)

        Dim s As Long
        Dim z As Long

        Dim myIDFImportIM As clsIDFInternalMass
        Dim myIDFImportZ As clsIDFZone

        Dim ez As TBD.zoneSurface
        Dim ezl As TBD.zoneSurface

        Dim zonez As TBD.zone
        Dim myBuilding As TBD.Building

        Dim CurVal As Integer
        Dim oldVal As Integer

        CurVal = 0
        oldVal = 0

        myBuilding = PM.TBD.Building

        For s = 0 To PM.IDF.InternalMasses.Count - 1

            myIDFImportIM = PM.IDF.InternalMasses(CInt(s))

            z = myIDFImportIM.ZoneIndex
            myIDFImportZ = PM.IDF.Zones(CInt(z))

            zonez = myBuilding.GetZone(z)

            'Add surface pair for internal mass in the zone
            ez = zonez.AddSurface
            ez.altitude = myIDFImportZ.ZOrigin + (myIDFImportZ.MaxZ + myIDFImportZ.MinZ) / 2
            ez.altitudeRange = 0
            ez.area = myIDFImportIM.SurfaceArea

            ez.buildingElement = myBuilding.GetBuildingElement(CInt(myIDFImportIM.BEIndex))

            ez.inclination = 0
            ez.orientation = 0

            ezl = zonez.AddSurface
            ezl.altitude = myIDFImportZ.ZOrigin + (myIDFImportZ.MaxZ + myIDFImportZ.MinZ) / 2
            ezl.altitudeRange = 0
            ezl.area = myIDFImportIM.SurfaceArea

            ezl.buildingElement = myBuilding.GetBuildingElement(CInt(myIDFImportIM.BEIndex))

            ezl.inclination = 180
            ezl.orientation = 0

            ezl.reversed = True
            ez.type = CType(2, SurfaceType)
            ezl.type = CType(2, SurfaceType)

            ez.linkSurface = ezl
            ezl.linkSurface = ez

            CurVal = CInt(100 * ((s + 1) / PM.IDF.InternalMasses.Count))

            ProgStepValue(PM, CurVal)
            ' The stage and main bars are fed step 6 of 6 here, instead of the numSteps used by
            ' the other stages.
            ProgStageValue(PM, CalculateStageBarValue(6, 6, CSng(100 * ((s + 1) / PM.IDF.InternalMasses.Count))))
            ProgMainValue(PM, CalculateMainBarValue(4, 5, 6, 6, CSng(100 * ((s + 1) / PM.IDF.InternalMasses.Count))))

            If CurVal > oldVal Then
                ProgRefresh(PM)
                oldVal = CurVal
            End If

            Application.DoEvents()

        Next

    End Sub


    ''' <summary>
    ''' Advances the caller's progress by ProgStep and updates the step, stage (step 2) and main
    ''' bars. It repaints only when the whole-number value rises above ValOld. CurrentProg and
    ''' ValOld are ByRef, so successive calls accumulate in the caller's variables.
    ''' </summary>
    Public Sub DisplayTBD(ByVal PM As clsProjectManager, ByRef CurrentProg As Single, ByVal ProgStep As Single, ByRef ValOld As Integer, ByVal numSteps As Integer)
        Dim nextval As Integer

        CurrentProg = CurrentProg + ProgStep
        nextval = CInt(CurrentProg)

        ProgStepValue(PM, CInt(CurrentProg))
        ProgStageValue(PM, CalculateStageBarValue(2, numSteps, CurrentProg))
        ProgMainValue(PM, CalculateMainBarValue(4, 5, 2, numSteps, CurrentProg))

        If nextval > ValOld Then
            ProgRefresh(PM)
            ValOld = nextval
        End If

        Application.DoEvents()

    End Sub


    ''' <summary>
    ''' Adds one internal condition per IDF condition (GroupICs) or per zone, in that order, so
    ''' their positions match the indices used by TBDZoneSetup and AssignTBDICsConstructions. Each
    ''' present schedule fills one profile. Gains put the schedule maximum in factor and store the
    ''' normalised hourly shape, while thermostat and humidistat limits keep raw values with factor
    ''' 1. Each condition is finally applied to every calendar day type, so TBDCalendarSetup must
    ''' run first.
    ''' </summary>
    Public Sub TBDICSetup(ByVal PM As clsProjectManager, ByVal numSteps As Integer)

        Dim u As Long
        Dim s As Long
        Dim z As Long
        Dim myIC As TBD.InternalCondition
        Dim myProfile As TBD.profile
        Dim myIDFImportIC As clsIDFTBDInternalCondition
        Dim myAnnualSchedule As clsIDFAnnualSchedule = Nothing
        Dim myGain As TBD.InternalGain
        Dim myDayTypeIndex As Long
        Dim myDayType As TBD.dayType
        ' yVal is indexed 1 to 8760 for the hours, leaving index 0 unused. The same array serves
        ' every profile, and each profile fills it completely before use.
        Dim yVal(0 To 8760) As Single
        Dim DEMCurValue As Integer

        DEMCurValue = 0

        ' z is the last index processed, one less than the number of conditions to create.
        If PM.Options.GroupICs Then
            z = PM.IDF.TBDICs.Count - 1
        Else
            z = PM.IDF.Zones.Count - 1
        End If

        Dim myBuilding As TBD.Building
        myBuilding = PM.TBD.Building

        '10 steps
        Dim numSSteps As Single
        numSSteps = 10

        '10% for each
        Dim progStepICOp As Single
        Dim currProgressICOp As Single

        ' Ten progress units are reserved per condition. With 4 conditions, each DisplayTBD call
        ' adds 100 / 40 = 2.5, and nine calls are made per condition.
        progStepICOp = 100 / (numSSteps * (z + 1))
        currProgressICOp = 0

        For s = 0 To z

            If PM.Options.GroupICs Then
                myIDFImportIC = PM.IDF.TBDICs(CInt(s))
            Else
                ' In per-zone mode, each zone reads its own TBDICIndex but the condition is named
                ' after the zone, so zones sharing a condition each get their own copy.
                myIDFImportIC = PM.IDF.TBDICs(CInt(PM.IDF.Zones(CInt(s)).TBDICIndex))
            End If

            myIC = myBuilding.AddIC(Nothing)

            If PM.Options.GroupICs Then
                myIC.name = myIDFImportIC.Name
            Else
                myIC.name = PM.IDF.Zones(CInt(s)).Name
            End If

            ' The fresh air rate is zeroed for every condition; infiltration is the only air input
            ' set here.
            myIC.GetInternalGain.freshAirRate = 0

            'Infiltration
            If myIDFImportIC.InfiltrationIndex <> -1 Then
                myAnnualSchedule = PM.IDF.AnnualSchedules(myIDFImportIC.InfiltrationIndex)

                myGain = myIC.GetInternalGain
                myProfile = myGain.GetProfile(7) 'Infiltration
                ' factor holds the schedule maximum and the yearly values hold the schedule
                ' divided by it, so factor times value restores each hour. A maximum of 0.8 with
                ' an hour at 0.4 stores 0.5, and 0.8 * 0.5 = 0.4. A constant schedule becomes type
                ' 1 with value 1.
                myProfile.factor = myAnnualSchedule.MaxValue

                If myAnnualSchedule.AllValuesIdentical Then
                    myProfile.type = CType(1, TBD.ProfileTypes)
                    myProfile.value = 1
                Else
                    myProfile.type = CType(3, TBD.ProfileTypes)
                    For u = 1 To 8760
                        yVal(CInt(u)) = myAnnualSchedule.Item(u - 1) / myAnnualSchedule.MaxValue
                    Next

                    ' The parentheses pass yVal as an expression, so a ByRef parameter cannot
                    ' rebind the local array variable.
                    myProfile.SetYearlyValues((yVal))
                End If

            End If

            'so that progress bar moves.
            DisplayTBD(PM, currProgressICOp, progStepICOp, DEMCurValue, numSteps)

            If myIDFImportIC.LightingScheduleIndex <> -1 Then
                myAnnualSchedule = PM.IDF.AnnualSchedules(myIDFImportIC.LightingScheduleIndex)

                myGain = myIC.GetInternalGain
                myProfile = myGain.GetProfile(9) 'Lighting gain
                ' The lighting factor is watts per area times the schedule maximum.
                myProfile.factor = myIDFImportIC.LightingWattsPerArea * myAnnualSchedule.MaxValue

                myGain.lightingRadProp = myIDFImportIC.LightingRadiantProp

                If myAnnualSchedule.AllValuesIdentical Then
                    myProfile.type = CType(1, TBD.ProfileTypes)
                    myProfile.value = 1
                Else
                    myProfile.type = CType(3, TBD.ProfileTypes)
                    For u = 1 To 8760
                        yVal(CInt(u)) = myAnnualSchedule.Item(u - 1) / myAnnualSchedule.MaxValue
                    Next

                    myProfile.SetYearlyValues((yVal))
                End If

            End If

            DisplayTBD(PM, currProgressICOp, progStepICOp, DEMCurValue, numSteps)

            If myIDFImportIC.OccupancyScheduleIndex <> -1 Then
                myAnnualSchedule = PM.IDF.AnnualSchedules(myIDFImportIC.OccupancyScheduleIndex)

                myGain = myIC.GetInternalGain
                myGain.personGain = myIDFImportIC.OccupancyMetabolicRate

                myGain.occupantRadProp = myIDFImportIC.OccupancyRadiantProp

                myProfile = myGain.GetProfile(10) 'Occupant sensible gain
                ' Occupancy (people per area times the schedule maximum) is split by the latent
                ' fraction. With 0.1 people per area, maximum 1 and latent fraction 0.4, the
                ' sensible factor is 0.06 and the latent factor 0.04.
                myProfile.factor = myIDFImportIC.OccupancyPeoplePerArea * myAnnualSchedule.MaxValue * (1 - myIDFImportIC.OccupancyFractionLatent)

                If myAnnualSchedule.AllValuesIdentical Then
                    myProfile.type = CType(1, TBD.ProfileTypes)
                    myProfile.value = 1
                Else
                    myProfile.type = CType(3, TBD.ProfileTypes)
                    For u = 1 To 8760
                        yVal(CInt(u)) = myAnnualSchedule.Item(u - 1) / myAnnualSchedule.MaxValue
                    Next

                    myProfile.SetYearlyValues((yVal))
                End If

            Else
                ' Without an occupancy schedule, the person gain is 0 and no occupant profiles are
                ' written.
                myGain = myIC.GetInternalGain
                myGain.personGain = 0
            End If

            DisplayTBD(PM, currProgressICOp, progStepICOp, DEMCurValue, numSteps)

            ' The occupancy test is repeated because the latent profile reuses myAnnualSchedule
            ' and myGain from the sensible block.
            If myIDFImportIC.OccupancyScheduleIndex <> -1 Then
                myProfile = myGain.GetProfile(11) 'Occupant latent gain
                myProfile.factor = myIDFImportIC.OccupancyPeoplePerArea * myAnnualSchedule.MaxValue * myIDFImportIC.OccupancyFractionLatent
                If myAnnualSchedule.AllValuesIdentical Then
                    myProfile.type = CType(1, TBD.ProfileTypes)
                    myProfile.value = 1
                Else
                    myProfile.type = CType(3, TBD.ProfileTypes)
                    For u = 1 To 8760
                        yVal(CInt(u)) = myAnnualSchedule.Item(u - 1) / myAnnualSchedule.MaxValue
                    Next

                    myProfile.SetYearlyValues((yVal))
                End If
            End If

            DisplayTBD(PM, currProgressICOp, progStepICOp, DEMCurValue, numSteps)

            If myIDFImportIC.EquipmentSensibleScheduleIndex <> -1 Then
                myAnnualSchedule = PM.IDF.AnnualSchedules(myIDFImportIC.EquipmentSensibleScheduleIndex)

                myGain = myIC.GetInternalGain

                myGain.equipmentRadProp = myIDFImportIC.EquipmentRadiantProp

                myProfile = myGain.GetProfile(12) 'Equipment sensible gain
                myProfile.factor = myAnnualSchedule.MaxValue

                If myAnnualSchedule.AllValuesIdentical Then
                    myProfile.type = CType(1, TBD.ProfileTypes)
                    myProfile.value = 1
                Else
                    myProfile.type = CType(3, TBD.ProfileTypes)
                    For u = 1 To 8760
                        yVal(CInt(u)) = myAnnualSchedule.Item(u - 1) / myAnnualSchedule.MaxValue
                    Next

                    myProfile.SetYearlyValues((yVal))
                End If
            End If

            DisplayTBD(PM, currProgressICOp, progStepICOp, DEMCurValue, numSteps)


            If myIDFImportIC.EquipmentLatentScheduleIndex <> -1 Then
                myAnnualSchedule = PM.IDF.AnnualSchedules(myIDFImportIC.EquipmentLatentScheduleIndex)

                myGain = myIC.GetInternalGain

                myProfile = myGain.GetProfile(13) 'Equipment latent gain
                myProfile.factor = myAnnualSchedule.MaxValue

                If myAnnualSchedule.AllValuesIdentical Then
                    myProfile.type = CType(1, TBD.ProfileTypes)
                    myProfile.value = 1
                Else
                    myProfile.type = CType(3, TBD.ProfileTypes)
                    For u = 1 To 8760
                        yVal(CInt(u)) = myAnnualSchedule.Item(u - 1) / myAnnualSchedule.MaxValue
                    Next

                    myProfile.SetYearlyValues((yVal))
                End If
            End If

            DisplayTBD(PM, currProgressICOp, progStepICOp, DEMCurValue, numSteps)


            If myIDFImportIC.ThermostatLLScheduleIndex <> -1 Then
                myProfile = myIC.GetThermostat.GetProfile(2) 'Lower limit
                ' Thermostat limits use factor 1 and store the schedule values themselves, so a
                ' constant schedule sets value to its first hour.
                myProfile.factor = 1.0# 'degC

                myAnnualSchedule = PM.IDF.AnnualSchedules(myIDFImportIC.ThermostatLLScheduleIndex)

                If myAnnualSchedule.AllValuesIdentical Then
                    myProfile.type = CType(1, TBD.ProfileTypes)
                    myProfile.value = myAnnualSchedule.Item(0)
                Else
                    myProfile.type = CType(3, TBD.ProfileTypes)
                    For u = 1 To 8760
                        yVal(CInt(u)) = myAnnualSchedule.Item(u - 1)
                    Next

                    myProfile.SetYearlyValues((yVal))
                End If
            End If

            DisplayTBD(PM, currProgressICOp, progStepICOp, DEMCurValue, numSteps)

            If myIDFImportIC.ThermostatULScheduleIndex <> -1 Then
                myProfile = myIC.GetThermostat.GetProfile(1) 'Upper limit
                myProfile.factor = 1.0# 'degC

                myAnnualSchedule = PM.IDF.AnnualSchedules(myIDFImportIC.ThermostatULScheduleIndex)

                If myAnnualSchedule.AllValuesIdentical Then
                    myProfile.type = CType(1, TBD.ProfileTypes)
                    myProfile.value = myAnnualSchedule.Item(0)
                Else
                    myProfile.type = CType(3, TBD.ProfileTypes)
                    For u = 1 To 8760
                        yVal(CInt(u)) = myAnnualSchedule.Item(u - 1)
                    Next

                    myProfile.SetYearlyValues((yVal))
                End If
            End If

            DisplayTBD(PM, currProgressICOp, progStepICOp, DEMCurValue, numSteps)

            If myIDFImportIC.HumidistatLLScheduleIndex <> -1 Then
                myProfile = myIC.GetThermostat.GetProfile(6) 'Humidity lower limit
                myProfile.factor = 1.0#

                myAnnualSchedule = PM.IDF.AnnualSchedules(myIDFImportIC.HumidistatLLScheduleIndex)

                If myAnnualSchedule.AllValuesIdentical Then
                    myProfile.type = CType(1, TBD.ProfileTypes)
                    myProfile.value = myAnnualSchedule.Item(0)
                Else
                    myProfile.type = CType(3, TBD.ProfileTypes)
                    For u = 1 To 8760
                        yVal(CInt(u)) = myAnnualSchedule.Item(u - 1)
                    Next

                    myProfile.SetYearlyValues((yVal))
                End If

            End If

            If myIDFImportIC.HumidistatULScheduleIndex <> -1 Then
                myProfile = myIC.GetThermostat.GetProfile(5) 'Humidity upper limit
                myProfile.factor = 1.0#

                myAnnualSchedule = PM.IDF.AnnualSchedules(myIDFImportIC.HumidistatULScheduleIndex)

                If myAnnualSchedule.AllValuesIdentical Then
                    myProfile.type = CType(1, TBD.ProfileTypes)
                    myProfile.value = myAnnualSchedule.Item(0)
                Else
                    myProfile.type = CType(3, TBD.ProfileTypes)
                    For u = 1 To 8760
                        yVal(CInt(u)) = myAnnualSchedule.Item(u - 1)
                    Next

                    myProfile.SetYearlyValues((yVal))
                End If

            End If

            'Apply the internal condition to every day type
            myDayTypeIndex = 1
            ' Day types are read from index 1 until dayTypes returns Nothing.
            Do While Not myBuilding.GetCalendar.dayTypes(CInt(myDayTypeIndex)) Is Nothing

                myDayType = myBuilding.GetCalendar.dayTypes(CInt(myDayTypeIndex))

                myIC.SetDayType(myDayType, True)

                myDayTypeIndex = myDayTypeIndex + 1
            Loop

            DisplayTBD(PM, currProgressICOp, progStepICOp, DEMCurValue, numSteps)

        Next


    End Sub


    ''' <summary>
    ''' Builds a three-layer glazing construction (inner pane, 12.7 mm air layer, outer pane) from
    ''' the simple glazing system named by the construction's first material, then tunes it.
    ''' Starting pane values come from polynomial fits in SHGC and the u-value. DGUValue moves two
    ''' emissivities toward the target u-value and DGShadingCoeff moves solar transmittance and
    ''' reflectance toward the SHGC; the two are rechecked alternately until neither changes
    ''' anything. DGLightTrans then fits the visible transmittance.
    ''' </summary>
    Public Sub CreateNewDG(ByVal PM As clsProjectManager, ByVal newConstr As TBD.Construction, ByVal myCons As clsIDFConstruction)

        Dim mySimpleGlazing As clsIDFSimpleGlazingSystem
        Dim myMat As TBD.material

        'Get material info.
        mySimpleGlazing = Nothing

        For Each tmpSg As clsIDFSimpleGlazingSystem In PM.IDF.SimpleGlazingSystems
            If tmpSg.Name = myCons.MaterialName(0) Then
                mySimpleGlazing = tmpSg
                Exit For
            End If
        Next

        newConstr.name = myCons.Name
        newConstr.type = CType(2, TBD.ConstructionTypes) 'Glazing

        'Pane
        Dim u_window As Single
        Dim u_max As Single

        Dim solarTrans As Single
        Dim ExtSolarRefl As Single
        Dim IntSolarRefl As Single
        Dim IntEmissivity As Single
        Dim lightTrans As Single
        Dim internalLightRefl As Single
        Dim externalLightRefl As Single
        Dim sf As Single
        Dim paneUValue As Single

        u_window = mySimpleGlazing.UValue

        'Setting a maximum u-value
        u_max = CSng(4.5 - mySimpleGlazing.SHGC * 1.5)

        ' The u-value target is capped at 4.5 - 1.5 * SHGC; for example, SHGC 0.6 allows at most
        ' 3.6. A larger request is logged and replaced by the cap.
        If u_window > u_max Then
            AddCommentToLogFile(PM, FmtStr("FMT_TargetUValueCouldNotBeAchieved", CStr(mySimpleGlazing.UValue), mySimpleGlazing.Name))
            u_window = u_max
        End If

        'Start the pane above the target so that the iteration can reach the given u-value.
        paneUValue = 1.5 * u_window

        'Polynomial estimate of pane emissivity
        sf = (-0.0376 * paneUValue * paneUValue) + (0.5223 * paneUValue) - 0.8404

        ' Example: a target u-value of 2.0 gives a pane value of 3.0 and sf = -0.338 + 1.567 -
        ' 0.840 ≈ 0.388, which lies inside the clamp range of 0.05 to 0.84.
        sf = Math.Min(sf, 0.84)
        sf = Math.Max(sf, 0.05)

        'Create pane

        solarTrans = (-0.4033 * mySimpleGlazing.SHGC * mySimpleGlazing.SHGC) + (1.1176 * mySimpleGlazing.SHGC) + 0.1333
        ' With SHGC 0.6 the fit gives about 0.659, inside the 0.4 to 0.9 clamp. External
        ' reflectance comes out near 0.245, and internal reflectance is that value capped so that
        ' transmittance plus reflectance stays below 0.999.
        solarTrans = Math.Min(solarTrans, 0.9)
        solarTrans = Math.Max(solarTrans, 0.4)

        ExtSolarRefl = (0.6555 * mySimpleGlazing.SHGC * mySimpleGlazing.SHGC) - (1.7368 * mySimpleGlazing.SHGC) + 1.0513

        'Internal solar reflectance assumed equal to external solar reflectance.
        IntSolarRefl = Math.Min(ExtSolarRefl, 0.999 - solarTrans)
        IntSolarRefl = Math.Max(IntSolarRefl, 0.05)

        ' Each pane gets the square root of the target so that the two panes in series start near
        ' it: visible transmittance 0.64 gives 0.8 per pane, and reflectance min(0.08, 0.199) =
        ' 0.08.
        lightTrans = Math.Sqrt(mySimpleGlazing.VisTrans)

        externalLightRefl = Math.Min(0.08, 0.999 - lightTrans)
        internalLightRefl = externalLightRefl

        'Create two panes with a gas layer between them
        myMat = newConstr.AddMaterial

        ' Material 1 is the inner pane and material 3 the outer pane. The tuning routines address
        ' them as materials(1) and materials(3) and adjust exactly the two faces given sf here:
        ' material 1's external emissivity and material 3's internal emissivity.
        IntEmissivity = sf

        myMat.conductivity = 0.52
        myMat.description = FmtStr("LBL_SimpleGlazing")
        myMat.internalEmissivity = 0.84
        myMat.name = FmtStr("FMT_InnerPane", newConstr.name)
        myMat.type = 3
        myMat.vapourDiffusionFactor = 99999
        myMat.width = 0.006
        myMat.externalEmissivity = IntEmissivity
        myMat.solarTransmittance = solarTrans
        myMat.externalSolarReflectance = IntSolarRefl
        myMat.internalSolarReflectance = IntSolarRefl

        myMat.lightTransmittance = lightTrans

        myMat.internalLightReflectance = internalLightRefl
        myMat.externalLightReflectance = externalLightRefl

        'Gas layer
        Dim myGasLayer As TBD.material

        myGasLayer = newConstr.AddMaterial

        'Air, 12.7mm
        myGasLayer.name = FmtStr("LBL_Air12p7mm")
        myGasLayer.type = 4
        myGasLayer.width = 0.0127

        myGasLayer.vapourDiffusionFactor = 1 'Gas
        ' For air at 12.7 the Nusselt number falls below 1 and is held at 1, giving a coefficient
        ' of about 0.02496 / 0.0127 ≈ 1.97.
        myGasLayer.convectionCoefficient = GetConvCoeff("Air", 12.7)

        'Second pane
        Dim myMat2 As TBD.material
        myMat2 = newConstr.AddMaterial

        'Assign glazing material properties to window pane
        myMat2.conductivity = 0.52
        myMat2.description = FmtStr("LBL_SimpleGlazing")
        myMat2.externalEmissivity = 0.84
        myMat2.name = FmtStr("FMT_OuterPane", newConstr.name)
        myMat2.type = 3
        myMat2.vapourDiffusionFactor = 99999
        myMat2.width = 0.006
        myMat2.internalEmissivity = IntEmissivity
        myMat2.solarTransmittance = solarTrans
        myMat2.externalSolarReflectance = IntSolarRefl
        myMat2.internalSolarReflectance = IntSolarRefl

        myMat2.lightTransmittance = lightTrans

        myMat2.internalLightReflectance = internalLightRefl
        myMat2.externalLightReflectance = externalLightRefl

        'Now adjust to obtain desired u-value
        DGUValue(PM, newConstr, u_window, 0.1, 0.1, 0.99, False)
        'Find closest u-value to target value.
        DGUValue(PM, newConstr, u_window, 0.01, 0.01, 0.95, False)
        'Work to 0.001W/m2K accuracy.
        DGUValue(PM, newConstr, u_window, 0.001, 0.001, 0.95, False)

        'Adjust to obtain desired shading coefficient
        DGShadingCoeff(PM, newConstr, mySimpleGlazing.SHGC, 0.01, 0.01, 0.99)
        ' Each tuner runs three times with smaller steps and faster step decay. For the u-value,
        ' the step goes from 0.1 shrinking by 0.99 per iteration down to 0.001 shrinking by 0.95,
        ' so the coarse passes get close and the later ones refine.
        DGShadingCoeff(PM, newConstr, mySimpleGlazing.SHGC, 0.002, 0.002, 0.95)
        DGShadingCoeff(PM, newConstr, mySimpleGlazing.SHGC, 0.0005, 0.0005, 0.95)

        Dim repeat As Boolean

        Dim initialiseUVal As Boolean

        Do

            ' Changing emissivity can move the shading coefficient, and the reverse, so both are
            ' rechecked until a full round leaves both within tolerance with no change. In this
            ' round, DGUValue also clamps the emissivities into range.
            repeat = False

            'Recheck u-value, then shading coefficient, until both are within tolerance.
            initialiseUVal = DGUValue(PM, newConstr, u_window, 0.001, 0.001, 0.95, True)
            If initialiseUVal Then repeat = True

            initialiseUVal = DGShadingCoeff(PM, newConstr, mySimpleGlazing.SHGC, 0.0005, 0.0005, 0.95)
            If initialiseUVal Then repeat = True

        Loop While repeat

        'Adjust to obtain desired visible transmittance
        DGLightTrans(PM, newConstr, mySimpleGlazing.VisTrans, 0.01, 0.01, 0.99)
        ' Visible transmittance is fitted last, first coarsely and then finely, after the u-value
        ' and shading coefficient have settled.
        DGLightTrans(PM, newConstr, mySimpleGlazing.VisTrans, 0.001, 0.001, 0.95)

    End Sub


    ''' <summary>
    ''' Estimates a gas gap's convection coefficient as Nu * k / w. The Grashof and Prandtl numbers
    ''' use fixed gas properties (density, viscosity, conductivity and heat capacity, in the units
    ''' noted per case), a mean temperature of 283 and a temperature difference of 15. Nu = 0.035 *
    ''' (Gr * Pr) ^ 0.38, floored at 1.
    ''' </summary>
    Public Function GetConvCoeff(ByVal myGasName As String, ByVal myGasWidth As Single) As Single
        'assume air

        '10mm air gap with emissivity of 0.84 at both surfaces is 1/3.47
        '6mm air gap with emissivity of 0.84 at both surfaces is 1/4.78
        '12mm argon gap with emissivity of 0.84 at both surfaces is 1/3.54
        '12.7mm krypton gap with emissivity of 0.84 at both surfaces is 1/2.39

        Dim Alfa As Double
        Dim Alph As Double
        Dim myHsamd As Double
        Dim Cp As Double
        Dim w As Double
        Dim Z As Double
        Dim deltT As Double
        Dim Tmsamd As Double
        Dim Pr As Double
        Dim Gr As Double
        Dim Nu As Double

        myGasName = "Air"
        ' The width arrives in millimetres, so 12.7 becomes 0.0127.
        w = myGasWidth / 1000
        Tmsamd = 283
        deltT = 15

        '300K and 1 atm (760 mm hg)
        Select Case myGasName
            Case "Air" 'kg/m3, Pa s, W / m K
                Alfa = 1.232
                Alph = 0.00001761
                myHsamd = 0.02496
                Cp = 1008 'J/kgK
            Case "Arg"
                Alfa = 1.699
                Alph = 0.00002164
                myHsamd = 0.01684
                Cp = 519 'J/kgK
            Case "Kry"
                Alfa = 3.56
                Alph = 0.000024
                myHsamd = 0.009
                Cp = 245 'J/kgK
            Case Else
                GetConvCoeff = 6
                Exit Function
        End Select


        Z = 0.035
        Const alfa1 As Double = 0.38

        ' Example for air at 12.7: Pr ≈ 0.711, Gr ≈ 5210 and Gr * Pr ≈ 3710, so Nu ≈ 0.035 * 22.7
        ' ≈ 0.79. The floor raises Nu to 1, giving h ≈ 1.97.
        Pr = Alph * Cp / myHsamd

        Gr = (9.81 * w * w * w * deltT * Alfa * Alfa) / (Tmsamd * Alph * Alph)
        Nu = Z * (Gr * Pr) ^ alfa1

        If Nu < 1 Then Nu = 1

        GetConvCoeff = Nu * (myHsamd / w)

    End Function


    ''' <summary>
    ''' Lowers material 1's external and material 3's internal emissivity when GetUValue(7) is above
    ''' Targ + Tol, and raises them when it is below Targ - Tol, shrinking Change by ItFactor each
    ''' time until the value is within tolerance. Returns True if anything changed before
    ''' convergence. With VerifyPaneValues, emissivities outside 0 to 1 are clamped to 0.01 or 0.99,
    ''' logged, and False is returned. More than 100 iterations stops with ErrorAndExit.
    ''' </summary>
    Public Function DGUValue(ByVal PM As clsProjectManager, ByRef myCons As TBD.Construction, ByVal Targ As Single, ByVal Tol As Single, ByVal Change As Single, ByVal ItFactor As Single, ByVal VerifyPaneValues As Boolean) As Boolean

        Dim G1 As TBD.material
        Dim G2 As TBD.material
        G1 = myCons.materials(1)
        G2 = myCons.materials(3)

        Dim dgUval As Single
        dgUval = myCons.GetGlazingValues(1)

        Dim Fc As Boolean

        Dim iterationCount As Short

        iterationCount = 0

        Fc = False

        If VerifyPaneValues Then

            If G1.externalEmissivity < 0 Then
                G1.externalEmissivity = 0.01
            End If
            If G2.internalEmissivity < 0 Then
                G2.internalEmissivity = 0.01
            End If
            If G1.externalEmissivity > 1 Then
                G1.externalEmissivity = 0.99
            End If
            If G2.internalEmissivity > 1 Then
                G2.internalEmissivity = 0.99
            End If

        End If

        Do
            If myCons.GetUValue(7) > (Targ + Tol) Then
                'If u-value is too high, decrease external and internal emissivity equally
                G1.externalEmissivity -= Change
                G2.internalEmissivity -= Change
                dgUval = myCons.GetGlazingValues(1)
                Fc = True
            ElseIf myCons.GetUValue(7) + Tol < Targ Then
                'Otherwise, if u-value is too low, increase external and internal emissivity equally
                G1.externalEmissivity += Change
                G2.internalEmissivity += Change
                dgUval = myCons.GetGlazingValues(1)
                Fc = True
            Else
                DGUValue = Fc
                Exit Do
            End If

            If VerifyPaneValues Then

                If G1.externalEmissivity < 0 Or G2.internalEmissivity < 0 Then

                    'Set pane emissivity to minimum value of 0.01
                    If G1.externalEmissivity < 0 Then
                        G1.externalEmissivity = 0.01
                    End If
                    If G2.internalEmissivity < 0 Then
                        G2.internalEmissivity = 0.01
                    End If
                    AddCommentToLogFile(PM, FmtStr("FMT_TargetUValueCouldNotBeAchieved", Targ, myCons.name))
                    DGUValue = False
                    Exit Do

                ElseIf G1.externalEmissivity > 1 Or G2.internalEmissivity > 1 Then

                    'Set pane emissivity to maximum value of 0.99
                    If G1.externalEmissivity > 1 Then
                        G1.externalEmissivity = 0.99
                    End If
                    If G2.internalEmissivity > 1 Then
                        G2.internalEmissivity = 0.99
                    End If
                    AddCommentToLogFile(PM, FmtStr("FMT_TargetUValueCouldNotBeAchieved", Targ, myCons.name))
                    DGUValue = False
                    Exit Do

                End If

            End If

            ' Example: a Change of 0.1 with ItFactor 0.99 is about 0.0366 after 100 steps, and all
            ' the steps together sum to about 6.3. A target out of reach therefore ends in the
            ' verify clamp or the 100-iteration limit.
            Change = Change * ItFactor

            iterationCount += 1

            If iterationCount > 100 Then
                ErrorAndExit(PM, FmtStr("FMT_FailedSimpleGlazingSetup", myCons.name), "0165")
            End If

        Loop

    End Function

    ''' <summary>
    ''' Fits GetGlazingValues(9) to Targ by moving both panes' solar transmittance and reflectance
    ''' together. If it is too high, transmittance drops by one step and reflectance rises by 1.5
    ''' steps while transmittance plus reflectance stays under 0.999, otherwise by one step. If it
    ''' is too low, transmittance rises and reflectance falls, but only when material 1's internal
    ''' reflectance exceeds the step. Returns True if anything changed; more than 100 iterations
    ''' ends in ErrorAndExit.
    ''' </summary>
    Public Function DGShadingCoeff(ByVal PM As clsProjectManager, ByRef myCons As TBD.Construction, ByVal Targ As Single, ByVal Tol As Single, ByVal Change As Single, ByVal ItFactor As Single) As Boolean

        Dim iterationCount As Short

        Dim G1 As TBD.material
        Dim G2 As TBD.material
        G1 = myCons.materials(1)
        G2 = myCons.materials(3)

        iterationCount = 0

        Dim sc As Single
        Dim i As Boolean

        Dim t As Single
        Dim r As Single

        ' t and r start from material 1 and are then written to all four faces, so material 3's
        ' starting values are replaced at the first change.
        t = G1.solarTransmittance
        r = G1.externalSolarReflectance

        Do
            sc = myCons.GetGlazingValues(9)
            If sc > Targ + Tol Then
                t = t - Change
                G1.solarTransmittance = t
                G2.solarTransmittance = t
                ' Example: t 0.6, r 0.2 and step 0.01 move to t 0.59, and because 0.59 + 0.2 +
                ' 0.015 < 0.999, r becomes 0.215.
                If t + r + (1.5 * Change) < 0.999 Then
                    r = r + 1.5 * Change
                Else
                    r = r + Change
                End If
                G1.externalSolarReflectance = r
                G1.internalSolarReflectance = r
                G2.externalSolarReflectance = r
                G2.internalSolarReflectance = r
                i = True
            ElseIf sc + Tol < Targ Then
                t = t + Change
                G1.solarTransmittance = t
                G2.solarTransmittance = t
                If G1.internalSolarReflectance > Change Then
                    r = r - Change
                    G1.externalSolarReflectance = r
                    G1.internalSolarReflectance = r
                    G2.externalSolarReflectance = r
                    G2.internalSolarReflectance = r
                End If
                i = True
            Else
                DGShadingCoeff = i
                Exit Do
            End If
            Change = Change * ItFactor

            iterationCount += 1

            If iterationCount > 100 Then
                ErrorAndExit(PM, FmtStr("FMT_FailedSimpleGlazingSetup", myCons.name), "0164")
            End If

        Loop Until Not i

    End Function


    ''' <summary>
    ''' Fits GetGlazingValues(1) to Targ within Tol by adjusting both panes' light transmittance.
    ''' When material 1's transmittance is no larger than the step, it adjusts their reflectance
    ''' instead. Raising transmittance also lowers reflectance once the two sum past 1. Unlike the
    ''' other tuners it returns nothing, and more than 100 iterations ends in ErrorAndExit.
    ''' </summary>
    Public Sub DGLightTrans(ByVal PM As clsProjectManager, ByRef myCons As TBD.Construction, ByVal Targ As Single, ByVal Tol As Single, ByVal Change As Single, ByVal ItFactor As Single)

        Dim G1 As TBD.material
        Dim G2 As TBD.material
        G1 = myCons.materials(1)
        G2 = myCons.materials(3)

        Dim iterationCount As Short

        iterationCount = 0

        Dim t As Single
        Dim r As Single

        t = G1.lightTransmittance
        r = G1.externalLightReflectance

        Dim dgLT As Single

        Do
            dgLT = myCons.GetGlazingValues(1)
            If dgLT > Targ + Tol Then
                If (G1.lightTransmittance > Change) Then
                    t = t - Change
                    G1.lightTransmittance = t
                    G2.lightTransmittance = t

                Else
                    r = r + Change
                    G1.externalLightReflectance = r
                    G1.internalLightReflectance = r
                    G2.externalLightReflectance = r
                    G2.internalLightReflectance = r
                End If

            ElseIf dgLT + Tol < Targ Then
                t = t + Change
                G1.lightTransmittance = t
                G2.lightTransmittance = t
                If (r + t > 1) Then
                    r = r - Change
                    G1.internalLightReflectance = r
                    G1.externalLightReflectance = r
                    G2.internalLightReflectance = r
                    G2.externalLightReflectance = r
                End If
            Else
                Exit Do

            End If
            Change = Change * ItFactor

            iterationCount += 1

            If iterationCount > 100 Then
                ErrorAndExit(PM, FmtStr("FMT_FailedSimpleGlazingSetup", myCons.name), "0163")
            End If

        Loop

    End Sub

    ''' <summary>
    ''' Opens the TBD document at PM.TBDPath and reconnects it to the IDF data by name. Building
    ''' elements get the construction named in the IDF, and zones get the internal condition at
    ''' their TBDICIndex. Elements with construction index -789 get the divide/1 construction, which
    ''' is created, together with an always-open aperture type, whenever any element needs it.
    ''' Lookups that throw or return Nothing are skipped, and the document is then saved, closed and
    ''' its COM object released.
    ''' </summary>
    Public Sub AssignTBDICsConstructions(ByVal PM As clsProjectManager)

        Dim td As New TBD.TBDDocumentClass
        td.open(PM.TBDPath)

        Dim Building As TBD.Building
        Building = td.Building

        Dim divide1Required As Boolean = False

        'Building elements without a construction are assigned the divide/1 construction.
        For Each IDFImportBE As clsIDFTBDBuildingElement In PM.IDF.TBDBEs
            ' Entries with an empty or missing name are ignored in both passes.
            If Not String.IsNullOrEmpty(IDFImportBE.Name) Then

                If IDFImportBE.ConstructionIndex = -789 Then

                    divide1Required = True
                    ' Setting ConstructionName in the IDF data lets the name lookup below find
                    ' divide/1.
                    IDFImportBE.ConstructionName = "divide/1"

                End If
            End If
        Next

        'Create divide/1 construction in TBD file if it occurs in the
        'IDF file.
        If divide1Required Then
            CreateDivide1(Building)
            CreateAlwaysOpenAperture(Building)
        End If

        'Assign constructions to building elements by name
        For Each IDFImportBE As clsIDFTBDBuildingElement In PM.IDF.TBDBEs
            If Not String.IsNullOrEmpty(IDFImportBE.Name) Then
                Dim b1 As TBD.buildingElement = Nothing
                Try
                    b1 = Building.GetBuildingElementByName(IDFImportBE.Name)
                Catch ex As Exception
                    Continue For
                End Try
                If b1 IsNot Nothing Then
                    Dim c As TBD.Construction = Nothing
                    Try
                        c = Building.GetConstructionByName(IDFImportBE.ConstructionName)
                    Catch ex As Exception
                        Continue For
                    End Try
                    If c IsNot Nothing Then
                        b1.AssignConstruction(c)
                        If IDFImportBE.ConstructionName = "divide/1" Then
                            ' Elements using divide/1 also get aperture type 0, the first aperture
                            ' type in the file.
                            b1.AssignApertureType(Building.GetApertureType(0))
                        End If
                    End If
                End If
            End If
        Next

        'Assign internal conditions to zones
        For Each IDFImportZ As clsIDFZone In PM.IDF.Zones
            ' Zones with a negative TBDICIndex keep whatever condition the file already gives
            ' them.
            If IDFImportZ.TBDICIndex >= 0 Then
                Dim Z As TBD.zone = Nothing
                Try
                    Z = Building.GetZoneByName(IDFImportZ.Name)
                Catch ex As Exception
                    Continue For
                End Try
                If Z IsNot Nothing Then
                    Dim ic As TBD.InternalCondition = Nothing
                    Try
                        ic = Building.GetIC(CInt(IDFImportZ.TBDICIndex))
                    Catch ex As Exception
                        Continue For
                    End Try
                    If ic IsNot Nothing Then
                        Z.AssignIC(ic, True)
                    End If
                End If
            End If
        Next

        td.save()
        td.close()
        ' Releasing the COM reference frees the TBD document object without waiting for garbage
        ' collection.
        If System.Runtime.InteropServices.Marshal.IsComObject(td) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(td)
    End Sub

    ''' <summary>
    ''' Adds a glazing construction named divide/1 with one pane 0.001 wide and of conductivity
    ''' 1000, so its layer resistance is 0.001 / 1000 = 0.000001. The pane has full solar and light
    ''' transmittance, no reflectance and emissivity 1 on both faces.
    ''' </summary>
    Public Sub CreateDivide1(ByVal myBuilding As Building)

        Dim myConst As TBD.Construction = myBuilding.AddConstruction(Nothing)
        myConst.name = "divide/1"

        myConst.type = CType(2, TBD.ConstructionTypes) 'Glazing

        Dim myMat1 As TBD.material = myConst.AddMaterial

        myMat1.name = "divide/1 - mat"
        myMat1.type = 3
        myMat1.width = 0.001
        myMat1.conductivity = 1000
        myMat1.vapourDiffusionFactor = 0.001
        myMat1.solarTransmittance = 1.0#
        myMat1.externalSolarReflectance = 0.0#
        myMat1.internalSolarReflectance = 0.0#
        myMat1.lightTransmittance = 1.0#
        myMat1.internalLightReflectance = 0.0#
        myMat1.externalLightReflectance = 0.0#
        myMat1.externalEmissivity = 1.0#
        myMat1.internalEmissivity = 1.0#
        myMat1.isBlind = 0

    End Sub

    ''' <summary>
    ''' Adds an aperture type named Always Open with a constant (type 1) profile of value 1, and
    ''' enables it on every calendar day type, read from index 1 until Nothing is returned.
    ''' </summary>
    Public Sub CreateAlwaysOpenAperture(ByVal myBuilding As Building)

        Dim myApertureType As ApertureType = myBuilding.AddApertureType(Nothing)

        myApertureType.name = "Always Open"

        myApertureType.GetProfile.type = CType(1, TBD.ProfileTypes)
        myApertureType.GetProfile.value = 1

        Dim dayTypeIndex As Integer = 1
        Do While Not myBuilding.GetCalendar.dayTypes(dayTypeIndex) Is Nothing

            myApertureType.SetDayType(myBuilding.GetCalendar.dayTypes(dayTypeIndex), True)

            dayTypeIndex = dayTypeIndex + 1
        Loop

    End Sub

End Module

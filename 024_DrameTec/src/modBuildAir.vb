''' <summary>
''' Adds the scoops listed in the scoop document to the TBD building as extra zones, and writes each
''' scoop's wind pressure coefficients to a text file. BuildAirScoops works through a snapshot of
''' the existing zones and gathers each zone's scoops from the zone-to-scoop association records. On
''' the first scoop it finds, it calls PrepareOutput once to create the shared building elements,
''' aperture type, constructions and coefficient file header. CreateAirscoop picks the flattest
''' surface of the zone. CreateGeometry sizes the scoop from its model and splits it into four
''' quadrant zones through CreateZone, which appends one coefficient line per quadrant aperture.
''' Module fields carry the elements, the current base width and the output path between these
''' calls, so PrepareOutput must run before any geometry is built.
''' </summary>
Module modBuildAir
    ''' <summary>
    ''' Created once by PrepareOutput and shared by every scoop: the housing walls and roof use
    ''' AirscoopBE, the two dividers of each quadrant use CrossBE, and base links and apertures use
    ''' OpenBE.
    ''' </summary>
    Private AirscoopBE As TBD.buildingElement
    Private CrossBE As TBD.buildingElement
    Private OpenBE As TBD.buildingElement

    ''' <summary>
    ''' FavCoeffs, UnFavCoeffs and ShiftArray each assume exactly 8 entries, so changing this value
    ''' alone breaks the rotation and the file lines.
    ''' </summary>
    Private NumDirs As Integer = 8

    ''' <summary>
    ''' Filled at the start of BuildAirScoops and indexed by the scoop's Model (0 to 3) and Porting
    ''' (0 to 6); GetApertureHeight divides the entry by 4 to get a per-quadrant figure.
    ''' </summary>
    Private FindAeqArray(3, 6) As Single
    ''' <summary>
    ''' Indexed by the scoop document's TerrainType (0 to 3).
    ''' </summary>
    Private FindTurbulentFactor(3) As Single

    Private myApertureType As TBD.ApertureType

    ''' <summary>
    ''' Set by InitCoeffsFile and read by every AppendCoeffsFile call, so appends only work after
    ''' PrepareOutput has run.
    ''' </summary>
    Private OutputFilePath As String
    ''' <summary>
    ''' Side of the current scoop's square base. CreateGeometry sets it for each scoop, and
    ''' GetApertureHeight and CreateZone then read it.
    ''' </summary>
    Private CurrentBaseWidth As Single


    Public Sub BuildAirScoops()
        'Do the scoop geometry last (before that is where TBD building is finished: i.e. scoops are not to be included in particle tracing sims)

        Dim curZone As TBD.zone
        Dim curScoopZoneRecord As TasScoopLib.ZoneAirAssociation
        Dim curScoop As TasScoopLib.Airscoop
        Dim CurZoneScoops As System.Collections.ObjectModel.Collection(Of TasScoopLib.Airscoop)
        Dim ScoopZoneCollection As Collection
        Dim LocalZoneByNum As Long
        ' Limits PrepareOutput to one call per run, and to none when no zone has a scoop, so such
        ' buildings get no extra elements and no coefficient file.
        Dim OutputPrepared As Boolean


        'Add areas here

        FindAeqArray(0, 0) = 0.0895082
        ' Rows are Model 0 to 3 and columns are Porting 0 to 6; the table is refilled on every
        ' call of BuildAirScoops.
        FindAeqArray(0, 1) = 0.093639344
        FindAeqArray(0, 2) = 0.08996721
        FindAeqArray(0, 3) = 0.080786884
        FindAeqArray(0, 4) = 0.081
        FindAeqArray(0, 5) = 0.072
        FindAeqArray(0, 6) = 0.071344264

        FindAeqArray(1, 0) = 0.23336066
        FindAeqArray(1, 1) = 0.26586884
        FindAeqArray(1, 2) = 0.25544262
        FindAeqArray(1, 3) = 0.22937705
        FindAeqArray(1, 4) = 0.22937705
        FindAeqArray(1, 5) = 0.203
        FindAeqArray(1, 6) = 0.20264

        FindAeqArray(2, 0) = 0.44434425
        FindAeqArray(2, 1) = 0.52337706
        FindAeqArray(2, 2) = 0.50285244
        FindAeqArray(2, 3) = 0.45154098
        FindAeqArray(2, 4) = 0.452
        FindAeqArray(2, 5) = 0.4
        FindAeqArray(2, 6) = 0.3689836

        FindAeqArray(3, 0) = 0.70647544
        FindAeqArray(3, 1) = 0.856
        FindAeqArray(3, 2) = 0.823
        FindAeqArray(3, 3) = 0.739
        FindAeqArray(3, 4) = 0.739
        FindAeqArray(3, 5) = 0.655
        FindAeqArray(3, 6) = 0.62537706

        ' The factors rise from 1.1 to 1.4. A larger factor enlarges the effective area in
        ' GetApertureHeight and so gives a taller aperture.
        FindTurbulentFactor(0) = 1.1
        FindTurbulentFactor(1) = 1.2
        FindTurbulentFactor(2) = 1.3
        FindTurbulentFactor(3) = 1.4

        'Create new empty collection
        ScoopZoneCollection = New Collection
        OutputPrepared = False

        ' Zones are copied first because CreateZone adds quadrant zones to the same building, and
        ' walking GetZone directly would reach those new zones. Keying by GUID makes Add throw on
        ' a duplicate GUID.
        LocalZoneByNum = 0
        Do While myBuilding.GetZone(LocalZoneByNum) IsNot Nothing
            ScoopZoneCollection.Add(myBuilding.GetZone(LocalZoneByNum), myBuilding.GetZone(LocalZoneByNum).GUID)
            LocalZoneByNum = LocalZoneByNum + 1
        Loop

        'For each zone, loop through scoops in the zone
        For Each curZone In ScoopZoneCollection
            CurZoneScoops = New System.Collections.ObjectModel.Collection(Of TasScoopLib.Airscoop)

            'Build collection of all scoops in the zone
            For Each curScoopZoneRecord In myScoopDoc.ZoneAirCol
                ' Each matching association record names one scoop by GUID. The inner search stops
                ' at the first scoop with that GUID, and a record that matches no scoop adds
                ' nothing.
                If curScoopZoneRecord.ZoneGUID = curZone.GUID Then
                    For Each curScoop In myScoopDoc.AirscoopCollection
                        If curScoop.AirscoopGUID = curScoopZoneRecord.AirscoopGUID Then
                            CurZoneScoops.Add(curScoop)
                            Exit For
                        End If
                    Next
                End If
            Next

            'check number of scoops
            If CurZoneScoops.Count > 0 Then
                'If this is first scoop to be output, write the coeffs file header
                If OutputPrepared = False Then
                    PrepareOutput()
                    OutputPrepared = True
                End If
                'Loop through the scoops and create each one
                For Each curScoop In CurZoneScoops
                    CreateAirscoop(curScoop, curZone)
                    ' CreateAirscoop's error handler sets creationFailed. Returning here skips all
                    ' remaining scoops and zones, while scoops already built stay in the model.
                    If creationFailed = True Then Exit Sub
                Next curScoop
            End If

            CurZoneScoops.Clear()
        Next curZone

    End Sub

    ''' <summary>
    ''' Any exception raised while choosing the surface or building the geometry shows a message and
    ''' sets creationFailed, which stops BuildAirScoops; a zone with no usable surface only logs a
    ''' non-fatal error of type 3.
    ''' </summary>
    Public Sub CreateAirscoop(ByVal AirscoopData As TasScoopLib.Airscoop, ByVal TargetZone As TBD.zone)
        'For now, we will only use the most horizontal surface on the roof of the zone to attach the scoop to

        Try
            Dim TopSurface As clsPASZoneSurf
            Dim ScoopBaseFound As Boolean
            Dim i As Long
            Dim curSurface As TBD.zoneSurface
            Dim curTargetZoneGuid As String

            TopSurface = New clsPASZoneSurf
            ' Starting at 90 means only surfaces with inclination strictly below 90 can win.
            ' Because the test is strict, the first of several equally flat surfaces is kept;
            ' surfaces at 30 and then 0 end with the 0 one.
            TopSurface.inclination = 90
            ScoopBaseFound = False

            'first look for the highest horizontal surface in TargetZone.
            curTargetZoneGuid = TargetZone.GUID
            i = 0
            Do While TargetZone.GetSurface(i) IsNot Nothing
                curSurface = TargetZone.GetSurface(i)

                'only non-ghost elements are suitable to attach scoops
                If Not curSurface.buildingElement.ghost Then

                    ' Surfaces stored with reversed set are skipped even when they are flat.
                    If curSurface.reversed = 0 Then
                        If curSurface.inclination < 90 Then
                            If curSurface.inclination < TopSurface.Inclination Then
                                TopSurface.CopyTBDZoneSurface(curSurface)
                                ScoopBaseFound = True
                            End If
                        End If
                    End If
                End If
                i = i + 1
            Loop

            If ScoopBaseFound = True Then
                CreateGeometry(TopSurface, AirscoopData, curTargetZoneGuid)
            Else
                'Log this in the errors collection
                Dim myError As clsErr
                myError = New clsErr

                ' The incremented count also serves as the collection key, so keys stay unique
                ' only while every logger increments numErrors first.
                numErrors = numErrors + 1
                With myError
                    .ErrMsg = "No suitable input surface found in """ & TargetZone.name & """ for """ & AirscoopData.AirscoopName & """. Airscoop not added."
                    .ErrRef = numErrors
                    .ErrType = 3
                    .IsFatalError = False
                End With
                myErrorCol.Add(myError, myError.ErrRef)

            End If

        Catch
            MsgBox("Error: Failed to create airscoop.")
            creationFailed = True
        End Try


    End Sub

    Private Sub CreateGeometry(ByRef BaseSurface As clsPASZoneSurf, ByVal AirscoopData As TasScoopLib.Airscoop, ByVal TargetZoneGuid As String)
        'Create the four quadrants for this airscoop, each as a separate zone, and link them to each other and the existing zone
        'If any error warnings found, quadrant won't be added

        Dim i As Long
        Dim CurBaseSurf As Single
        Dim CurBaseCentreAlt As Single
        Dim NewBaseSurf(3) As TBD.zoneSurface
        Dim NewZone(3) As TBD.zone

        ' Bases sit at Altitude plus half the AltitudeRange; for example, altitude 3 with range
        ' 0.4 gives 3.2.
        CurBaseCentreAlt = BaseSurface.Altitude + (BaseSurface.AltitudeRange / 2)

        'Assign size of sides depending on AirscoopData.model
        Select Case AirscoopData.Model
            ' Each model step adds 0.225 to the side. Only models 0 to 3 set a width, the same
            ' range as the rows of FindAeqArray.
            Case 0
                CurrentBaseWidth = 0.435
            Case 1
                CurrentBaseWidth = 0.66
            Case 2
                CurrentBaseWidth = 0.885
            Case 3
                CurrentBaseWidth = 1.11
        End Select

        ' Model 1 gives 0.66 squared = 0.4356, so each quadrant base gets 0.1089.
        CurBaseSurf = CurrentBaseWidth ^ 2

        ' Nothing is added to the target zone unless the aperture fits.
        If GetApertureHeight(AirscoopData, TargetZoneGuid) = -1 Then Exit Sub

        'Add each quadrant to the file
        With BaseSurface.Zone
            ' The four base openings go into the target zone, which is the copied surface's Zone.
            ' All four are centred at the same altitude and left unlinked until CreateZone links
            ' them.
            For i = 0 To 3
                'Create parent base surface
                NewBaseSurf(i) = .AddSurface()
                With NewBaseSurf(i)
                    .altitude = CurBaseCentreAlt
                    .altitudeRange = 0
                    .inclination = 0
                    .area = CurBaseSurf / 4
                    .buildingElement = OpenBE
                    .orientation = 0
                    ' 2.414213562373095 is 1 + √2. For example, 0.66 / 2.4142 = 0.273.
                    .planHydraulicDiameter = CurrentBaseWidth / 2.414213562373095
                    .type = 3           'make link later
                    .reversed = 0
                End With

                'Create associated quadrant zone
                NewZone(i) = CreateZone(NewBaseSurf(i), AirscoopData, i, TargetZoneGuid)
                ' The aperture height does not depend on the quadrant and is checked before the
                ' loop, so a failure is not expected here.
                If NewZone(i) Is Nothing Then Exit Sub
            Next i

            'Set surface link between base surfaces
            For i = 0 To 3
                ' CreateZone adds surfaces in a fixed order: 0 base link, 1 wall, 2 aperture, 3
                ' and 4 dividers, 5 roof. Indices 3 and 4 are therefore the two dividers, and
                ' reordering those AddSurface calls breaks these links.
                NewZone(i).GetSurface(3).type = 3
                ' The first divider of zone i links to the second divider of the next zone,
                ' closing the ring 0-1-2-3-0. Before the north offset, quadrant 0's first divider
                ' faces 135 and quadrant 1's second divider faces 315, so each linked pair faces
                ' opposite ways.
                NewZone(i).GetSurface(3).linkSurface = NewZone((i + 1) Mod 4).GetSurface(4)

                NewZone((i + 1) Mod 4).GetSurface(4).type = 3
                NewZone((i + 1) Mod 4).GetSurface(4).reversed = -1
                NewZone((i + 1) Mod 4).GetSurface(4).linkSurface = NewZone(i).GetSurface(3)
            Next i
        End With

    End Sub


    Private Sub ConfigNewBaseSurface(ByRef NewSurf As Object, ByVal CopySurf As Object)
        'Basesurf is what the link surface of NewQuad should be defined as - i.e. the base surface of the zone attached to the scoop
        With NewSurf        'These are the base surfaces associated with each quadrant
            .altitude = CopySurf.altitude
            .altitudeRange = CopySurf.altitudeRange

            .area = CopySurf.area / 4
            .buildingElement = OpenBE
            .Orientation = CopySurf.Orientation
            .planHydraulicDiameter = CopySurf.planHydraulicDiameter / 4 * 2.414213562373095
            .Type = 3
        End With
    End Sub

    ''' <summary>
    ''' Returns Nothing when the aperture check fails. Otherwise it returns a quadrant zone whose
    ''' base is cross-linked with the given surface, joining it to the target zone.
    ''' </summary>
    Private Function CreateZone(ByRef BaseSurface As TBD.zoneSurface, ByVal AirscoopData As TasScoopLib.Airscoop, ByVal QuadIndex As Long, ByVal zoneGuid As String) As TBD.zone
        Dim BaseAlt As Single
        Dim BaseArea As Single
        Dim APermHeight As Single
        Dim AirScoopHeight As Single
        Dim EndZone As TBD.zone
        Dim NewBaseSurf As TBD.zoneSurface
        Dim curDir As Long
        Dim DirDiff As Single

        BaseAlt = BaseSurface.Altitude
        BaseArea = BaseSurface.Area

        ' Uses the same inputs as the check in CreateGeometry, so it gives the same height, and it
        ' logs the same error again if it fails.
        APermHeight = GetApertureHeight(AirscoopData, zoneGuid)

        If APermHeight = -1 Then
            CreateZone = Nothing
        Else
            ' The solid wall fills the lower band of the side and the aperture fills the top
            ' APermHeight, so together they make up the full Height.
            AirScoopHeight = AirscoopData.Height - APermHeight

            EndZone = myBuilding.AddZone()
            With EndZone
                .name = AirscoopData.AirscoopName & " - Quadrant " & Trim(Str(QuadIndex + 1))
                .floorArea = BaseArea
                .Volume = BaseArea * AirscoopData.Height
                ' For width 0.66 and Height 2: sqrt(0.4356 + 0.1089 + 4) = 2.132.
                .Length = ((Math.Pow(CurrentBaseWidth, 2)) + ((CurrentBaseWidth / 2) ^ 2) + (AirscoopData.Height ^ 2)) ^ 0.5
                .GUID = .GUID
                .output = False

                ' Surface index 0 faces down (inclination 180) and is reversed, mirroring the base
                ' added in the target zone. Setting linkSurface on both sides makes the link run
                ' both ways.
                NewBaseSurf = .AddSurface()

                With NewBaseSurf
                    .altitude = BaseSurface.Altitude
                    .altitudeRange = BaseSurface.AltitudeRange
                    .area = BaseSurface.Area
                    .buildingElement = OpenBE
                    .orientation = BaseSurface.Orientation
                    .planHydraulicDiameter = BaseSurface.PlanHydraulicDiameter
                    .inclination = 180
                    .reversed = -1
                    .Type = 3
                    .linkSurface = BaseSurface

                End With
                BaseSurface.linkSurface = NewBaseSurf

                ' Outward direction of this quadrant's side, turned by NorthAngle. QuadIndex 1
                ' with NorthAngle 30 gives (90 + 330) Mod 360 = 60. The wall, the aperture and the
                ' coefficient shift all use this value.
                DirDiff = ((90 * QuadIndex) + (360 - AirscoopData.NorthAngle)) Mod 360

                'Add 4 vertical walls
                NewBaseSurf = .AddSurface
                With NewBaseSurf
                    .buildingElement = AirscoopBE
                    .inclination = 90
                    .orientation = DirDiff
                    .area = CurrentBaseWidth * AirScoopHeight
                    .planHydraulicDiameter = 0
                    ' The wall spans BaseAlt to BaseAlt + AirScoopHeight.
                    .altitude = BaseAlt + (AirScoopHeight / 2)
                    .altitudeRange = AirScoopHeight
                    .Type = 1
                End With

                'add 4 vertical apertures, and specify their wind pressure coefficients
                NewBaseSurf = .AddSurface
                With NewBaseSurf
                    .buildingElement = OpenBE
                    .inclination = 90
                    .orientation = DirDiff
                    .area = CurrentBaseWidth * APermHeight
                    .planHydraulicDiameter = 0
                    ' The aperture ends at BaseAlt + Height, which is the roof altitude.
                    .altitude = BaseAlt + AirScoopHeight + (APermHeight / 2)
                    .altitudeRange = APermHeight
                    .Type = 1
                End With

                ' Writes one line per quadrant, keyed by this zone's number and the aperture's
                ' surface number.
                OutputCoeffs(.number, NewBaseSurf.number, AirscoopData, NewBaseSurf.Orientation)

                'Add the crosswalls
                For curDir = 0 To 1
                    NewBaseSurf = .AddSurface
                    With NewBaseSurf
                        .buildingElement = CrossBE
                        .inclination = 90
                        ' The two dividers face 135 and 225 beyond the quadrant's direction. They
                        ' are type 3 so CreateGeometry can link them to the neighbouring
                        ' quadrants.
                        .orientation = ((90 * QuadIndex) + 135 + (90 * curDir) + (360 - AirscoopData.NorthAngle)) Mod 360
                        ' 0.7071067811865476 is 1/√2. Example: width 0.66 and Height 2 give an area of 0.933.
                        .area = 0.7071067811865476 * CurrentBaseWidth * AirscoopData.Height
                        .planHydraulicDiameter = 0
                        .altitude = BaseAlt + (AirscoopData.Height / 2)
                        .altitudeRange = AirscoopData.Height
                        .Type = 3
                    End With
                Next curDir

                'Add the roof
                NewBaseSurf = .AddSurface
                With NewBaseSurf
                    .buildingElement = AirscoopBE
                    .inclination = 0
                    .orientation = 0
                    .area = BaseSurface.Area
                    .planHydraulicDiameter = BaseSurface.PlanHydraulicDiameter
                    .altitude = BaseAlt + (AirscoopData.Height)
                    .altitudeRange = 0
                    .Type = 1
                End With

            End With

            CreateZone = EndZone
            EndZone = Nothing

            AirAdded = True
        End If

    End Function

    ''' <summary>
    ''' Reads CurrentBaseWidth, so CreateGeometry must set it first. A result of -1 means a
    ''' non-fatal error was logged: type 1 for an area that is too large, type 2 for a scoop that is
    ''' too short.
    ''' </summary>
    Private Function GetApertureHeight(ByVal AirscoopData As TasScoopLib.Airscoop, ByVal TargetZoneGuid As String) As Single
        Dim MarginOfSafety As Single
        Dim A_eq As Single
        Dim InvSqrtHeight As Single
        Dim BaseArea As Single
        Dim AirscoopEqAreaFactor As Single

        'Find marginOfSafety
        MarginOfSafety = 1

        BaseArea = CurrentBaseWidth ^ 2
        BaseArea = BaseArea / 4
        AirscoopEqAreaFactor = FindAeqArray(AirscoopData.Model, AirscoopData.Porting) / 4

        MarginOfSafety = FindTurbulentFactor(myScoopDoc.TerrainType)
        AirscoopEqAreaFactor = AirscoopEqAreaFactor * MarginOfSafety

        ' This is 1/A^2 - 1/B^2, with A the scaled effective area and B the quadrant base area; it
        ' is positive only when A is smaller than B.
        InvSqrtHeight = ((1) / (AirscoopEqAreaFactor ^ 2)) - ((1) / (BaseArea ^ 2))

        If InvSqrtHeight <= 0 Then
            'Log this in the errors collection
            Dim myError As clsErr
            myError = New clsErr

            numErrors = numErrors + 1
            myError.ErrMsg = "Effective area is greater than base area for """ & AirscoopData.AirscoopName & """. Airscoop not added."
            myError.ErrRef = numErrors
            myError.ErrType = 1
            myError.IsFatalError = False
            myErrorCol.Add(myError, myError.ErrRef)

            A_eq = -1
        Else
            ' Height = sqrt(1 / (1/A^2 - 1/B^2)) / width. For Model 1, Porting 0 and TerrainType
            ' 0: B = 0.1089 and A = 0.23336066 / 4 * 1.1 = 0.06418. That gives 242.8 - 84.3 =
            ' 158.5, then sqrt(1/158.5) = 0.0794, and 0.0794 / 0.66 = 0.120.
            InvSqrtHeight = 1 / InvSqrtHeight
            InvSqrtHeight = InvSqrtHeight ^ 0.5
            A_eq = InvSqrtHeight / CurrentBaseWidth

            ' An aperture equal to or taller than the scoop leaves no wall below it, so it is
            ' rejected.
            If AirscoopData.Height - A_eq <= 0 Then
                'Log this in the errors collection
                Dim myError As clsErr
                myError = New clsErr

                numErrors = numErrors + 1
                myError.ErrMsg = "Turret height/dimensions are not sufficient for the free area of """ & AirscoopData.AirscoopName & """. Airscoop not added."
                myError.ErrRef = numErrors
                myError.ErrType = 2
                myError.IsFatalError = False
                myErrorCol.Add(myError, myError.ErrRef)

                A_eq = -1
            End If

        End If

        GetApertureHeight = A_eq

    End Function

    Private Sub OutputCoeffs(ByVal ZoneNum As Long, ByVal SurfaceNum As Long, ByVal AirscoopData As TasScoopLib.Airscoop, ByVal Orientation As Single)
        'Appends new coeffs to the coeffs file

        Dim OutputCoeffsArr() As Single

        OutputCoeffsArr = GetWindPressCoeffs(AirscoopData, Orientation)

        AppendCoeffsFile(ZoneNum, SurfaceNum, OutputCoeffsArr)

    End Sub

    ''' <summary>
    ''' Rotates both tables to the aperture's orientation, then for each direction picks the entry
    ''' from the table chosen by that direction's Favourable flag.
    ''' </summary>
    Private Function GetWindPressCoeffs(ByVal AirscoopData As TasScoopLib.Airscoop, ByVal Orientation As Single) As Single()
        Dim i As Long
        Dim DirIndex As Long
        Dim ShiftFavCoeffsArr() As Single
        Dim ShiftUnFavCoeffsArr() As Single
        Dim EvalArr() As Single

        ReDim EvalArr(NumDirs - 1)
        ReDim ShiftFavCoeffsArr(NumDirs - 1)
        ReDim ShiftUnFavCoeffsArr(NumDirs - 1)

        'calculate index of shift for the wind pressure coefficient arrays (based on numdirs)
        'assign favourability to final array from the correct array based on the favourability flags of the airscoop
        DirIndex = (Orientation * NumDirs) / 360

        ShiftFavCoeffsArr = ShiftArray(FavCoeffs, DirIndex)
        ShiftUnFavCoeffsArr = ShiftArray(UnFavCoeffs, DirIndex)

        For i = 0 To NumDirs - 1
            ' Favourable must hold NumDirs flags, in the same direction order as the shifted
            ' tables.
            If AirscoopData.Favourable(i) = True Then
                EvalArr(i) = ShiftFavCoeffsArr(i)
            Else
                EvalArr(i) = ShiftUnFavCoeffsArr(i)
            End If
        Next i

        GetWindPressCoeffs = EvalArr

    End Function

    ''' <summary>
    ''' A new array is built on each call, which matters because ShiftArray rewrites the array it
    ''' receives.
    ''' </summary>
    Private Function FavCoeffs() As Single()
        'passed to the ShiftArray function
        Dim TempFavCoeffs(7) As Single

        TempFavCoeffs(0) = 0.7
        TempFavCoeffs(1) = 0.4
        TempFavCoeffs(2) = -0.7
        TempFavCoeffs(3) = -0.6
        TempFavCoeffs(4) = -0.4
        TempFavCoeffs(5) = -0.6
        TempFavCoeffs(6) = -0.7
        TempFavCoeffs(7) = 0.4

        FavCoeffs = TempFavCoeffs

    End Function

    ''' <summary>
    ''' Same layout as FavCoeffs with smaller magnitudes; used for directions whose flag is False.
    ''' </summary>
    Private Function UnFavCoeffs() As Single()
        'passed to the ShiftArray function
        Dim TempFavCoeffs(7) As Single

        TempFavCoeffs(0) = 0.2
        TempFavCoeffs(1) = 0.1
        TempFavCoeffs(2) = -0.2
        TempFavCoeffs(3) = -0.2
        TempFavCoeffs(4) = -0.1
        TempFavCoeffs(5) = -0.2
        TempFavCoeffs(6) = -0.2
        TempFavCoeffs(7) = 0.1

        UnFavCoeffs = TempFavCoeffs

    End Function

    ''' <summary>
    ''' Rotates right by DirIndex places. Each pass moves every entry one index up and the last
    ''' entry to the front, so FavCoeffs shifted by 1 gives 0.4, 0.7, 0.4, -0.7, -0.6, -0.4, -0.6,
    ''' -0.7. The change is made in place on the caller's array.
    ''' </summary>
    Private Function ShiftArray(ByVal InArray() As Single, ByVal DirIndex As Long) As Single()
        Dim TempValue As Single
        Dim i As Long, j As Long

        If DirIndex = 0 Then
            ShiftArray = InArray
        Else
            For i = 0 To DirIndex - 1
                'The value which rotates around to become the first element will be the last element of the original array
                TempValue = InArray(7) 'Will always be the last element of the array for identical shifting around a circle
                For j = 0 To 7
                    Dim temp As Single
                    temp = InArray(j)        'Cache the element of the original array
                    InArray(j) = TempValue   'Overwrite the element with the previously cached value
                    TempValue = temp         'Carry the cached element on to the next position
                Next j
            Next i
            ShiftArray = InArray
        End If

    End Function

#Region "Output Coefficients to text file"
    Private Sub InitCoeffsFile()
        Dim FStream As System.IO.FileStream
        Dim Writer As System.IO.StreamWriter
        Dim curDir As Long
        Dim CoeffsFileName As String
        Dim Line As String

        ' Replaces the last three characters of TBDPath, so a path ending in tbd becomes the same
        ' path ending in txt.
        OutputFilePath = Left(TBDPath, Len(TBDPath) - 3) & "txt"
        'check if it already exists. If it does, delete it (so that all obsolete airscoops are removed)
        CoeffsFileName = Dir(OutputFilePath)
        ' Deleting first lets FileMode.CreateNew succeed, since CreateNew throws when the file
        ' exists; it also drops lines left by earlier runs.
        If CoeffsFileName <> "" Then Kill(OutputFilePath)

        FStream = System.IO.File.Open(OutputFilePath, System.IO.FileMode.CreateNew)
        Writer = New System.IO.StreamWriter(FStream)

        ' The header is the direction count, then the directions in 360 / NumDirs steps: 0 45 90
        ' 135 180 225 270 315, with a trailing space.
        Writer.WriteLine(NumDirs)
        Line = ""
        For curDir = 0 To NumDirs - 1
            Line = Line & Trim(Str(curDir * (360 / NumDirs))) & " "
        Next curDir
        Writer.WriteLine(Line)

        Writer.Close()
        FStream.Close()

        'Set the coeffs file in the TBD file (create windPressureFile in generalDetails)
        CoeffsFileName = Dir(OutputFilePath)
        ' Dir returns only the file name, so the TBD file records the bare name without its
        ' folder.
        myTBDDoc.Building.GetGeneralDetails().windPressureCoeffFile = CoeffsFileName

    End Sub

    Private Sub AppendCoeffsFile(ByVal ZoneNumber As Long, ByVal SurfaceNumber As Long, ByVal Coeffs() As Single)
        Dim FStream As System.IO.FileStream
        Dim Writer As System.IO.StreamWriter
        Dim curDir As Long
        Dim Line As String

        ' Str puts a leading space before positive numbers and always uses a period as the decimal
        ' point; Trim removes the space. Each line holds the zone number, the surface number, then
        ' NumDirs coefficients.
        Line = Trim(Str(ZoneNumber)) & " "
        Line = Line & Trim(Str(SurfaceNumber)) & " "

        For curDir = 0 To NumDirs - 1
            Line = Line & Trim(Str(Coeffs(curDir))) & " "
        Next curDir

        ' Each call opens the file in Append mode and closes it again, adding after the header
        ' from InitCoeffsFile.
        FStream = System.IO.File.Open(OutputFilePath, System.IO.FileMode.Append)
        Writer = New System.IO.StreamWriter(FStream)

        Writer.WriteLine(Line)

        Writer.Close()
        FStream.Close()

    End Sub
#End Region

#Region "Prepare airscoop in TBD file"
    ''' <summary>
    ''' Each call adds three more building elements with the same fixed GUIDs, which is why
    ''' BuildAirScoops calls it only once.
    ''' </summary>
    Public Sub PrepareOutput()
        'Build airscoop constructions and building elements with associated parameters

        Dim i As Long
        Dim dayIndex As Long
        Dim myCalendar As Object

        'Add building elements
        AirscoopBE = myBuilding.AddBuildingElement()
        AirscoopBE.GUID = "AirscoopBE"
        With AirscoopBE
            .name = "Airscoop housing"
            .ghost = 0
            .width = 0
        End With

        CrossBE = myBuilding.AddBuildingElement()
        CrossBE.GUID = "CrossBE"
        With CrossBE
            .name = "Aiscoop divider"
            .ghost = 0
            .width = 0
        End With

        OpenBE = myBuilding.AddBuildingElement()
        OpenBE.GUID = "OpenBE"
        With OpenBE
            .name = "Airscoop \aperture"
            .ghost = 0
            .width = 0
        End With

        ' An existing type named Airscoop openings is reused; if several share that name, the last
        ' one found is kept.
        myApertureType = Nothing

        i = 0
        Do While myBuilding.GetApertureType(i) IsNot Nothing
            If myBuilding.GetApertureType(i).name = "Airscoop openings" Then
                myApertureType = myBuilding.GetApertureType(i)
            End If
            i = i + 1
        Loop
        If myApertureType Is Nothing Then
            myApertureType = myBuilding.AddApertureType(Nothing)
            With myApertureType
                .name = "Airscoop openings"
                .description = "Do not delete"
            End With
            With myApertureType.GetProfile()
                .type = 1 'hourly fraction
                .value = 1
                .factor = 1
            End With
        End If

        'Set all daytypes to open 24-7
        myCalendar = myBuilding.GetCalendar()
        ' Day types are read from index 1 until one is Nothing. Each one is set on the aperture
        ' type, whether it was found or newly created.
        dayIndex = 1
        Do While myCalendar.dayTypes(dayIndex) IsNot Nothing
            myApertureType.SetDayType(myCalendar.dayTypes(dayIndex), True)
            dayIndex = dayIndex + 1
        Loop

        OpenBE.AssignApertureType(myApertureType)

        ' These calls must come after the AddBuildingElement calls above, because they assign to
        ' AirscoopBE, CrossBE and OpenBE.
        ChangeBEColour()
        CreateAirScoopConstruction()

        ' Runs last; it sets OutputFilePath before any CreateZone call appends a line.
        InitCoeffsFile()

    End Sub

    Private Sub ChangeBEColour()
        AirscoopBE.colour = RGB(255, 0, 0)
    End Sub


    ''' <summary>
    ''' Scans in index order, starting at 1 when index 0 is Nothing, and stops at the first empty
    ''' index. A building with no constructions gives an empty collection.
    ''' </summary>
    Private Function GetTBDConstructions() As Collection
        Dim tbdMat As Collection
        Dim i As Long

        tbdMat = New Collection
        'This returns the first Construction or nothing if there are no Constructions
        If myBuilding.GetConstruction(0) Is Nothing Then
            i = 1
        Else
            i = 0
        End If

        Do While myBuilding.GetConstruction(i) IsNot Nothing
            tbdMat.Add(myBuilding.GetConstruction(i))
            i = i + 1
        Loop

        GetTBDConstructions = tbdMat

    End Function

    Private Sub CreateAirScoopConstruction()
        'Create Airscoop Constructions

        Dim tbdMat As Collection
        Dim matConst As String
        Dim matCross As String
        Dim myConst As Object
        Dim myScoopConst As Object
        Dim myCrossConst As Object
        Dim myMaterial As Object
        Dim mySecondMat As Object
        Dim myThirdMat As Object

        tbdMat = New Collection
        matConst = "ABS Airscoop Housing"
        matCross = "Aiscoop divider"
        myScoopConst = Nothing
        myCrossConst = Nothing
        tbdMat = GetTBDConstructions()

        ' Matches by exact name, and the last match wins. A found construction is reused, and its
        ' layers are left unchanged.
        For Each myConst In tbdMat
            Select Case myConst.Name
                Case matConst
                    myScoopConst = myConst
                Case matCross
                    myCrossConst = myConst
            End Select
        Next myConst

        If myScoopConst Is Nothing Then
            'No scoop construction
            myScoopConst = myBuilding.AddConstruction(Nothing)
            With myScoopConst
                .Type = 1 'opaque
                .Name = matConst
                .Description = matConst
            End With

            'We need three layers: a plastic board + air layer + plastic
            myMaterial = myScoopConst.AddMaterial
            MakePlasticLayer(myMaterial)
            mySecondMat = myScoopConst.AddMaterial
            MakeAirLayer(mySecondMat)
            myMaterial = myScoopConst.AddMaterial
            MakePlasticLayer(myMaterial)
        End If

        AirscoopBE.AssignConstruction(myScoopConst)     'Airscoop housing is a more detailed construction
        OpenBE.AssignConstruction(myScoopConst)

        If myCrossConst Is Nothing Then
            myCrossConst = myBuilding.AddConstruction(Nothing)
            With myCrossConst
                .Type = 1 'opaque
                .Name = matCross
                .Description = matCross
            End With

            'We need a layer of plywood.
            myThirdMat = myCrossConst.AddMaterial
            ' A single layer 0.009 wide.
            MakeMetalLayer(myThirdMat)
        End If

        CrossBE.AssignConstruction(myCrossConst)

    End Sub

    Private Sub MakeMetalLayer(ByRef myMat As Object)
        With myMat
            .Type = 2
            .Name = "am1sheet\24"
            .Description = "PLYWOOD 1 *2"

            .conductivity = 0.124
            .specificHeat = 2000
            .density = 513
            .vapourDiffusionFactor = 100
            .externalSolarReflectance = 0.3
            .internalSolarReflectance = 0.3
            .externalLightReflectance = 0
            .internalLightReflectance = 0
            .externalEmissivity = 0.9
            .internalEmissivity = 0.9
            .Width = 0.009

        End With
    End Sub

    ''' <summary>
    ''' A solid layer like the one from MakeMetalLayer, but 0.003 wide, denser and with 0.5
    ''' reflectances; it is used for both faces of the housing.
    ''' </summary>
    Private Sub MakePlasticLayer(ByRef myMat As Object)
        With myMat
            .Type = 2
            .Name = "am1tile\8"
            .Description = "PLASTIC *3"

            .conductivity = 0.5
            .specificHeat = 837
            .density = 1050
            .vapourDiffusionFactor = 99
            .externalSolarReflectance = 0.5
            .internalSolarReflectance = 0.5
            .externalLightReflectance = 0.5
            .internalLightReflectance = 0.5
            .externalEmissivity = 0.9
            .internalEmissivity = 0.9
            .Width = 0.003
        End With
    End Sub

    ''' <summary>
    ''' A type 4 layer set by a convection coefficient rather than by conductivity and density.
    ''' </summary>
    Private Sub MakeAirLayer(ByRef myMat As Object)
        With myMat
            .Type = 4
            .Name = "am1cav\5"
            .Description = "50MM AIR (HORIZONTAL FLOW)"
            .Width = 0.05
            .convectionCoefficient = 1.25
            .vapourDiffusionFactor = 1
        End With
    End Sub

#End Region

End Module

' Collects geometry and condition adjustments that a Building applies to a TBD model. Zone vertex
' heights give an altitude range. Door surfaces are measured in plan: GetTotalDoorWidth passes its
' collection of door boxes and its running total by reference to foundXYpair, so repeated or
' overlapping door surfaces are counted once. Airscoop apertures are retyped, and the notional and
' reference internal-condition passes reset emitters, infiltration and thermostat profiles by the
' TPD system type of each condition's first zone, each pass ending with UnassignIZAMs. Zones are
' matched across the TBD model, tpdxSource and the SourceSet by GUID, and the remaining methods
' re-export a copied TBD and set per-zone output flags.
Option Explicit On

Imports TBD
Imports Ionic.Zip
Imports TPDx
Imports System.IO
Imports EDSL.Controls
Imports TM52


Partial Public Class Building
    Implements IXmlSerialise


#Region "HBDK Output Routines"
    ''' <summary>
    ''' Returns the highest vertex z of the zone in X and the lowest in Y, taken from the perimeter
    ''' face points of every room surface of every surface whose type is not 0. If no vertex is
    ''' found, the sentinels survive and the result is X = -100000000, Y = 100000000, so a result
    ''' with X below Y means the zone had no usable geometry.
    ''' </summary>
    Private Function GetMinMaxZoneAltitude(ByVal tbdZone As TBD.zone) As Point

        Dim returnPoint As New Point
        returnPoint.X = -99999
        returnPoint.Y = 99999

        Dim i As Long, j As Long = 0&
        ' Sentinels far outside any real coordinate, so the first vertex read replaces both.
        Dim maxZ As Single = -100000000, minZ As Single = 100000000

        ' i starts at 0 (Long default). GetSurface returns Nothing past the last index, which is
        ' what ends the outer loop; the inner loops end the same way.
        Dim currentsurface As TBD.zoneSurface = tbdZone.GetSurface(i)

        Do Until currentsurface Is Nothing


            ' Surfaces of type 0 are left out of the range entirely.
            If currentsurface.type <> CType(0, TBD.SurfaceType) Then

                j = 0&
                Dim tempRoomSurface As RoomSurface = currentsurface.GetRoomSurface(j)

                Do Until tempRoomSurface Is Nothing

                    Dim k As Long = 0&
                    ' Room surfaces without a perimeter or face add nothing, rather than failing.
                    If tempRoomSurface.GetPerimeter IsNot Nothing Then
                        If tempRoomSurface.GetPerimeter.GetFace IsNot Nothing Then
                            Dim myTasPoint As TasPoint = tempRoomSurface.GetPerimeter.GetFace.GetPoint(k)
                            Do Until myTasPoint Is Nothing

                                If myTasPoint.z > maxZ Then
                                    maxZ = myTasPoint.z
                                End If
                                If myTasPoint.z < minZ Then
                                    minZ = myTasPoint.z
                                End If

                                k = k + 1&
                                myTasPoint = tempRoomSurface.GetPerimeter.GetFace.GetPoint(k)
                            Loop
                        End If
                    End If

                    j = j + 1&
                    tempRoomSurface = currentsurface.GetRoomSurface(j)
                Loop
            End If

            i = i + 1&
            currentsurface = tbdZone.GetSurface(i)
        Loop

        ' CInt rounds to the nearest integer with halves going to the even value, e.g. vertices at
        ' z = 0.0 and 3.6 give X = 4, Y = 0, and 2.5 would give 2.
        returnPoint.X = CInt(maxZ)
        returnPoint.Y = CInt(minZ)

        GetMinMaxZoneAltitude = returnPoint
    End Function

    ''' <summary>
    ''' Sums the plan widths of door surfaces in the zone: only type 1 surfaces whose element is the
    ''' very same object as one of the two door elements passed in, since Is compares references.
    ''' Each room surface's width is the diagonal of its x/y bounding box; for a vertical door this
    ''' is its horizontal length. foundXYpair drops repeats and overlaps.
    ''' </summary>
    Private Function GetTotalDoorWidth(ByVal tbdZone As TBD.zone, notionPedestrianDoor As TBD.buildingElement, notionVehicleAccessDoor As TBD.buildingElement) As Single

        Dim ReturnDoorWidth As Single = 0.0
        Dim TempTotalDoorWidth As Single = 0.0
        Dim i As Long = 0&, j As Long = 0&, currentSurface As TBD.zoneSurface, currentRoomSurface As RoomSurface, currentElement As TBD.buildingElement
        Dim doorXYCol As New Collection

        currentSurface = tbdZone.GetSurface(i)

        Do Until currentSurface Is Nothing

            currentElement = currentSurface.buildingElement
            Dim currentElementName As String = currentElement.name

            ' And evaluates both sides, so currentElement is always read even when the type test
            ' fails.
            If currentSurface.type = CType(1, TBD.SurfaceType) And (currentElement Is notionPedestrianDoor Or currentElement Is notionVehicleAccessDoor) Then

                j = 0&
                currentRoomSurface = currentSurface.GetRoomSurface(j)
                Do Until currentRoomSurface Is Nothing

                    ' Reset for each room surface so each box covers only that surface's points.
                    Dim xMin As Single = 100000000, yMin As Single = 100000000
                    Dim xMax As Single = -100000000, yMax As Single = -100000000
                    Dim k As Long = 0&

                    If currentRoomSurface.GetPerimeter IsNot Nothing Then
                        If currentRoomSurface.GetPerimeter.GetFace IsNot Nothing Then
                            Dim myTasPoint As TasPoint = currentRoomSurface.GetPerimeter.GetFace.GetPoint(k)
                            Do Until myTasPoint Is Nothing

                                If myTasPoint.x > xMax Then
                                    xMax = myTasPoint.x
                                End If
                                If myTasPoint.x < xMin Then
                                    xMin = myTasPoint.x
                                End If
                                If myTasPoint.y > yMax Then
                                    yMax = myTasPoint.y
                                End If
                                If myTasPoint.y < yMin Then
                                    yMin = myTasPoint.y
                                End If

                                k = k + 1
                                myTasPoint = currentRoomSurface.GetPerimeter.GetFace.GetPoint(k)
                            Loop
                        End If
                    End If

                    ' check whether we already have this door surface in the collection
                    If k > 0 AndAlso foundXYpair(xMin, yMin, xMax, yMax, doorXYCol, TempTotalDoorWidth) = False Then

                        ' this is a new door surface: add its minimum and maximum points to the collection

                        Dim TempMinPointsCollection As New Collection
                        ' Reached only when the face gave at least one point (k > 0); AndAlso then
                        ' skips foundXYpair for empty faces, whose untouched sentinels would give
                        ' a huge width. The box is stored as a two-item Collection, min corner
                        ' first and max corner second, which is the shape foundXYpair reads back.
                        Dim TempMinPoint As New PointF
                        Dim TempMaxPoint As New PointF

                        TempMinPoint.X = xMin
                        TempMinPoint.Y = yMin
                        TempMinPointsCollection.Add(TempMinPoint)

                        TempMaxPoint.X = xMax
                        TempMaxPoint.Y = yMax
                        TempMinPointsCollection.Add(TempMaxPoint)

                        doorXYCol.Add(TempMinPointsCollection)

                        ' The diagonal length of the plan box, using ^ (1/2) as a square root: a
                        ' door from (0,0) to (0.6,0.8) gives sqrt(0.36 + 0.64) = 1.0.
                        Dim TempDistance As Single = CSng(((xMax - xMin) ^ 2 + (yMax - yMin) ^ 2) ^ ((1) / 2))

                        ' The total may already have been lowered by foundXYpair, which subtracts
                        ' any stored door that this one contains, so adding the full new width
                        ' replaces that smaller door.
                        TempTotalDoorWidth = TempTotalDoorWidth + TempDistance
                    End If

                    j = j + 1&
                    currentRoomSurface = currentSurface.GetRoomSurface(j)
                Loop
            End If

            i = i + 1
            currentSurface = tbdZone.GetSurface(i)
        Loop

        ReturnDoorWidth = TempTotalDoorWidth

        doorXYCol = Nothing

        GetTotalDoorWidth = ReturnDoorWidth
    End Function

    ''' <summary>
    ''' Returns True when the new box should not be added: its corners match a stored box within
    ''' 0.01, or a stored box with a parallel diagonal already encloses it. When the new box instead
    ''' encloses a stored parallel one, that stored box is removed and its width taken off the ByRef
    ''' total, and the scan continues. The scan runs from the last item down to the first and stops
    ''' at the first match.
    ''' </summary>
    Private Function foundXYpair(ByVal xMin As Single, ByVal yMin As Single, ByVal xMax As Single, ByVal yMax As Single, ByRef doorXYCol As Collection, ByRef TempTotalDoorWidth As Single) As Boolean

        Dim found As Boolean = False
        Dim i As Integer = 0

        ' Collection is 1-based, so the scan goes from Count down to 1. Going downward means
        ' Remove(i) only shifts items that were already checked.
        i = doorXYCol.Count

        Do While i >= 1

            Dim TempChildArray As Collection = doorXYCol.Item(i)
            Dim TempMinPoint As PointF

            Dim TempChildxMin As Single = 100000000, TempChildyMin As Single = 100000000
            Dim TempChildxMax As Single = -100000000, TempChildyMax As Single = -100000000
            Dim reachedMin As Boolean = False, reachedMax As Boolean = False

            For Each TempMinPoint In TempChildArray

                ' Each coordinate must agree within 0.01: a stored min of (1.000, 2.000) matches a
                ' new min of (1.005, 2.000).
                If Math.Abs(TempMinPoint.X - xMin) <= 0.01 And Math.Abs(TempMinPoint.Y - yMin) <= 0.01 Then
                    reachedMin = True
                End If

                If Math.Abs(TempMinPoint.X - xMax) <= 0.01 And Math.Abs(TempMinPoint.Y - yMax) <= 0.01 Then
                    reachedMax = True
                End If

                ' The min corner is stored first, so a full match is seen at the second point and
                ' the loop exits before the box update below runs.
                If (reachedMin And reachedMax) Then
                    'Exit the loop
                    found = True
                    Exit For
                End If

                ' Rebuilds the stored box from its two points; for the min/max pair this gives the
                ' same corners back.
                If TempMinPoint.X > TempChildxMax Then
                    TempChildxMax = TempMinPoint.X
                End If
                If TempMinPoint.X < TempChildxMin Then
                    TempChildxMin = TempMinPoint.X
                End If
                If TempMinPoint.Y > TempChildyMax Then
                    TempChildyMax = TempMinPoint.Y
                End If
                If TempMinPoint.Y < TempChildyMin Then
                    TempChildyMin = TempMinPoint.Y
                End If
            Next

            If found = False Then
                Dim tempDx1 As Double = TempChildxMax - TempChildxMin
                Dim tempDy1 As Double = TempChildyMax - TempChildyMin

                Dim tempDx2 As Double = xMax - xMin
                Dim tempDy2 As Double = yMax - yMin

                ' Both diagonals run from min to max corner, so both vectors have non-negative
                ' components. A zero-length diagonal gives 0/0, which is NaN in Double, and NaN
                ' fails the range test below, so a single-point box is never treated as parallel.
                Dim tempLength1 As Double = (tempDx1 ^ 2 + tempDy1 ^ 2) ^ ((1) / 2)
                Dim tempLength2 As Double = (tempDx2 ^ 2 + tempDy2 ^ 2) ^ ((1) / 2)

                tempDx1 = tempDx1 / tempLength1
                tempDy1 = tempDy1 / tempLength1
                tempDx2 = tempDx2 / tempLength2
                tempDy2 = tempDy2 / tempLength2

                ' The dot product of the two unit vectors is the cosine of the angle between them.
                ' The bounds accept about sqrt(2 × 0.0000005) = 0.001 radian, near 0.057 degrees.
                Dim tempDotProduct As Single = CSng(tempDx1 * tempDx2 + tempDy1 * tempDy2)

                If Math.Abs(tempDotProduct) >= 0.9999995 And Math.Abs(tempDotProduct) <= 1.0000005 Then
                    ' Parallel Check
                    Dim TempLowerX As Boolean = False
                    Dim TempLowerY As Boolean = False
                    Dim TempUpperX As Boolean = False
                    Dim TempUpperY As Boolean = False

                    ' The Lower flags mean the new box encloses the stored one on that axis; the
                    ' Upper flags at 239 and 243 mean the stored box encloses the new one.
                    If xMin <= TempChildxMin And xMax >= TempChildxMax Then
                        TempLowerX = True

                    End If
                    If yMin <= TempChildyMin And yMax >= TempChildyMax Then
                        TempLowerY = True

                    End If

                    If xMin >= TempChildxMin And xMax <= TempChildxMax Then
                        TempUpperX = True

                    End If
                    If yMin >= TempChildyMin And yMax <= TempChildyMax Then
                        TempUpperY = True
                    End If

                    ' Example: a stored door spanning x 0 to 0.9 and a new door spanning x 0 to
                    ' 1.8 on the same line. The total drops from 0.9 to 0, the stored box is
                    ' removed, and the caller then adds 1.8.
                    If (TempLowerX = True And TempLowerY = True) Then
                        ' need to subract double counted door width from the global door width before removing the element
                        TempTotalDoorWidth = TempTotalDoorWidth - ((TempChildxMax - TempChildxMin) ^ 2 + (TempChildyMax - TempChildyMin) ^ 2) ^ ((1) / 2)

                        doorXYCol.Remove(i)
                    End If
                    ' the stored door already covers this one
                    If (TempUpperX = True And TempUpperY = True) Then
                        ' Returning True makes the caller skip both storing and adding this door,
                        ' because its width is already inside the stored one.
                        found = True
                    End If

                End If

            End If

            ' The first match ends the search; boxes stored earlier in the collection are not
            ' checked once a match is found.
            If found = True Then
                Exit Do
            End If

            i = i - 1

        Loop

        foundXYpair = found
    End Function
#End Region

#Region "Airscoops"
    ''' <summary>
    ''' Clears the wind pressure coefficient file on every call. The building elements are then
    ''' searched for one named exactly "Airscoop housing" with colour RGB(255,0,0), which is the
    ''' integer 255. If one exists, every zone surface whose element is named "Airscoop \aperture"
    ''' is set to type 1 and reversed 0. The backslash is a literal character, because Visual Basic
    ''' strings have no escape sequences.
    ''' </summary>
    Private Sub CheckAirscoops(ByRef tbdBuilding As TBD.Building)
        ' Check whether there are any airscoops in the building
        '
        ' Airscoops are defined to be:
        '
        ' element: "Airscoop housing", colour: RGB(255,0,0)
        '     surface element: "Airscoop \aperture"

        ' Clear wind pressure file access
        tbdBuilding.GetGeneralDetails.windPressureCoeffFile = ""

        Dim airscoopsFound As Boolean = False

        ' Check whether there are any airscoops in the building
        Dim elementCounter As Long = 0&
        Dim tempElement As TBD.buildingElement

        ' Stops at the first matching element; the getter is called twice per step, once for the
        ' test and once for the assignment.
        Do While (tbdBuilding.GetBuildingElement(elementCounter)) IsNot Nothing _
            And Not (airscoopsFound)

            tempElement = tbdBuilding.GetBuildingElement(elementCounter)

            If tempElement.name = "Airscoop housing" And tempElement.colour = RGB(255, 0, 0) Then
                airscoopsFound = True
            End If

            elementCounter = elementCounter + 1&
            tempElement = Nothing

        Loop

        If airscoopsFound Then
            Dim tempZone As TBD.zone
            Dim zoneCounter As Long = 0&, tempSurfaceCounter As Long
            Dim tempSurface As TBD.zoneSurface

            Do While (tbdBuilding.GetZone(zoneCounter)) IsNot Nothing

                tempZone = tbdBuilding.GetZone(zoneCounter)
                tempSurfaceCounter = 0&

                Do While (tempZone.GetSurface(tempSurfaceCounter)) IsNot Nothing

                    tempSurface = tempZone.GetSurface(tempSurfaceCounter)

                    If tempSurface.buildingElement.name = "Airscoop \aperture" Then

                        ' Type 1 is the same surface type code that GetTotalDoorWidth requires for
                        ' door surfaces.
                        tempSurface.type = CType(1, TBD.SurfaceType)
                        tempSurface.reversed = 0

                    End If

                    tempSurfaceCounter = tempSurfaceCounter + 1&
                    tempSurface = Nothing

                Loop

                zoneCounter = zoneCounter + 1&

            Loop

        End If

    End Sub
#End Region


#Region "Start of Adjust Notional IC"
    ''' <summary>
    ''' Adjusts every internal condition for the notional model. Emitter and thermostat radiant
    ''' proportions and the heating view coefficient are zeroed for all conditions. Only conditions
    ''' whose first zone is found both in tpdxSource and in the SourceSet by GUID then get notional
    ''' infiltration on profile 7 and setpoints chosen by the zone's TPD system type. IZAM target
    ''' assignments are cleared once all conditions are done.
    ''' </summary>
    Private Sub AdjustICNotional(tbdBuilding As TBD.Building, mySourceSet As SourceSet)

        Dim tbdInternalGain As TBD.InternalGain
        Dim tbdThermostat As TBD.Thermostat
        Dim heatingEmitter As TBD.Emitter
        Dim coolingEmitter As TBD.Emitter
        Dim heightZoneTracking As New Collection

        Dim notionTBDZone As TBD.zone = Nothing
        Dim notionTPDZone As TPDx.Zone
        Dim SourceSetZone As UKBRData.Zone
        Dim i As Integer = 0
        Do While tbdBuilding.GetIC(i) IsNot Nothing
            Dim tbdIC As TBD.InternalCondition
            tbdIC = tbdBuilding.GetIC(i)

            notionTBDZone = tbdBuilding.GetZone(0)
            tbdInternalGain = tbdIC.GetInternalGain
            tbdThermostat = tbdIC.GetThermostat
            heatingEmitter = tbdIC.GetHeatingEmitter
            coolingEmitter = tbdIC.GetCoolingEmitter

            ' These resets come before the roof-lit override below, so only conditions that meet
            ' that test end with non-zero heating radiant values.
            heatingEmitter.radiantProportion = 0.0

            coolingEmitter.radiantProportion = 0.0

            heatingEmitter.viewCoefficient = 0.0

            tbdThermostat.radiantProportion = 0.0

            If tbdIC.GetZone(0) IsNot Nothing Then
                notionTBDZone = tbdIC.GetZone(0)

                notionTPDZone = tpdxSource.ZoneByGUID(notionTBDZone.GUID)
                SourceSetZone = mySourceSet.ZoneByGUID(notionTBDZone.GUID)

                If notionTPDZone IsNot Nothing And SourceSetZone IsNot Nothing Then

                    ' *new 5.2*

                    tbdInternalGain.GetProfile(7).value = Project.AverageInfiltrationRate(mySourceSet.CIBSEBuildingSize, Project.AirPermNotionalLookupv5_2a(SourceSetZone)) ' TM 13_1997 Table 12 natural ventilation air infiltration
                    ' The factor and schedule are reset so that earlier settings on profile 7 do
                    ' not carry over alongside the new value.
                    tbdInternalGain.GetProfile(7).factor = 1.0
                    tbdInternalGain.GetProfile(7).schedule = Nothing

                    ' -1 stands for a zone with no TPD system and is the Case -1 branch below.
                    Dim SystemTypeCode As TpdxEnums.SystemType = -1
                    If Not notionTPDZone.System Is Nothing Then
                        SystemTypeCode = notionTPDZone.System.Type

                        'check if Ventilation Fn applies
                        If SystemTypeCode = 8 Or SystemTypeCode = 9 Or SystemTypeCode = 10 Or SystemTypeCode = 12 Or SystemTypeCode = 17 Then

                            Dim tempActivity As HelperClasses.ActivityData = Nothing
                            tempActivity = Project.ActivityLookupv5_2(SourceSetZone.ActivityID)

                            '*** RADIANT PROPORTION AND VIEW COEFFICIENT ADJUSTED TO HAVE ROOF HEATING ****
                            If Not tempActivity Is Nothing Then
                                ' Only for system types 8, 9, 10, 12 and 17 with a roof-lit
                                ' activity. In every other case the values stay at the zero set
                                ' above.
                                If tempActivity.TopLitSideLit = LitType.Roof_Lit Then
                                    heatingEmitter.radiantProportion = 0.65
                                    heatingEmitter.viewCoefficient = 0.519
                                End If
                            End If

                        End If
                    End If

                    ' Each case writes only the thermostat and gain profiles it names; system
                    ' types not listed here keep their existing setpoints. Types 16, 12 and 9 also
                    ' call SetVentilationFunction, and only type 12 passes True as its first flag.
                    Select Case SystemTypeCode

                        Case -1

                            tbdInternalGain.GetProfile(10).type = CType(1, TBD.ProfileTypes)
                            tbdInternalGain.GetProfile(10).value = 0.0
                            tbdInternalGain.GetProfile(10).schedule = Nothing

                            tbdInternalGain.GetProfile(11).type = CType(1, TBD.ProfileTypes)
                            tbdInternalGain.GetProfile(11).value = 0.0
                            tbdInternalGain.GetProfile(11).schedule = Nothing

                            'Heating setpoint
                            tbdThermostat.GetProfile(1).type = CType(1, TBD.ProfileTypes)
                            tbdThermostat.GetProfile(1).value = 150
                            tbdThermostat.GetProfile(1).factor = 1.0
                            tbdThermostat.GetProfile(1).schedule = Nothing

                            'Cooling setpoint - danger of using too low a value for cooling
                            tbdThermostat.GetProfile(2).type = CType(1, TBD.ProfileTypes)
                            tbdThermostat.GetProfile(2).value = -50
                            tbdThermostat.GetProfile(2).factor = 1.0
                            tbdThermostat.GetProfile(2).schedule = Nothing

                        Case 16

                            'Heating Setpoint
                            tbdThermostat.GetProfile(1).type = CType(1, TBD.ProfileTypes)
                            tbdThermostat.GetProfile(1).value = 150
                            tbdThermostat.GetProfile(1).factor = 1.0
                            tbdThermostat.GetProfile(1).schedule = Nothing

                            'Cooling Setpoint - danger of using too low a value for cooling
                            tbdThermostat.GetProfile(2).type = CType(1, TBD.ProfileTypes)
                            tbdThermostat.GetProfile(2).value = -50
                            tbdThermostat.GetProfile(2).factor = 1.0
                            tbdThermostat.GetProfile(2).schedule = Nothing

                            SetVentilationFunction(tbdIC, False, False)

                        Case 12

                            SetVentilationFunction(tbdIC, True, False)

                            'Heating Setpoint
                            tbdThermostat.GetProfile(1).type = CType(1, TBD.ProfileTypes)
                            tbdThermostat.GetProfile(1).value = 150
                            tbdThermostat.GetProfile(1).factor = 1.0
                            tbdThermostat.GetProfile(1).schedule = Nothing

                        Case 9

                            'Heating Setpoint
                            tbdThermostat.GetProfile(1).type = CType(1, TBD.ProfileTypes)
                            tbdThermostat.GetProfile(1).value = 150
                            tbdThermostat.GetProfile(1).factor = 1.0
                            tbdThermostat.GetProfile(1).schedule = Nothing

                            SetVentilationFunction(tbdIC, False, False)

                        Case 8, 10, 17

                            'Heating Setpoint
                            tbdThermostat.GetProfile(1).type = CType(1, TBD.ProfileTypes)
                            tbdThermostat.GetProfile(1).value = 150
                            tbdThermostat.GetProfile(1).factor = 1.0
                            tbdThermostat.GetProfile(1).schedule = Nothing

                        Case 11

                            ' A type 3 profile holds hourly values indexed 1 to 8760. Each hour
                            ' not already at 150 becomes 27, so hourly values of 150, 21, 150
                            ' become 150, 27, 150. Any other profile type is turned into a single
                            ' type 1 value of 27.
                            If tbdThermostat.GetProfile(1).type = CType(3, TBD.ProfileTypes) Then
                                For hc As Integer = 1 To 8760 Step 1
                                    If tbdThermostat.GetProfile(1).yearlyValues(hc) <> 150 Then tbdThermostat.GetProfile(1).yearlyValues(hc) = 27 'overridden
                                Next
                            Else
                                'Heating Setpoint
                                tbdThermostat.GetProfile(1).type = CType(1, TBD.ProfileTypes)
                                tbdThermostat.GetProfile(1).value = 27

                            End If

                            ' Applied after both branches, so the factor and schedule are reset
                            ' whether the profile was hourly or single-valued.
                            tbdThermostat.GetProfile(1).factor = 1.0
                            tbdThermostat.GetProfile(1).schedule = Nothing

                    End Select

                End If
            End If

            i = i + 1
        Loop
        ' Runs once after every condition has been adjusted, not once per condition.
        UnassignIZAMs(tbdBuilding)
    End Sub

#End Region

    ''' <summary>
    ''' The reference-model counterpart of AdjustICNotional. Infiltration uses a fixed 10.0 in place
    ''' of the notional air permeability lookup, there is no roof-lit heating override and no
    ''' ventilation function call. Zones with no system or with type 16 get gain profile 8 zeroed
    ''' and setpoints of 150 and -50; every other type gets the heating setpoint rule of 27.
    ''' </summary>
    Private Sub AdjustICReference(tbdBuilding As TBD.Building, mySourceSet As SourceSet)

        Dim tbdInternalGain As TBD.InternalGain
        Dim tbdThermostat As TBD.Thermostat
        Dim heatingEmitter As TBD.Emitter
        Dim coolingEmitter As TBD.Emitter
        Dim heightZoneTracking As New Collection

        Dim notionTBDZone As TBD.zone = Nothing
        Dim notionTPDZone As TPDx.Zone
        Dim SourceSetZone As UKBRData.Zone

        Dim i As Integer = 0
        Do While tbdBuilding.GetIC(i) IsNot Nothing

            Dim tbdIC As TBD.InternalCondition
            tbdIC = tbdBuilding.GetIC(i)
            tbdInternalGain = tbdIC.GetInternalGain
            tbdThermostat = tbdIC.GetThermostat

            heatingEmitter = tbdIC.GetHeatingEmitter
            coolingEmitter = tbdIC.GetCoolingEmitter

            heatingEmitter.radiantProportion = 0.0
            coolingEmitter.radiantProportion = 0.0
            heatingEmitter.viewCoefficient = 0.0

            tbdThermostat.radiantProportion = 0.0

            ' Set before the zone check, so every condition gets this infiltration, even one with
            ' no zone or with no GUID match.
            tbdInternalGain.GetProfile(7).value = Project.AverageInfiltrationRate(mySourceSet.CIBSEBuildingSize, 10.0) ' TM 13_1997 Table 12 natural ventilation air infiltration
            tbdInternalGain.GetProfile(7).factor = 1.0
            tbdInternalGain.GetProfile(7).schedule = Nothing

            If tbdIC.GetZone(0) IsNot Nothing Then
                notionTBDZone = tbdIC.GetZone(0)

                notionTPDZone = tpdxSource.ZoneByGUID(notionTBDZone.GUID)
                SourceSetZone = mySourceSet.ZoneByGUID(notionTBDZone.GUID)

                If notionTPDZone IsNot Nothing And SourceSetZone IsNot Nothing Then

                    Dim SystemTypeCode As TpdxEnums.SystemType = -1
                    If notionTPDZone.System IsNot Nothing Then SystemTypeCode = notionTPDZone.System.Type
                    ' Only the no-system and type 16 cases are singled out here; every other
                    ' system type, listed or not, takes the Else branch.
                    If SystemTypeCode = -1 Or SystemTypeCode = 16 Then
                        tbdInternalGain.GetProfile(8).type = CType(1, TBD.ProfileTypes)
                        tbdInternalGain.GetProfile(8).value = 0.0
                        tbdInternalGain.GetProfile(8).factor = 1.0
                        tbdInternalGain.GetProfile(8).schedule = Nothing

                        'Heating setpoint
                        tbdThermostat.GetProfile(1).type = CType(1, TBD.ProfileTypes)
                        tbdThermostat.GetProfile(1).value = 150
                        tbdThermostat.GetProfile(1).factor = 1.0
                        tbdThermostat.GetProfile(1).schedule = Nothing

                        'Cooling setpoint - danger of using too low a value for cooling
                        tbdThermostat.GetProfile(2).type = CType(1, TBD.ProfileTypes)
                        tbdThermostat.GetProfile(2).value = -50
                        tbdThermostat.GetProfile(2).factor = 1.0
                        tbdThermostat.GetProfile(2).schedule = Nothing

                    Else

                        'Heating Setpoint
                        If tbdThermostat.GetProfile(1).type = CType(3, TBD.ProfileTypes) Then
                            ' The same hourly override as in AdjustICNotional: hours already at
                            ' 150 are kept and all others become 27.
                            For hc As Integer = 1 To 8760 Step 1
                                If tbdThermostat.GetProfile(1).yearlyValues(hc) <> 150 Then tbdThermostat.GetProfile(1).yearlyValues(hc) = 27 'overridden
                            Next
                        Else
                            'Heating Setpoint
                            tbdThermostat.GetProfile(1).type = CType(1, TBD.ProfileTypes)
                            tbdThermostat.GetProfile(1).value = 27

                        End If
                        tbdThermostat.GetProfile(1).factor = 1.0
                        tbdThermostat.GetProfile(1).schedule = Nothing
                    End If

                End If
            End If

            i = i + 1
        Loop
        UnassignIZAMs(tbdBuilding)
    End Sub

    ''' <summary>
    ''' For each IZAM, calls AssignIZAM with False on every target zone. A return of 0 moves on to
    ''' the next index. Any other return keeps targetID in place, so the same index is read again;
    ''' this expects the zone to have left the target list, with the next target moving into that
    ''' index.
    ''' </summary>
    Private Sub UnassignIZAMs(ByVal tbdBuilding As TBD.Building)
        Dim z As Integer
        Dim tbdIZAM As IZAM
        z = 0
        Do While Not tbdBuilding.GetIZAM(z) Is Nothing
            tbdIZAM = tbdBuilding.GetIZAM(z)
            Dim targetID As Integer = 0
            Do While Not tbdIZAM.GetTargetZone(targetID) Is Nothing
                If (tbdIZAM.GetTargetZone(targetID)).AssignIZAM(tbdIZAM, False) = 0 Then
                    targetID += 1
                End If
            Loop
            z = z + 1
        Loop
    End Sub

    ''' <summary>
    ''' Copies the source TBD to a "__reexported" path, overwriting any earlier copy, then exports
    ''' the 3D model into the copy. A live document passed in is used as is; otherwise the source
    ''' T3D file is opened here. Returns False without copying or exporting when the source TBD
    ''' cannot be opened, and False when the T3D cannot be opened; otherwise it returns the Export
    ''' result.
    ''' </summary>
    Public Function ExportWithoutExternalZones(ByVal mySourceSet As SourceSet, Optional ByVal handle As Integer = 0, Optional ByVal liveT3DDoc As TAS3D.T3DDocument = Nothing) As Boolean


        Dim t3d As TAS3D.T3DDocument
        Dim notionFilePath As String

        ' Replace is case-insensitive and replaces every occurrence: Model.TBD becomes
        ' Model__reexported.tbd.
        notionFilePath = Replace(mySourceSet.SourceTBD.FilePath, ".tbd", "__reexported.tbd", 1, -1, CompareMethod.Text)

        If Not EDSL.Controls.FileAccess.TryOpenFile(mySourceSet.SourceTBD.FilePath) Then
            Return False
        Else
            File.Copy(mySourceSet.SourceTBD.FilePath, notionFilePath, True)
        End If

        'run an export function on it
        Dim returnValue As Boolean
        If liveT3DDoc IsNot Nothing Then
            returnValue = liveT3DDoc.Export(1, 365, mySourceSet.ShadowStepSize, -1, -1, 0, notionFilePath, handle)
        Else
            If Not EDSL.Controls.FileAccess.TryOpenFile(mySourceSet.SourceT3D.FilePath) Then
                Return False
            End If
            t3d = Nothing
            Retry.RetryAction(Sub() t3d = New TAS3D.T3DDocument, 5, 100)
            t3d.Open(mySourceSet.SourceT3D.FilePath)
            returnValue = t3d.Export(1, 365, mySourceSet.ShadowStepSize, -1, -1, 0, notionFilePath, handle)
            ' Only the document opened here is released; a live document passed in by the caller
            ' is left to the caller.
            EDSL.Controls.FileAccess.ClearCOMObject(t3d)
            t3d = Nothing
        End If

        ' Set even when Export returned False, so the notional path points at the copy whatever
        ' the export result.
        mySourceSet.NotionalTBD.FilePath = notionFilePath

        Return returnValue

    End Function

    ''' <summary>
    ''' Sets each zone's output flag from the SourceSet: 0 for a zone marked external, -1 (Visual
    ''' Basic True as an integer) for any other matched zone. Zones without a GUID match in the
    ''' SourceSet keep their current flag.
    ''' </summary>
    Public Sub UncheckOutputForExternalZones(ByVal tbdBuilding As TBD.Building, mySourceSet As SourceSet)
        Dim i As Integer = 0
        Dim tempTBDZone As TBD.zone

        Do While Not tbdBuilding.GetZone(i) Is Nothing
            tempTBDZone = tbdBuilding.GetZone(i)

            Dim tempZone As Zone = mySourceSet.ZoneByGUID(tempTBDZone.GUID)
            If Not tempZone Is Nothing Then
                If tempZone.IsExternal = True Then
                    tempTBDZone.output = 0
                Else
                    tempTBDZone.output = -1
                End If
            End If

            i = i + 1
        Loop
    End Sub

End Class

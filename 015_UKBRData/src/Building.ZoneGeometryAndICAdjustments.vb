' Adjusts a TBD building model for the notional and reference runs, and measures zone geometry
' from it. Two geometry helpers walk each zone's surfaces, room surfaces and perimeter points
' through index-based Get calls that stop at the first Nothing. GetTotalDoorWidth sums the plan
' widths of door surfaces and relies on foundXYpair to drop duplicate or overlapped door segments,
' which are kept in a Collection the two share. AdjustICNotional and AdjustICReference rewrite
' each internal condition's infiltration, emitter and thermostat profiles according to the HVAC
' system of its first zone, and both finish by calling UnassignIZAMs. ExportWithoutExternalZones
' copies the source TBD file, exports the 3D model into the copy and points the source set's
' notional TBD at it, while UncheckOutputForExternalZones turns zone output off for zones the
' source set marks external.
Imports System.Drawing
Imports EDSL.Controls
Imports TPDx.tpdxExtensions

Partial Public Class Building
    Implements TPDx.IXmlSerialise

    ''' <summary>
    ''' Returns the highest perimeter-point z of the zone in X and the lowest in Y, scanning every
    ''' room surface of every surface whose type is not the value 0. Point holds integers, so both
    ''' Single extremes are rounded to whole numbers on assignment; for example z values 2.4 and 0.6
    ''' give X = 2 and Y = 1. With no points at all, X comes back as -100000000 and Y as 100000000,
    ''' so that case shows as X &lt; Y.
    ''' </summary>
    Private Function GetMinMaxZoneAltitude(ByVal tbdZone As TBD.zone) As Point
        Dim Result As New Point
        ' These starting values are always overwritten before the return; only the MaxZ and MinZ
        ' sentinels decide the result.
        Result.X = -99999
        Result.Y = 99999
        Dim j, k, l As Long
        Dim MaxZ As Single = -100000000
        Dim MinZ As Single = 100000000
        Dim tbdZoneSurface As TBD.zoneSurface
        Dim tbdRoomSurface As TBD.RoomSurface
        Dim tbdTasPoint As TBD.TasPoint

        j = 0
        tbdZoneSurface = tbdZone.GetSurface(j)
        While tbdZoneSurface IsNot Nothing
            If tbdZoneSurface.type <> CType(0, TBD.SurfaceType) Then
                k = 0
                tbdRoomSurface = tbdZoneSurface.GetRoomSurface(k)
                While tbdRoomSurface IsNot Nothing
                    l = 0
                    ' A room surface without a perimeter or face is skipped rather than read, so
                    ' it adds nothing to the extremes.
                    If tbdRoomSurface.GetPerimeter IsNot Nothing AndAlso tbdRoomSurface.GetPerimeter.GetFace IsNot Nothing Then
                        tbdTasPoint = DirectCast(tbdRoomSurface.GetPerimeter.GetFace.GetPoint(l), TBD.TasPoint)
                        ' GetPoint is called with a rising index until it returns Nothing, which
                        ' marks the end of the face's points.
                        While tbdTasPoint IsNot Nothing
                            If tbdTasPoint.z > MaxZ Then MaxZ = tbdTasPoint.z
                            If tbdTasPoint.z < MinZ Then MinZ = tbdTasPoint.z
                            l = l + 1
                            tbdTasPoint = DirectCast(tbdRoomSurface.GetPerimeter.GetFace.GetPoint(l), TBD.TasPoint)
                        End While
                    End If
                    k = k + 1
                    tbdRoomSurface = tbdZoneSurface.GetRoomSurface(k)
                End While
            End If
            j = j + 1
            tbdZoneSurface = tbdZone.GetSurface(j)
        End While
        Result.X = MaxZ
        Result.Y = MinZ
        Return Result
    End Function
    ''' <summary>
    ''' Sums the plan widths of external surfaces built from either given door element, matched by
    ''' object identity with Is. Each room surface contributes the diagonal of its points' x-y
    ''' bounding box; a door running from (0,0) to (3,4) in plan gives sqrt(9 + 16) = 5. doorXYCol
    ''' keeps one two-point entry per counted door, so foundXYpair can skip repeats and swap shorter
    ''' overlapped entries for longer ones, adjusting the running total through its ByRef argument.
    ''' </summary>
    Private Function GetTotalDoorWidth(ByVal tbdZone As TBD.zone, ByVal notionPedestrianDoor As TBD.buildingElement, ByVal notionVehicleAccessDoor As TBD.buildingElement) As Single
        Dim result As Single = 0
        Dim TempTotalDoorWidth As Single = 0
        Dim x1 As Single
        Dim y1 As Single
        Dim x2 As Single
        Dim y2 As Single
        Dim i, j As Long
        Dim tbdZoneSurface As TBD.zoneSurface
        Dim tbdRoomSurface As TBD.RoomSurface
        Dim tbdBuildingElement As TBD.buildingElement
        Dim tbdTasPoint As TBD.TasPoint
        Dim doorXYCol As New Collection
        Dim tbdPoint As PointF
        i = 0
        tbdZoneSurface = tbdZone.GetSurface(i)
        While tbdZoneSurface IsNot Nothing
            tbdBuildingElement = tbdZoneSurface.buildingElement
            ' And and Or here do not short-circuit, so both identity tests run for every surface
            ' whatever its type.
            If tbdZoneSurface.type = TBD.SurfaceType.sTypeExternal And (tbdBuildingElement Is notionPedestrianDoor Or tbdBuildingElement Is notionVehicleAccessDoor) Then
                j = 0
                tbdRoomSurface = tbdZoneSurface.GetRoomSurface(j)
                While tbdRoomSurface IsNot Nothing
                    ' Bounds restart for each room surface so each door gets its own box; the
                    ' reversed sentinels make the first point set all four values.
                    x1 = 100000000.0!
                    y1 = 100000000.0!
                    x2 = -100000000.0!
                    y2 = -100000000.0!
                    Dim l As Long = 0
                    If tbdRoomSurface.GetPerimeter IsNot Nothing Then
                        If tbdRoomSurface.GetPerimeter.GetFace IsNot Nothing Then
                            tbdTasPoint = DirectCast(tbdRoomSurface.GetPerimeter.GetFace.GetPoint(l), TBD.TasPoint)
                            While tbdTasPoint IsNot Nothing
                                If tbdTasPoint.x > x2 Then x2 = tbdTasPoint.x
                                If tbdTasPoint.x < x1 Then x1 = tbdTasPoint.x
                                If tbdTasPoint.y > y2 Then y2 = tbdTasPoint.y
                                If tbdTasPoint.y < y1 Then y1 = tbdTasPoint.y
                                l = l + 1
                                tbdTasPoint = DirectCast(tbdRoomSurface.GetPerimeter.GetFace.GetPoint(l), TBD.TasPoint)
                            End While
                        End If
                    End If
                    ' l counts the points read, so a room surface with no readable face is never
                    ' added. When foundXYpair returns False it may already have removed shorter
                    ' parallel entries inside this box and taken their lengths off
                    ' TempTotalDoorWidth, so the new full length is added here.
                    If l > 0 AndAlso foundXYpair(x1, y1, x2, y2, doorXYCol, TempTotalDoorWidth) = False Then
                        Dim YorNCol As Collection
                        Dim TempLength As Single
                        YorNCol = New Collection
                        tbdPoint = New PointF
                        tbdPoint.X = x1
                        tbdPoint.Y = y1
                        ' Each entry stores the min corner first and the max corner second;
                        ' foundXYpair rebuilds a box from these two points.
                        YorNCol.Add(tbdPoint)
                        tbdPoint = New PointF
                        tbdPoint.X = x2
                        tbdPoint.Y = y2
                        YorNCol.Add(tbdPoint)
                        doorXYCol.Add(YorNCol)
                        TempLength = (System.Math.Pow((System.Math.Pow((x2 - x1), 2) + System.Math.Pow((y2 - y1), 2)), 0.5))
                        TempTotalDoorWidth = TempTotalDoorWidth + TempLength
                    End If
                    j = j + 1
                    tbdRoomSurface = tbdZoneSurface.GetRoomSurface(j)
                End While
            End If
            i = i + 1
            tbdZoneSurface = tbdZone.GetSurface(i)
        End While
        result = TempTotalDoorWidth
        doorXYCol = Nothing
        Return result
    End Function
    ''' <summary>
    ''' Decides whether the segment from (xMin,yMin) to (xMax,yMax) is already covered by an entry
    ''' in doorXYCol. It returns True when one entry has both endpoints within 0.01 on each axis, or
    ''' when a parallel entry's box encloses the new box. When the new box instead encloses a
    ''' parallel entry, that entry is removed, its length is subtracted from TempTotalDoorWidth and
    ''' the scan goes on. Example: stored (0,0)-(2,0) and new (0,0)-(5,0) give dot 1, the new box
    ''' encloses the stored one, so 2 is subtracted, the entry removed, and False returned for the
    ''' caller to add 5.
    ''' </summary>
    Private Function foundXYpair(ByVal xMin As Single, ByVal yMin As Single, ByVal xMax As Single, ByVal yMax As Single, ByRef doorXYCol As Collection, ByRef TempTotalDoorWidth As Single) As Boolean
        Dim result As Boolean = False
        Dim tempPoint As PointF
        Dim i As Integer = 0
        Dim tempXYAxisCol As Collection
        i = doorXYCol.Count
        ' Walking from the last entry down means Remove(i) only shifts entries above i, which were
        ' already checked, so indices 1 to i-1 stay valid for the remaining passes.
        While i >= 1
            tempXYAxisCol = doorXYCol(i)
            Dim breakA, breakB, breakC, breakD As Boolean
            Dim x1 As Single
            Dim y1 As Single
            ' Each stored entry's box is rebuilt from its points with the same reversed sentinels
            ' the caller uses.
            x1 = 100000000.0!
            y1 = 100000000.0!
            Dim x2 As Single
            Dim y2 As Single
            x2 = -100000000.0!
            y2 = -100000000.0!
            Dim xFound As Boolean = False
            Dim yFound As Boolean = False
            For Each tempPoint In tempXYAxisCol
                ' Matches for the min point and the max point are tracked separately and must both
                ' be seen in the same entry; matching one endpoint alone falls through to the
                ' parallel test.
                If (System.Math.Abs(tempPoint.X - xMin) <= 0.01 And System.Math.Abs(tempPoint.Y - yMin) <= 0.01) Then
                    xFound = True
                End If
                If (System.Math.Abs(tempPoint.X - xMax) <= 0.01 And System.Math.Abs(tempPoint.Y - yMax) <= 0.01) Then
                    yFound = True
                End If
                If xFound = True And yFound = True Then
                    result = True
                    ' The jump leaves the point loop with result True, which skips the parallel
                    ' test and ends the outer loop at the Exit While.
                    GoTo doneEarly
                End If
                If tempPoint.X > x2 Then x2 = tempPoint.X
                If tempPoint.X < x1 Then x1 = tempPoint.X
                If tempPoint.Y > y2 Then y2 = tempPoint.Y
                If tempPoint.Y < y1 Then y1 = tempPoint.Y
            Next
doneEarly:
            If result = False Then

                ' Both boxes' diagonals are turned into unit vectors and compared by dot product;
                ' an absolute dot within 0.0000005 of 1 counts as parallel, in either direction. A
                ' zero-length diagonal divides by zero, gives NaN, and so never passes the test.
                Dim p0x, p0y, p1x, p1y, p0Length, p1Length As Double
                Dim dot As Single
                p0x = x2 - x1
                p0y = y2 - y1
                p0Length = System.Math.Pow(System.Math.Pow(p0x, 2) + System.Math.Pow(p0y, 2), 0.5)
                p0x /= p0Length
                p0y /= p0Length
                p1x = xMax - xMin
                p1y = yMax - yMin
                p1Length = System.Math.Pow(System.Math.Pow(p1x, 2) + System.Math.Pow(p1y, 2), 0.5)
                p1x /= p1Length
                p1y /= p1Length
                dot = p0x * p1x + p0y * p1y
                If Math.Abs(dot) >= 0.9999995 And Math.Abs(dot) <= 1.0000005 Then
                    breakA = False
                    breakB = False
                    breakC = False
                    breakD = False
                    ' breakA and breakB mean the new box contains the stored box on x and on y;
                    ' breakC and breakD mean the stored box contains the new one.
                    If xMin <= x1 AndAlso x2 <= xMax Then breakA = True
                    If yMin <= y1 AndAlso y2 <= yMax Then breakB = True
                    If xMin >= x1 AndAlso x2 >= xMax Then breakC = True
                    If yMin >= y1 AndAlso y2 >= yMax Then breakD = True
                    If breakA = True And breakB = True Then

                        ' The stored entry's diagonal matches the length GetTotalDoorWidth added
                        ' for the same two corners, so the total stays the sum of the entries left
                        ' in the collection.
                        TempTotalDoorWidth = TempTotalDoorWidth - System.Math.Pow((System.Math.Pow((x2 - x1), 2) + System.Math.Pow((y2 - y1), 2)), 0.5)
                        doorXYCol.Remove(i)
                    End If
                    If breakC = True And breakD = True Then
                        result = True
                    End If
                End If
            End If
            ' Any True result stops the scan; after a removal the loop continues downward with the
            ' next older entry.
            If result = True Then Exit While
            i = i - 1
        End While
        Return result
    End Function
    ''' <summary>
    ''' Clears the building's wind pressure coefficient file name on every call. Then, only if some
    ''' building element is named "Airscoop housing" with colour RGB(255, 0, 0), every zone surface
    ''' whose element is named "Airscoop \aperture" is made external with reversed set to 0. VB
    ''' string literals have no escape sequences, so the backslash is part of the name being
    ''' matched. The element search stops at the first match.
    ''' </summary>
    Private Sub CheckAirscoops(ByRef tbdBuilding As TBD.Building)
        tbdBuilding.GetGeneralDetails.windPressureCoeffFile = ""
        Dim TempFound As Boolean = False
        Dim i, j As Long
        Dim tbdBuildingElement As TBD.buildingElement
        Dim tbdZone As TBD.zone
        Dim tbdZoneSurface As TBD.zoneSurface
        i = 0
        While tbdBuilding.GetBuildingElement(i) IsNot Nothing And TempFound = False
            tbdBuildingElement = tbdBuilding.GetBuildingElement(i)
            If tbdBuildingElement.name = "Airscoop housing" And tbdBuildingElement.colour = RGB(255, 0, 0) Then TempFound = True
            i = i + 1
            tbdBuildingElement = Nothing
        End While
        If TempFound Then
            i = 0
            While tbdBuilding.GetZone(i) IsNot Nothing
                tbdZone = tbdBuilding.GetZone(i)
                j = 0
                While tbdZone.GetSurface(j) IsNot Nothing
                    tbdZoneSurface = tbdZone.GetSurface(j)
                    ' This reads buildingElement.name directly, so each zone surface is expected
                    ' to have a building element assigned.
                    If tbdZoneSurface.buildingElement.name = "Airscoop \aperture" Then
                        tbdZoneSurface.type = TBD.SurfaceType.sTypeExternal
                        tbdZoneSurface.reversed = 0
                    End If
                    j = j + 1
                    tbdZoneSurface = Nothing
                End While
                i = i + 1
            End While
        End If
    End Sub
    ''' <summary>
    ''' For every internal condition of the notional building, zeroes both emitters' radiant
    ''' proportions and sets infiltration to AverageInfiltrationRate for the source set's CIBSE
    ''' building size with second argument 5, factor 1 and no schedule. The remaining changes depend
    ''' on the TPDx system of the condition's first zone, found by GUID, and are applied only when
    ''' that zone exists in both TPDxSource and mySourceSet. UnassignIZAMs runs once after all
    ''' conditions are processed.
    ''' </summary>
    Private Sub AdjustICNotional(ByVal tbdBuilding As TBD.Building, ByVal mySourceSet As SourceSet)
        Dim i As Integer
        Dim TempNewType As Collection
        TempNewType = New Collection
        Dim tbdZone As TBD.zone
        Dim tbdInternalCondition As TBD.InternalCondition
        Dim tbdInternalGain As TBD.InternalGain
        Dim tbdThermostat As TBD.Thermostat
        Dim tbdHeatingEmitter As TBD.Emitter
        Dim tbdCoolingEmitter As TBD.Emitter

        i = 0
        While tbdBuilding.GetIC(i) IsNot Nothing
            tbdInternalCondition = tbdBuilding.GetIC(i)
            ' This value is replaced below when the condition has a zone, and is not used
            ' otherwise.
            tbdZone = tbdBuilding.GetZone(0)
            tbdInternalGain = tbdInternalCondition.GetInternalGain
            tbdThermostat = tbdInternalCondition.GetThermostat
            tbdHeatingEmitter = tbdInternalCondition.GetHeatingEmitter
            tbdCoolingEmitter = tbdInternalCondition.GetCoolingEmitter
            ' Zeroing comes before the system checks, so a roof-lit no-fan zone can raise the
            ' heating emitter to 0.65 while every other zone keeps 0.
            tbdHeatingEmitter.radiantProportion = 0
            tbdCoolingEmitter.radiantProportion = 0
            tbdInternalGain.GetProfile(TBD.ProfileTypes.iInfiltration).value = Me.Project.AverageInfiltrationRate(mySourceSet.CIBSEBuildingSize, 5)
            tbdInternalGain.GetProfile(TBD.ProfileTypes.iInfiltration).factor = 1
            tbdInternalGain.GetProfile(TBD.ProfileTypes.iInfiltration).schedule = Nothing
            Dim v4Zone As TPDx.Zone
            Dim tbdSrcZone As Zone
            If tbdInternalCondition.GetZone(0) IsNot Nothing Then
                tbdZone = tbdInternalCondition.GetZone(0)
                v4Zone = TPDxSource.ZoneByGUID(tbdZone.GUID)
                tbdSrcZone = mySourceSet.ZoneByGUID(tbdZone.GUID)
                If v4Zone IsNot Nothing And tbdSrcZone IsNot Nothing Then
                    ' -1 marks a zone with no system and selects the first Case below.
                    Dim v4SystemType As TPDx.tpdxEnums.SystemType = -1
                    If v4Zone.System IsNot Nothing Then
                        v4SystemType = v4Zone.System.Type
                        ' RegsObject is cast to BRUKL_System; a no-fan HVAC type together with a
                        ' roof-lit activity for the source zone's ActivityID gives the heating
                        ' emitter a radiant proportion of 0.65.
                        Select Case CType(v4Zone.System.RegsObject, TPDx.BRUKL_System).HVACType.Type
                            Case TPDx.hvacType.NoFan_Gravity, TPDx.hvacType.NoFan_RoofMonitor, TPDx.hvacType.NoFan_Other
                                Dim tempActivity As HelperClasses.ActivityData = Nothing
                                tempActivity = Me.Project.ActivityLookupv4_1d(tbdSrcZone.ActivityID)
                                If tempActivity IsNot Nothing Then
                                    If tempActivity.TopLitSideLit = LitType.Roof_Lit Then
                                        tbdHeatingEmitter.radiantProportion = 0.65
                                    End If
                                End If
                        End Select
                    End If
                    Select Case v4SystemType
                        ' With no system, the lighting and plug-load profiles become zero with no
                        ' schedule, and the thermostat gets the same 150 upper and -50 lower
                        ' setpoint pair that the Ventilation case uses.
                        Case -1
                            tbdInternalGain.GetProfile(TBD.ProfileTypes.iLighting).type = CType(1, TBD.ProfileTypes)
                            tbdInternalGain.GetProfile(TBD.ProfileTypes.iLighting).value = 0
                            tbdInternalGain.GetProfile(TBD.ProfileTypes.iLighting).schedule = Nothing
                            tbdInternalGain.GetProfile(TBD.ProfileTypes.iPlugLoad).type = CType(1, TBD.ProfileTypes)
                            tbdInternalGain.GetProfile(TBD.ProfileTypes.iPlugLoad).value = 0
                            tbdInternalGain.GetProfile(TBD.ProfileTypes.iPlugLoad).schedule = Nothing
                            tbdThermostat.GetProfile(TBD.ProfileTypes.iSetPointMax).type = CType(1, TBD.ProfileTypes)
                            tbdThermostat.GetProfile(TBD.ProfileTypes.iSetPointMax).value = 150
                            tbdThermostat.GetProfile(TBD.ProfileTypes.iSetPointMax).factor = 1
                            tbdThermostat.GetProfile(TBD.ProfileTypes.iSetPointMax).schedule = Nothing
                            tbdThermostat.GetProfile(TBD.ProfileTypes.iSetPointMin).type = CType(1, TBD.ProfileTypes)
                            tbdThermostat.GetProfile(TBD.ProfileTypes.iSetPointMin).value = -50
                            tbdThermostat.GetProfile(TBD.ProfileTypes.iSetPointMin).factor = 1
                            tbdThermostat.GetProfile(TBD.ProfileTypes.iSetPointMin).schedule = Nothing
                        Case TPDx.tpdxEnums.SystemType.Ventilation
                            tbdThermostat.GetProfile(TBD.ProfileTypes.iSetPointMax).type = CType(1, TBD.ProfileTypes)
                            tbdThermostat.GetProfile(TBD.ProfileTypes.iSetPointMax).value = 150
                            tbdThermostat.GetProfile(TBD.ProfileTypes.iSetPointMax).factor = 1
                            tbdThermostat.GetProfile(TBD.ProfileTypes.iSetPointMax).schedule = Nothing
                            tbdThermostat.GetProfile(TBD.ProfileTypes.iSetPointMin).type = CType(1, TBD.ProfileTypes)
                            tbdThermostat.GetProfile(TBD.ProfileTypes.iSetPointMin).value = -50
                            tbdThermostat.GetProfile(TBD.ProfileTypes.iSetPointMin).factor = 1
                            tbdThermostat.GetProfile(TBD.ProfileTypes.iSetPointMin).schedule = Nothing
                            SetVentilationFunction(tbdInternalCondition, False, False)
                        ' The heating cases set only the upper setpoint to 150 and leave the
                        ' condition's lower setpoint as it was; they differ in whether and how
                        ' SetVentilationFunction is called.
                        Case TPDx.tpdxEnums.SystemType.HeatingCooled
                            SetVentilationFunction(tbdInternalCondition, True, False)
                            tbdThermostat.GetProfile(TBD.ProfileTypes.iSetPointMax).type = CType(1, TBD.ProfileTypes)
                            tbdThermostat.GetProfile(TBD.ProfileTypes.iSetPointMax).value = 150
                            tbdThermostat.GetProfile(TBD.ProfileTypes.iSetPointMax).factor = 1
                            tbdThermostat.GetProfile(TBD.ProfileTypes.iSetPointMax).schedule = Nothing
                        Case TPDx.tpdxEnums.SystemType.Heating
                            tbdThermostat.GetProfile(TBD.ProfileTypes.iSetPointMax).type = CType(1, TBD.ProfileTypes)
                            tbdThermostat.GetProfile(TBD.ProfileTypes.iSetPointMax).value = 150
                            tbdThermostat.GetProfile(TBD.ProfileTypes.iSetPointMax).factor = 1
                            tbdThermostat.GetProfile(TBD.ProfileTypes.iSetPointMax).schedule = Nothing
                            SetVentilationFunction(tbdInternalCondition, False, False)
                        ' These three system types change only the upper setpoint and do not call
                        ' SetVentilationFunction.
                        Case TPDx.tpdxEnums.SystemType.sysMechVent, TPDx.tpdxEnums.SystemType.sysMechVentRecirc, TPDx.tpdxEnums.SystemType.sysFancoilHeatingOnly
                            tbdThermostat.GetProfile(TBD.ProfileTypes.iSetPointMax).type = CType(1, TBD.ProfileTypes)
                            tbdThermostat.GetProfile(TBD.ProfileTypes.iSetPointMax).value = 150
                            tbdThermostat.GetProfile(TBD.ProfileTypes.iSetPointMax).factor = 1
                            tbdThermostat.GetProfile(TBD.ProfileTypes.iSetPointMax).schedule = Nothing
                        Case TPDx.tpdxEnums.SystemType.Cooling
                            ' A profile of the type cast from 3 holds yearlyValues indexed 1 to
                            ' 8760; each hour not already at 150 becomes 27, so hours at 150 keep
                            ' that value. Any other profile type is replaced by the type cast from
                            ' 1 with a single value of 27.
                            If tbdThermostat.GetProfile(TBD.ProfileTypes.iSetPointMax).type = CType(3, TBD.ProfileTypes) Then
                                Dim csvI As Integer
                                For csvI = 1 To 8760
                                    If tbdThermostat.GetProfile(TBD.ProfileTypes.iSetPointMax).yearlyValues(csvI) <> 150 Then
                                        tbdThermostat.GetProfile(TBD.ProfileTypes.iSetPointMax).yearlyValues(csvI) = 27
                                    End If
                                Next
                            Else
                                tbdThermostat.GetProfile(TBD.ProfileTypes.iSetPointMax).type = CType(1, TBD.ProfileTypes)
                                tbdThermostat.GetProfile(TBD.ProfileTypes.iSetPointMax).value = 27
                            End If
                            tbdThermostat.GetProfile(TBD.ProfileTypes.iSetPointMax).factor = 1
                            tbdThermostat.GetProfile(TBD.ProfileTypes.iSetPointMax).schedule = Nothing
                    End Select
                End If
            End If
            i = i + 1
        End While
        UnassignIZAMs(tbdBuilding)
    End Sub
    ''' <summary>
    ''' Reference counterpart of AdjustICNotional: the same emitter zeroing and infiltration
    ''' settings, but with second argument 10 to AverageInfiltrationRate, and with no roof-lit
    ''' no-fan emitter rule and no SetVentilationFunction calls. When the first zone is found in
    ''' both sources, zones with no system or a Ventilation system get a zeroed iNone gain profile
    ''' and the 150/-50 setpoints, and any other system type gets the 27 upper setpoint.
    ''' </summary>
    Private Sub AdjustICReference(ByVal tbdBuilding As TBD.Building, ByVal mySourceSet As SourceSet)
        Dim i As Integer
        Dim TempNewType As Collection
        TempNewType = New Collection
        Dim tbdZone As TBD.zone
        Dim tbdInternalCondition As TBD.InternalCondition
        Dim tbdInternalGain As TBD.InternalGain
        Dim tbdThermostat As TBD.Thermostat
        Dim tbdHeatingEmitter As TBD.Emitter
        Dim tbdCoolingEmitter As TBD.Emitter

        i = 0
        While tbdBuilding.GetIC(i) IsNot Nothing
            tbdInternalCondition = tbdBuilding.GetIC(i)
            tbdInternalGain = tbdInternalCondition.GetInternalGain
            tbdThermostat = tbdInternalCondition.GetThermostat
            tbdHeatingEmitter = tbdInternalCondition.GetHeatingEmitter
            tbdCoolingEmitter = tbdInternalCondition.GetCoolingEmitter
            tbdHeatingEmitter.radiantProportion = 0
            tbdCoolingEmitter.radiantProportion = 0
            tbdInternalGain.GetProfile(TBD.ProfileTypes.iInfiltration).value = Me.Project.AverageInfiltrationRate(mySourceSet.CIBSEBuildingSize, 10)
            tbdInternalGain.GetProfile(TBD.ProfileTypes.iInfiltration).factor = 1
            tbdInternalGain.GetProfile(TBD.ProfileTypes.iInfiltration).schedule = Nothing
            Dim v4Zone As TPDx.Zone
            Dim tbdSrcZone As Zone
            If tbdInternalCondition.GetZone(0) IsNot Nothing Then
                tbdZone = tbdInternalCondition.GetZone(0)
                v4Zone = TPDxSource.ZoneByGUID(tbdZone.GUID)
                tbdSrcZone = mySourceSet.ZoneByGUID(tbdZone.GUID)
                If v4Zone IsNot Nothing And tbdSrcZone IsNot Nothing Then
                    Dim v4SystemType As TPDx.tpdxEnums.SystemType = -1
                    If v4Zone.System IsNot Nothing Then
                        v4SystemType = v4Zone.System.Type
                    End If
                    If v4SystemType = -1 Or v4SystemType = TPDx.tpdxEnums.SystemType.Ventilation Then
                        tbdInternalGain.GetProfile(TBD.ProfileTypes.iNone).type = CType(1, TBD.ProfileTypes)
                        tbdInternalGain.GetProfile(TBD.ProfileTypes.iNone).value = 0
                        tbdInternalGain.GetProfile(TBD.ProfileTypes.iNone).factor = 1
                        tbdInternalGain.GetProfile(TBD.ProfileTypes.iNone).schedule = Nothing
                        tbdThermostat.GetProfile(TBD.ProfileTypes.iSetPointMax).type = CType(1, TBD.ProfileTypes)
                        tbdThermostat.GetProfile(TBD.ProfileTypes.iSetPointMax).value = 150
                        tbdThermostat.GetProfile(TBD.ProfileTypes.iSetPointMax).factor = 1
                        tbdThermostat.GetProfile(TBD.ProfileTypes.iSetPointMax).schedule = Nothing
                        tbdThermostat.GetProfile(TBD.ProfileTypes.iSetPointMin).type = CType(1, TBD.ProfileTypes)
                        tbdThermostat.GetProfile(TBD.ProfileTypes.iSetPointMin).value = -50
                        tbdThermostat.GetProfile(TBD.ProfileTypes.iSetPointMin).factor = 1
                        tbdThermostat.GetProfile(TBD.ProfileTypes.iSetPointMin).schedule = Nothing
                    Else
                        ' Same hourly rule as the Cooling case in AdjustICNotional: on an hourly
                        ' profile only the hours not at 150 become 27.
                        If tbdThermostat.GetProfile(TBD.ProfileTypes.iSetPointMax).type = CType(3, TBD.ProfileTypes) Then
                            Dim csvI As Integer
                            For csvI = 1 To 8760
                                If tbdThermostat.GetProfile(TBD.ProfileTypes.iSetPointMax).yearlyValues(csvI) <> 150 Then
                                    tbdThermostat.GetProfile(TBD.ProfileTypes.iSetPointMax).yearlyValues(csvI) = 27
                                End If
                            Next
                        Else
                            tbdThermostat.GetProfile(TBD.ProfileTypes.iSetPointMax).type = CType(1, TBD.ProfileTypes)
                            tbdThermostat.GetProfile(TBD.ProfileTypes.iSetPointMax).value = 27
                        End If
                        tbdThermostat.GetProfile(TBD.ProfileTypes.iSetPointMax).factor = 1
                        tbdThermostat.GetProfile(TBD.ProfileTypes.iSetPointMax).schedule = Nothing
                    End If
                End If
            End If
            i = i + 1
        End While
        UnassignIZAMs(tbdBuilding)
    End Sub
    ''' <summary>
    ''' Walks every IZAM and calls AssignIZAM with False on each of its target zones. j advances
    ''' only when that call returns 0; on any other return the same index is read again, so the loop
    ''' depends on the call removing that zone from the target list and the next one moving into
    ''' index j.
    ''' </summary>
    Private Sub UnassignIZAMs(ByVal tbdBuilding As TBD.Building)
        Dim i As Integer
        Dim tmpIZAM As TBD.IZAM
        i = 0
        While tbdBuilding.GetIZAM(i) IsNot Nothing
            tmpIZAM = tbdBuilding.GetIZAM(i)
            Dim j As Integer = 0
            Dim TempFlag As Integer
            While tmpIZAM.GetTargetZone(j) IsNot Nothing
                TempFlag = tmpIZAM.GetTargetZone(j).AssignIZAM(tmpIZAM, False)
                If TempFlag = 0 Then j = j + 1
            End While
            i = i + 1
        End While
    End Sub
    ''' <summary>
    ''' Copies the source TBD to a new file, exports the 3D model into it, then points
    ''' mySourceSet.NotionalTBD at the copy. Returns False without copying when the TBD cannot be
    ''' opened through FileAccess.TryOpenFile, and returns False after copying when the T3D cannot
    ''' be opened. Otherwise it returns Export's result, and the NotionalTBD path changes even when
    ''' that result is False. A live document, when given, is exported directly and is neither
    ''' opened nor released here.
    ''' </summary>
    Public Function ExportWithoutExternalZones(ByVal mySourceSet As SourceSet, Optional ByVal handle As Integer = 0, Optional liveT3DDoc As TAS3D.T3DDocument = Nothing) As Boolean
        Dim T3DDoc As TAS3D.T3DDocument
        Dim NewFile As String
        ' Every ".tbd" in the path is replaced, ignoring case, because Count is left at its
        ' default; for example model.TBD becomes model__reexported.tbd.
        NewFile = Microsoft.VisualBasic.Replace(mySourceSet.SourceTBD.FilePath, ".tbd", "__reexported.tbd", 1, , CompareMethod.Text)
        If FileAccess.TryOpenFile(mySourceSet.SourceTBD.FilePath) = False Then Return False
        ' Overwrite is True, so an earlier reexported copy at the same path is replaced.
        System.IO.File.Copy(mySourceSet.SourceTBD.FilePath, NewFile, True)
        Dim TempResult As Boolean
        If liveT3DDoc IsNot Nothing Then
            TempResult = liveT3DDoc.Export(1, 365, mySourceSet.ShadowStepSize, -1, -1, 0, NewFile, handle)
        Else
            If FileAccess.TryOpenFile(mySourceSet.SourceT3D.FilePath) = False Then Return False
            T3DDoc = Nothing
            ' The T3DDocument is created through Retry.RetryAction, and the Finally releases it
            ' with ClearCOMObject even when Open or Export throws.
            Retry.RetryAction(Sub() T3DDoc = New TAS3D.T3DDocument, 5, 100)
            Try
                T3DDoc.Open(mySourceSet.SourceT3D.FilePath)
                TempResult = T3DDoc.Export(1, 365, mySourceSet.ShadowStepSize, -1, -1, 0, NewFile, handle)
            Finally
                FileAccess.ClearCOMObject(T3DDoc)
                T3DDoc = Nothing
            End Try
        End If
        mySourceSet.NotionalTBD.FilePath = NewFile
        Return TempResult
    End Function
    ''' <summary>
    ''' Sets each zone's output flag from the source set: False for zones marked IsExternal and True
    ''' for the rest. Zones whose GUID has no match in mySourceSet keep their current flag.
    ''' </summary>
    Public Sub UncheckOutputForExternalZones(ByVal tbdBuilding As TBD.Building, ByVal mySourceSet As SourceSet)
        Dim i As Integer
        Dim tbdZone As TBD.zone
        Dim srcZone As Zone
        i = 0
        While tbdBuilding.GetZone(i) IsNot Nothing
            tbdZone = tbdBuilding.GetZone(i)
            srcZone = mySourceSet.ZoneByGUID(tbdZone.GUID)
            If srcZone IsNot Nothing Then
                If srcZone.IsExternal = True Then
                    tbdZone.output = False
                Else
                    tbdZone.output = True
                End If
            End If
            i = i + 1
        End While
    End Sub

End Class

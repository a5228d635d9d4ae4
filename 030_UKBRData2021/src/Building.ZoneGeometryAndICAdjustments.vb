Imports Microsoft.Office.Interop
Imports CYDAFEN.ReportGenerator
Imports EDSL.Controls
Imports System.Threading
Imports TAS3D
Imports System.IO
Imports Ionic.Zip
Imports System.Xml.XPath
Imports System.Xml.Serialization
Imports TSD
Imports System.Drawing

Partial Public Class Building

    ''' <summary>
    ''' Scans every point on the perimeters of the zone's non-virtual surfaces and returns the
    ''' highest z in X and the lowest z in Y. The -99999/99999 starting values are always
    ''' overwritten before the return.
    ''' </summary>
    Public Function GetMinMaxZoneAltitude(tbdZone As TBD.zone) As Point

        '******************************************************************************

        Dim minMaxZoneAz As Point

        Dim tbdZoneSurface As TBD.zoneSurface
        Dim thisRoomSurface As TBD.RoomSurface
        Dim thisPoint As TBD.TasPoint

        Dim zoneSurfaceIndex As Long
        Dim roomSurfaceIndex As Long
        Dim pointIndex As Long

        Dim minTBDZoneAz As Single
        Dim minTBDZoneElev As Single
        Dim maxTBDZoneAz As Single
        Dim maxTBDZoneElev As Single

        minMaxZoneAz = New Point
        minMaxZoneAz.X = -99999
        minMaxZoneAz.Y = 99999

        zoneSurfaceIndex = 0
        roomSurfaceIndex = 0
        pointIndex = 0

        ' Starting bounds of ±10^8. If the zone has no non-virtual surface with perimeter points,
        ' they come back unchanged: X = -100000000 and Y = 100000000.
        maxTBDZoneElev = -(10 ^ 8)
        minTBDZoneElev = 10 ^ 8

        tbdZoneSurface = tbdZone.GetSurface(zoneSurfaceIndex)

        Do Until tbdZoneSurface Is Nothing

            If tbdZoneSurface.type <> 0 Then

                'Non-virtual surface - test
                roomSurfaceIndex = 0
                thisRoomSurface = tbdZoneSurface.GetRoomSurface(roomSurfaceIndex)

                Do Until thisRoomSurface Is Nothing

                    pointIndex = 0

                    If Not thisRoomSurface.GetPerimeter Is Nothing AndAlso Not thisRoomSurface.GetPerimeter.GetFace Is Nothing Then
                        thisPoint = thisRoomSurface.GetPerimeter.GetFace.GetPoint(pointIndex)

                        Do Until thisPoint Is Nothing

                            If thisPoint.z > maxTBDZoneElev Then maxTBDZoneElev = thisPoint.z
                            If thisPoint.z < minTBDZoneElev Then minTBDZoneElev = thisPoint.z

                            pointIndex = pointIndex + 1
                            thisPoint = thisRoomSurface.GetPerimeter.GetFace.GetPoint(pointIndex)

                        Loop

                    End If

                    roomSurfaceIndex = roomSurfaceIndex + 1
                    thisRoomSurface = tbdZoneSurface.GetRoomSurface(roomSurfaceIndex)

                Loop

            End If

            zoneSurfaceIndex = zoneSurfaceIndex + 1
            tbdZoneSurface = tbdZone.GetSurface(zoneSurfaceIndex)

        Loop

        ' Point holds Integers, so the Single elevations are rounded to whole numbers here. A z of
        ' 3.4 is returned as 3.
        minMaxZoneAz.X = maxTBDZoneElev
        minMaxZoneAz.Y = minTBDZoneElev

        Return minMaxZoneAz

    End Function

    ''' <summary>
    ''' Sums the widths of door surfaces (zone surface type 1) whose building element is one of the
    ''' three given. Doors that repeat, or that lie inside an already counted door, are counted
    ''' once.
    ''' </summary>
    Public Function GetTotalDoorWidth(tbdZone As TBD.zone, _
                                      doortype1 As TBD.buildingElement, _
                                        doortype2 As TBD.buildingElement, _
                                        doortype3 As TBD.buildingElement) As Single

        'Get the un-duplicated door width for the door type of interest - used for lighting calcs

        Dim totalDoorWidth As Single
        Dim TempTotalDoorWidth As Single
        Dim tbdZoneSurface As TBD.zoneSurface
        Dim thisRoomSurface As TBD.RoomSurface
        Dim zoneSurfaceIndex As Long
        Dim roomSurfaceIndex As Long
        Dim thisBEL As TBD.buildingElement
        Dim BELtype As String

        Dim allDoorXYCollumn As Collection   'the ultimate collection

        totalDoorWidth = 0
        TempTotalDoorWidth = 0
        zoneSurfaceIndex = 0
        roomSurfaceIndex = 0

        allDoorXYCollumn = New Collection   'create the big collumn


        tbdZoneSurface = tbdZone.GetSurface(zoneSurfaceIndex)

        Do Until tbdZoneSurface Is Nothing

            thisBEL = tbdZoneSurface.buildingElement
            BELtype = thisBEL.name

            If tbdZoneSurface.type = 1 Then

                ' The match is by object reference with Is, not by name. The elements passed in
                ' must be the same objects that the zone surfaces return.
                If (thisBEL Is doortype1) Or (thisBEL Is doortype2) Or (thisBEL Is doortype3) Then

                    'this surface is a door - of interest

                    roomSurfaceIndex = 0
                    thisRoomSurface = tbdZoneSurface.GetRoomSurface(roomSurfaceIndex)

                    Do Until thisRoomSurface Is Nothing

                        Dim doorXmin As Single
                        Dim doorXmax As Single
                        Dim doorYmin As Single
                        Dim doorYmax As Single
                        doorXmin = 10 ^ 8
                        doorYmin = 10 ^ 8
                        doorXmax = -(10 ^ 8)
                        doorYmax = -(10 ^ 8)

                        Dim ptIndex As Long

                        'the surface perimeter

                        ptIndex = 0

                        If Not thisRoomSurface.GetPerimeter Is Nothing AndAlso Not thisRoomSurface.GetPerimeter.GetFace Is Nothing Then
                            Dim thisPoint As TBD.TasPoint

                            thisPoint = thisRoomSurface.GetPerimeter.GetFace.GetPoint(ptIndex)

                            Do Until thisPoint Is Nothing

                                If thisPoint.x > doorXmax Then doorXmax = thisPoint.x
                                If thisPoint.x < doorXmin Then doorXmin = thisPoint.x
                                If thisPoint.y > doorYmax Then doorYmax = thisPoint.y
                                If thisPoint.y < doorYmin Then doorYmin = thisPoint.y

                                ptIndex = ptIndex + 1
                                thisPoint = thisRoomSurface.GetPerimeter.GetFace.GetPoint(ptIndex)

                            Loop

                        End If

                        ' Besides reporting a duplicate, this call can drop narrower stored doors
                        ' that the new one covers, and it subtracts their widths from
                        ' TempTotalDoorWidth. That is why the total is passed ByRef and updated
                        ' before the new width is added.
                        Dim alreadyPaired As Boolean = (ptIndex = 0) OrElse foundXYpair(doorXmin, doorYmin, doorXmax, doorYmax, allDoorXYCollumn, TempTotalDoorWidth)

                        If alreadyPaired = False Then

                            'if not, add the xy coord to it and push the collumn back in to allDoorXYCollumn

                            'create a new collumn
                            Dim newSubDoorXYColl As Collection
                            Dim minXY As PointF
                            Dim maxXY As PointF
                            Dim newDoorWidth As Single

                            newSubDoorXYColl = New Collection
                            minXY = New PointF
                            maxXY = New PointF
                            minXY.X = doorXmin
                            minXY.Y = doorYmin
                            newSubDoorXYColl.Add(minXY)
                            maxXY.X = doorXmax
                            maxXY.Y = doorYmax
                            newSubDoorXYColl.Add(maxXY)

                            ' Each stored entry holds exactly two Points, the min corner then the
                            ' max corner. foundXYpair relies on that.
                            allDoorXYCollumn.Add(newSubDoorXYColl)

                            'Find the length of the door, add it to the tempdoorwidth
                            newDoorWidth = ((doorXmax - doorXmin) ^ 2 + (doorYmax - doorYmin) ^ 2) ^ 0.5
                            ' The width is the plan diagonal of the door's x-y bounding box, and z
                            ' is ignored. A door from (0,0) to (0.6,0.8) adds 1.0. A door from
                            ' (0,0) to (0.9,0) adds 0.9.
                            TempTotalDoorWidth = TempTotalDoorWidth + newDoorWidth

                        End If

                        roomSurfaceIndex = roomSurfaceIndex + 1
                        thisRoomSurface = tbdZoneSurface.GetRoomSurface(roomSurfaceIndex)

                    Loop

                End If

            End If

            zoneSurfaceIndex = zoneSurfaceIndex + 1
            tbdZoneSurface = tbdZone.GetSurface(zoneSurfaceIndex)

        Loop

        totalDoorWidth = TempTotalDoorWidth 'Length of doors in this zone

        allDoorXYCollumn = Nothing

        Return totalDoorWidth

    End Function

    ''' <summary>
    ''' Returns True when the new box (xMin,yMin)-(xMax,yMax) matches, or lies within, a stored door
    ''' on the same line direction. When the new box contains a stored door instead, that stored
    ''' door is removed and its width is subtracted, and the search carries on.
    ''' </summary>
    Private Function foundXYpair(xMin As Single, yMin As Single, xMax As Single, yMax As Single, ByRef doorXYCol As Collection, ByRef TempTotalDoorWidth As Single) As Boolean

        'returns true if the cartesians match a point in dorXYColumn

        Dim found As Boolean = False

        Dim i As Integer = 0

        ' The entries are walked from last to first. Remove(i) then only shifts entries that have
        ' already been checked. Collection indices start at 1.
        i = doorXYCol.Count

        While i >= 1
            Dim coordCol As Collection
            coordCol = doorXYCol(i)

            'Now loop through that collumn and check each element

            Dim xyCoord As PointF
            Dim doorXmin As Single
            Dim doorXmax As Single
            Dim doorYmin As Single
            Dim doorYmax As Single
            doorXmin = 10 ^ 8
            doorYmin = 10 ^ 8
            doorXmax = -(10 ^ 8)
            doorYmax = -(10 ^ 8)
            Dim foundDXmin As Boolean = False
            Dim foundDYmin As Boolean = False

            For Each xyCoord In coordCol

                ' The corners match when both x and y are within 0.01. The two flags persist
                ' across both stored points, so one stored point can match the min corner and the
                ' other the max corner.
                If Math.Abs((xyCoord.X - xMin)) <= 0.01 And Math.Abs((xyCoord.Y - yMin)) <= 0.01 Then foundDXmin = True
                If Math.Abs((xyCoord.X - xMax)) <= 0.01 And Math.Abs((xyCoord.Y - yMax)) <= 0.01 Then foundDYmin = True

                If foundDXmin = True And foundDYmin = True Then
                    found = True
                    Exit For
                End If

                If xyCoord.X > doorXmax Then doorXmax = xyCoord.X
                If xyCoord.X < doorXmin Then doorXmin = xyCoord.X
                If xyCoord.Y > doorYmax Then doorYmax = xyCoord.Y
                If xyCoord.Y < doorYmin Then doorYmin = xyCoord.Y
            Next

            If found = True Then
                Exit While
            Else
                'Need to check whether it is colinear, or not
                Dim xDiff As Double
                Dim yDiff As Double
                Dim dXDiff As Double
                Dim dYDiff As Double

                xDiff = doorXmax - doorXmin
                yDiff = doorYmax - doorYmin
                dXDiff = xMax - xMin
                dYDiff = yMax - yMin

                ' A zero-length box gives 0/0 = NaN in Double below. The dot product is then NaN
                ' and fails both bounds, so such a box is never treated as parallel.
                Dim doorLength As Double = ((xDiff) ^ 2 + (yDiff) ^ 2) ^ 0.5
                Dim newLength As Double = ((dXDiff) ^ 2 + (dYDiff) ^ 2) ^ 0.5

                xDiff = xDiff / doorLength ' this is sin(theta), i.e if parallel, should be == 1
                yDiff = yDiff / doorLength ' this is cos(theta), i.e if parallel, should be == 0
                dXDiff = dXDiff / newLength
                dYDiff = dYDiff / newLength

                Dim dotProduct As Single

                dotProduct = (xDiff * dXDiff) + (yDiff * dYDiff)

                ' The unit diagonals count as parallel when |dot| is within 5e-7 of 1. Either
                ' direction of travel qualifies.
                If (Math.Abs(dotProduct) >= 0.9999995 And Math.Abs(dotProduct) <= 1.0000005) Then

                    'Then surfaces are parallel BUT there is a chance they are not overlapping. Need to check this. If they are not overlapping, then we need to add a
                    'Boolean for each; if both true, then we know that there is overlap of the surfaces

                    Dim firstOverlap As Boolean = False
                    Dim secondOverlap As Boolean = False
                    Dim thirdOverlap As Boolean = False
                    Dim fourthOverlap As Boolean = False


                    'Do the first overlap
                    If (xMin <= doorXmin) = True Then
                        If (doorXmax <= xMax) = True Then
                            firstOverlap = True
                        End If
                    End If

                    'Do the second overlap
                    If (yMin <= doorYmin) = True Then
                        If (doorYmax <= yMax) = True Then
                            secondOverlap = True
                        End If
                    End If

                    'Do the third overlap
                    If (xMin >= doorXmin) = True Then
                        If (doorXmax >= xMax) = True Then
                            thirdOverlap = True
                        End If
                    End If

                    'Do the fourth overlap
                    If (yMin >= doorYmin) = True Then
                        If (doorYmax >= yMax) = True Then
                            fourthOverlap = True
                        End If
                    End If


                    ' The new box contains the stored one. Example: stored (0,0)-(1,0), new
                    ' (0,0)-(2,0). The stored 1.0 is subtracted and the entry removed, and the
                    ' caller then adds 2.0, so the net width is 2.0.
                    If (firstOverlap = True) And (secondOverlap = True) Then
                        'if both == true, take away the door length from Temptotaldoorwidth
                        TempTotalDoorWidth = TempTotalDoorWidth - (((doorXmax - doorXmin) ^ 2 + (doorYmax - doorYmin) ^ 2) ^ 0.5)

                        'delete it from the doorXYCollumn
                        doorXYCol.Remove(i)

                    End If

                    ' The stored box contains the new one. Example: stored (0,0)-(2,0), new
                    ' (0,0)-(1,0). The new door is reported as found and adds nothing.
                    If (thirdOverlap = True) And (fourthOverlap = True) Then
                        found = True
                        Exit While 'Already found
                    End If

                End If

            End If
            i = i - 1
        End While

        Return found

    End Function

    ''' <summary>
    ''' The wind pressure coefficient file is always cleared first. A model without the marker
    ''' element therefore ends with no file assigned.
    ''' </summary>
    Private Sub CheckAirscoops(ByRef tbdBuilding As TBD.Building)

        Dim foundAirscoops As Boolean
        Dim tbdZone As TBD.zone
        Dim BEIndex As Long
        Dim zoneSurfaceIndex As Long


        'TAS for some reason does not allow .wpc file import when model is not in conservatory or atrium setup
        'need to find out whether any zones have a .wpc file assigned

        foundAirscoops = False

        'there are airscoops if there is a building element called 'Airscoop housing'  with a red hatch - find it
        tbdBuilding.GetGeneralDetails.windPressureCoeffFile = ""

        Dim tbdBE As TBD.buildingElement
        BEIndex = 0

        ' The search stops at the first element that meets both conditions.
        While Not tbdBuilding.GetBuildingElement(BEIndex) Is Nothing And foundAirscoops = False

            tbdBE = tbdBuilding.GetBuildingElement(BEIndex)

            ' Both the exact name and the colour must match. An element with this name in any
            ' other colour does not switch on the aperture handling.
            If tbdBE.name = "Airscoop housing" And tbdBE.colour = RGB(255, 0, 0) Then
                'we have found it
                foundAirscoops = True

            End If

            BEIndex = BEIndex + 1
            tbdBE = Nothing

        End While

        If foundAirscoops = True Then

            'there are airscoops present. add these to the model
            'Any surface called "Airscoop \aperture" should be made External window, flipped

            BEIndex = 0

            While Not tbdBuilding.GetZone(BEIndex) Is Nothing

                tbdZone = tbdBuilding.GetZone(BEIndex)
                zoneSurfaceIndex = 0

                Do Until tbdZone.GetSurface(zoneSurfaceIndex) Is Nothing

                    Dim tbdZoneS As TBD.zoneSurface

                    tbdZoneS = tbdZone.GetSurface(zoneSurfaceIndex)

                    Dim bldgELName As String

                    bldgELName = tbdZoneS.buildingElement.name

                    ' VB strings have no escape sequences. The backslash here is a literal
                    ' character in the element name.
                    If bldgELName = "Airscoop \aperture" Then
                        'it's external window reversed
                        tbdZoneS.type = 1
                        tbdZoneS.reversed = 0
                    End If

                    zoneSurfaceIndex = zoneSurfaceIndex + 1
                    tbdZoneS = Nothing

                Loop

                BEIndex = BEIndex + 1

            End While

        End If

    End Sub

    ''' <summary>
    ''' Sets infiltration, emitters and thermostat limits for the notional model, IC by IC. The zone
    ''' lookup uses GetZone(0), since each IC carries a single zone.
    ''' </summary>
    Private Sub AdjustICNotional(tbdBuilding As TBD.Building, mySourceSet As SourceSet)

        Dim tbdZone As TBD.zone
        Dim tbdIC As TBD.InternalCondition
        Dim tbdIG As TBD.InternalGain
        Dim tbdProfile As TBD.profile
        Dim tbdThermostat As TBD.Thermostat
        Dim tbdHeatEmitter As TBD.Emitter
        Dim tbdCoolEmitter As TBD.Emitter

        Dim NotionalBuilding As INotionalBuilding
        NotionalBuilding = NotionalFactory.CreateNotionalBuilding(Me.Country)

        Dim tbdZoneCol As New Collection
        Dim profileIndex As Long

        Dim ICIndex As Integer = 0
        Do While Not tbdBuilding.GetIC(ICIndex) Is Nothing

            tbdIC = tbdBuilding.GetIC(ICIndex)
            tbdZone = tbdBuilding.GetZone(0)
            tbdIG = tbdIC.GetInternalGain
            tbdThermostat = tbdIC.GetThermostat
            tbdHeatEmitter = tbdIC.GetHeatingEmitter
            tbdCoolEmitter = tbdIC.GetCoolingEmitter

            'There's only 1 zone per IC
            Dim tpdxZone As TPDx2021.Zone
            Dim sourceSetZone As Zone

            ' Radiant proportions and the view coefficient are zeroed for every IC, even one with
            ' no zone. The roof-lit branch below can then raise the heating emitter again, so this
            ' reset must stay ahead of it.
            tbdHeatEmitter.radiantProportion = 0 ' 0.35 Notional model setting is wrong leave as 0.
            tbdCoolEmitter.radiantProportion = 0
            tbdHeatEmitter.viewCoefficient = 0 '0.6 'optional value for radiant emitters
            tbdThermostat.radiantProportion = 0

            If Not tbdIC.GetZone(0) Is Nothing Then

                tbdZone = tbdIC.GetZone(0)

                tpdxZone = Me.TPDxSource.ZoneByGUID(tbdZone.GUID)
                sourceSetZone = mySourceSet.ZoneByGUID(tbdZone.GUID)

                If Not tpdxZone Is Nothing And Not sourceSetZone Is Nothing Then

                    'Get openings for this zone
                    Dim activityData As HelperClasses.ActivityData = Project.ActivityLookupv2021(sourceSetZone.ActivityID)

                    Dim modelAirPerm As Double
                    If Not activityData Is Nothing Then
                        ' The notional air permeability depends on the activity's lit type and
                        ' metal cladding, on whether the zone is heated only, and on the
                        ' building's gross internal area.
                        modelAirPerm = NotionalBuilding.AirPerm.NotionalZoneAirPermLookup(activityData.TopLitSideLit, activityData.isMetalClad, Me.Project.IsZoneHeatedOnly(sourceSetZone), Me.GrossInternalArea)
                        tbdIG.GetProfile(7).value = Me.Project.AverageInfiltrationRate(mySourceSet.CIBSEBuildingSize, modelAirPerm)
                    End If
                    ' The factor and schedule are reset even when no activity data was found and
                    ' the profile value was left as it was.
                    tbdIG.GetProfile(7).factor = 1
                    tbdIG.GetProfile(7).schedule = Nothing

                    Dim systemtype As TPDx2021.tpdxEnums.SystemType = TPDx2021.tpdxEnums.SystemType.sysUnassigned
                    If Not tpdxZone.System Is Nothing Then

                        systemtype = tpdxZone.System.Type

                        ' Only these system types with a roof-lit activity get a radiant heating
                        ' emitter. All other zones keep the zero set above.
                        If systemtype = 8 OrElse systemtype = 9 OrElse systemtype = 10 OrElse systemtype = 12 OrElse systemtype = 17 Then

                            'Is it Rooflight?
                            activityData = Project.ActivityLookupv2021(sourceSetZone.ActivityID)
                            If Not activityData Is Nothing Then
                                If activityData.TopLitSideLit = LitType.Roof_Lit Then
                                    tbdHeatEmitter.radiantProportion = 0.65
                                    tbdHeatEmitter.viewCoefficient = 0.519
                                End If
                            End If
                        End If

                    End If

                    Select Case systemtype

                        Case -1
                            'vacant zone - no internal gains - This isn't actually correct for warehouses - change in 2010
                            'Please remove IC profile 10 -Internal gain - Total (W per m2)
                            'Also, please remove the heating and cooling set points because it is too hot inside an unconditioned 
                            'vacant zone (see image below). After this, please re-export for a notional example case so it can be 
                            'checked again.

                            tbdIG.GetProfile(10).type = TBD.ProfileTypes.ptConstant
                            tbdIG.GetProfile(10).value = 0
                            tbdIG.GetProfile(10).schedule = Nothing

                            tbdIG.GetProfile(11).type = TBD.ProfileTypes.ptConstant
                            tbdIG.GetProfile(11).value = 0
                            tbdIG.GetProfile(11).schedule = Nothing

                            tbdProfile = tbdThermostat.GetProfile(1)
                            TBDHelpers.RemoveUpperLimitFromIC(tbdProfile)
                            tbdProfile = tbdThermostat.GetProfile(2)
                            TBDHelpers.RemoveLowerLimitFromIC(tbdProfile)


                        Case 16
                            'restaurant - no internal gains
                            tbdProfile = tbdThermostat.GetProfile(1)
                            TBDHelpers.RemoveUpperLimitFromIC(tbdProfile)
                            tbdProfile = tbdThermostat.GetProfile(2)
                            TBDHelpers.RemoveLowerLimitFromIC(tbdProfile)

                            SetVentilationFunction(tbdIC, False, False) 'Constant, 1ach with no thermal capacity

                        Case 12
                            SetVentilationFunction(tbdIC, True, False)

                            tbdProfile = tbdThermostat.GetProfile(1)
                            TBDHelpers.RemoveUpperLimitFromIC(tbdProfile)

                        Case 9


                            tbdProfile = tbdThermostat.GetProfile(1)
                            TBDHelpers.RemoveUpperLimitFromIC(tbdProfile)

                            'infiltration - lots of changes in 2010. For this Heated Only Zone, we need to apply the Thermal Capacity
                            SetVentilationFunction(tbdIC, False, False) ' Constant, 1ach with no thermal capacity

                        Case 8, 10, 17
                            tbdProfile = tbdThermostat.GetProfile(1)
                            TBDHelpers.RemoveUpperLimitFromIC(tbdProfile)

                        Case 11

                            'heating only thermostat
                            If tbdThermostat.GetProfile(1).type = TBD.ProfileTypes.ptYearly Then
                                ' A yearly profile holds one value per hour, 365 × 24 = 8760,
                                ' indexed from 1.
                                For profileIndex = 1 To 8760
                                    'Only reset values which are not 150 (the year coded in Reg 13)
                                    If tbdThermostat.GetProfile(1).yearlyValues(profileIndex) <> 150 Then tbdThermostat.GetProfile(1).yearlyValues(profileIndex) = 27
                                Next
                            Else
                                tbdThermostat.GetProfile(1).type = 1
                                tbdThermostat.GetProfile(1).value = 27
                            End If

                            tbdThermostat.GetProfile(1).factor = 1
                            tbdThermostat.GetProfile(1).schedule = Nothing

                    End Select
                End If
            End If

            ICIndex = ICIndex + 1
        Loop

        ' Runs after every IC has been adjusted, and it covers every IZAM in the building.
        Me.UnassignIZAMs(tbdBuilding)

    End Sub

    ''' <summary>
    ''' Reference-model counterpart of AdjustICNotional. Infiltration here comes from a fixed
    ''' permeability rather than an activity lookup.
    ''' </summary>
    Private Sub AdjustICReference(tbdBuilding As TBD.Building, mySourceSet As SourceSet)

        Dim tbdZone As TBD.zone
        Dim tbdIC As TBD.InternalCondition
        Dim tbdIG As TBD.InternalGain
        Dim tbdProfile As TBD.profile
        Dim tbdThermostat As TBD.Thermostat
        Dim tbdHeatEmitter As TBD.Emitter
        Dim tbdCoolEmitter As TBD.Emitter

        Dim tbdZoneCol As New Collection
        Dim profileIndex As Long

        Dim ICIndex As Integer = 0
        Do While Not tbdBuilding.GetIC(ICIndex) Is Nothing

            tbdIC = tbdBuilding.GetIC(ICIndex)
            tbdIG = tbdIC.GetInternalGain
            tbdThermostat = tbdIC.GetThermostat
            tbdHeatEmitter = tbdIC.GetHeatingEmitter
            tbdCoolEmitter = tbdIC.GetCoolingEmitter

            'There's only 1 zone
            Dim tpdxZone As TPDx2021.Zone
            Dim sourceSetZone As Zone
            tbdHeatEmitter.radiantProportion = 0 '0.35 Notional model setting is wrong leave as 0. 
            tbdCoolEmitter.radiantProportion = 0
            tbdHeatEmitter.viewCoefficient = 0 '0.6 'optional value for radiant emitters
            tbdThermostat.radiantProportion = 0

            ' Permeability 10 is applied to every IC before the zone lookup, so ICs without a
            ' matched zone get it too.
            tbdIG.GetProfile(7).value = Me.Project.AverageInfiltrationRate(mySourceSet.CIBSEBuildingSize, 10)
            tbdIG.GetProfile(7).factor = 1
            tbdIG.GetProfile(7).schedule = Nothing

            If Not tbdIC.GetZone(0) Is Nothing Then
                tbdZone = tbdIC.GetZone(0)
                tpdxZone = Me.TPDxSource.ZoneByGUID(tbdZone.GUID)
                sourceSetZone = mySourceSet.ZoneByGUID(tbdZone.GUID)

                If Not tpdxZone Is Nothing And Not sourceSetZone Is Nothing Then

                    Dim systemtype As TPDx2021.tpdxEnums.SystemType = TPDx2021.tpdxEnums.SystemType.sysUnassigned
                    If Not tpdxZone.System Is Nothing Then systemtype = tpdxZone.System.Type

                    ' Zones with no system, or with type sysOccupiedAndUnheated, have profile 8 zeroed and both
                    ' thermostat limits removed. Every other system type gets the fixed heating
                    ' setpoint below.
                    If systemtype = TPDx2021.tpdxEnums.SystemType.sysUnassigned Or systemtype = TPDx2021.tpdxEnums.SystemType.sysOccupiedAndUnheated Then
                        'de-activeate upper and lower limit
                        tbdIG.GetProfile(8).type = TBD.ProfileTypes.ptConstant
                        tbdIG.GetProfile(8).value = 0
                        tbdIG.GetProfile(8).factor = 1
                        tbdIG.GetProfile(8).schedule = Nothing


                        tbdProfile = tbdThermostat.GetProfile(1)
                        TBDHelpers.RemoveUpperLimitFromIC(tbdProfile)
                        tbdProfile = tbdThermostat.GetProfile(2)
                        TBDHelpers.RemoveLowerLimitFromIC(tbdProfile)


                    Else
                        If tbdThermostat.GetProfile(1).type = TBD.ProfileTypes.ptYearly Then
                            For profileIndex = 1 To 8760
                                'Only reset values which are not 150 (the year coded in Reg 13)
                                If tbdThermostat.GetProfile(1).yearlyValues(profileIndex) <> 150 Then tbdThermostat.GetProfile(1).yearlyValues(profileIndex) = 27
                            Next
                        Else
                            tbdThermostat.GetProfile(1).type = 1
                            tbdThermostat.GetProfile(1).value = 27
                        End If

                        tbdThermostat.GetProfile(1).factor = 1
                        tbdThermostat.GetProfile(1).schedule = Nothing

                    End If
                End If
            End If

            ICIndex = ICIndex + 1
        Loop

        Me.UnassignIZAMs(tbdBuilding)

    End Sub

    ''' <summary>
    ''' Detaches every target zone from every IZAM.
    ''' </summary>
    Private Sub UnassignIZAMs(tbdBuilding As TBD.Building)

        Dim IZAMIndex As Integer = 0
        Do While Not tbdBuilding.GetIZAM(IZAMIndex) Is Nothing
            Dim tbdIZAM = tbdBuilding.GetIZAM(IZAMIndex)
            Dim ZoneIndex As Integer = 0
            Do While Not tbdIZAM.GetTargetZone(ZoneIndex) Is Nothing
                Dim success = tbdIZAM.GetTargetZone(ZoneIndex).AssignIZAM(tbdIZAM, False)
                If success = 0 Then
                    ' The index advances only on a zero result. On any other result the same index
                    ' is read again, which expects the unassigned zone to have dropped out of the
                    ' target list.
                    ZoneIndex = ZoneIndex + 1
                End If
            Loop
            IZAMIndex = IZAMIndex + 1
        Loop
    End Sub

    ''' <summary>
    ''' Copies the source TBD to a "__reexported" file and exports the 3D model into it. It then
    ''' points NotionalTBD at that copy and leaves the source TBD file untouched.
    ''' </summary>
    Public Function ExportWithoutExternalZones(mySourceSet As SourceSet, Optional handle As Integer = 0, Optional liveT3DDoc As TAS3D.T3DDocument = Nothing) As Boolean

        'Modify TBD - change all external zones to uncovered - how the hell do we know which zones these are??

        'Need to establish a new TBD file source using 'save as' - main TBD0Document should remain untouched!

        Dim Success As Boolean

        Dim t3DAsNotional As TAS3D.T3DDocument

        Dim tbdPath As String
        Dim t3dPath As String
        t3dPath = mySourceSet.SourceT3D.FilePath

        tbdPath = mySourceSet.SourceTBD.FilePath

        'Open TBD file here so that it can be SaveAsed and a new docs object is created
        Dim reexportedFilePath = Replace(tbdPath, ".tbd", "__reexported.tbd", 1, -1, CompareMethod.Text)
        ' The ".tbd" replacement is case-insensitive and replaces every occurrence. For example,
        ' "model.TBD" becomes "model__reexported.tbd".
        If EDSL.Controls.FileAccess.TryOpenFile(tbdPath) = False Then
            ' Return false if TBD cannot be opened
            Success = False
        Else
            ' The copy overwrites any earlier re-exported file.
            File.Copy(tbdPath, reexportedFilePath, True)

            'Now we can export the model to zones WITHOUT external zones
            'Run this in separate thread with TAS COM object already open
            If Not liveT3DDoc Is Nothing Then
                ' The live document is used as is, so the caller keeps ownership and it is not
                ' released here.
                Success = liveT3DDoc.Export(1, 365, mySourceSet.ShadowStepSize, -1, -1, 0, reexportedFilePath, handle)
            Else
                ' Ensure t3D file can be opened before we attempt it.
                If Not EDSL.Controls.FileAccess.TryOpenFile(t3dPath) Then
                    ' Returning here leaves the copied file in place and NotionalTBD not
                    ' repointed.
                    Return False
                End If

                ' Use retry action as this is another place where TAS tends to throw exceptions if it can't access the t3D file
                ' Currently Integrity checking creates & releases a TAS instance when checking overlapping surfaces, so give it time to be released.
                t3DAsNotional = Nothing
                Retry.RetryAction(Sub() t3DAsNotional = New TAS3D.T3DDocument(), 5, 100)
                ' Only creating the document is retried. Open is attempted once.
                Try
                    t3DAsNotional.Open(t3dPath)

                    Success = t3DAsNotional.Export(1, 365, mySourceSet.ShadowStepSize, -1, -1, 0, reexportedFilePath, handle)

                Finally
                    ' The COM object is released straight after the export, so the T3D file is not
                    ' held open afterwards.
                    EDSL.Controls.FileAccess.ClearCOMObject(t3DAsNotional)
                    t3DAsNotional = Nothing
                End Try
            End If

            'Now SourceSet should repoint to this new file in the imports folder
            mySourceSet.NotionalTBD.FilePath = reexportedFilePath
        End If

        Return Success

    End Function

    ''' <summary>
    ''' Turns output off for zones the source set marks as external and on for all others. Zones not
    ''' found by GUID keep their current setting.
    ''' </summary>
    Public Sub UncheckOutputForExternalZones(tbdBuilding As TBD.Building, mySourceSet As SourceSet)

        Dim tbdZone As TBD.zone
        Dim tbdZoneIndex As Long
        Dim tpdxZone As Zone

        'only want this when there are multiple ICs

        'NOTE: Must do this to the new notional model now since the correlation GUIDs will be those of the re-exported model

        tbdZoneIndex = 0

        Do While Not tbdBuilding.GetZone(tbdZoneIndex) Is Nothing

            tbdZone = tbdBuilding.GetZone(tbdZoneIndex)
            tpdxZone = mySourceSet.ZoneByGUID(tbdZone.GUID)

            If Not tpdxZone Is Nothing Then

                If tpdxZone.IsExternal = True Then
                    'switch output off
                    tbdZone.output = 0
                Else
                    ' -1 is VB's True.
                    tbdZone.output = -1
                End If

            End If

            tbdZoneIndex = tbdZoneIndex + 1

        Loop

    End Sub

    ''' <summary>
    ''' Design-model counterpart. Unlike the notional and reference versions, it leaves emitter
    ''' radiant settings and IZAM assignments as they are.
    ''' </summary>
    Private Sub AdjustICDesign(tbdBuilding As TBD.Building, mySourceSet As SourceSet)

        Dim tbdZone As TBD.zone
        Dim tbdIC As TBD.InternalCondition
        Dim tbdIG As TBD.InternalGain
        Dim tbdProfile As TBD.profile
        Dim tbdThermostat As TBD.Thermostat
        Dim tbdHeatEmitter As TBD.Emitter


        Dim tbdZoneCol As New Collection
        Dim profileIndex As Long

        Dim ICIndex As Integer = 0
        Do While Not tbdBuilding.GetIC(ICIndex) Is Nothing

            tbdIC = tbdBuilding.GetIC(ICIndex)
            tbdIG = tbdIC.GetInternalGain
            tbdThermostat = tbdIC.GetThermostat
            tbdHeatEmitter = tbdIC.GetHeatingEmitter

            'There's only 1 zone per IC
            Dim tpdxZone As TPDx2021.Zone
            Dim sourceSetZone As Zone

            If Not tbdIC.GetZone(0) Is Nothing Then

                tbdZone = tbdIC.GetZone(0)
                tpdxZone = Me.TPDxSource.ZoneByGUID(tbdZone.GUID)
                sourceSetZone = mySourceSet.ZoneByGUID(tbdZone.GUID)

                If Not tpdxZone Is Nothing And Not sourceSetZone Is Nothing Then

                    ' Infiltration uses the zone's own air permeability from the source set.
                    tbdIG.GetProfile(7).value = Me.Project.AverageInfiltrationRate(mySourceSet.CIBSEBuildingSize, sourceSetZone.AirPermeability)
                    tbdIG.GetProfile(7).factor = 1
                    tbdIG.GetProfile(7).schedule = Nothing

                    Dim systemtype As TPDx2021.tpdxEnums.SystemType = TPDx2021.tpdxEnums.SystemType.sysUnassigned
                    Dim zoneHvacType As TPDx2021.HvacType
                    If Not tpdxZone.System Is Nothing Then
                        systemtype = tpdxZone.System.Type
                        ' RegsObject must be a BRUKL_System here. DirectCast throws
                        ' InvalidCastException otherwise.
                        zoneHvacType = DirectCast(tpdxZone.System.RegsObject, TPDx2021.BRUKL_System).HVACType.Type
                    End If

                    Select Case systemtype
                        Case -1
                            'vacant zone - no internal gains - This isn't actually correct for warehouses - change in 2010
                            'Please remove IC profile 10 -Internal gain - Total (W per m2)
                            'Also, please remove the heating and cooling set points because it is too hot inside an unconditioned 
                            'vacant zone (see image below). After this, please re-export for a notional example case so it can be 
                            'checked again.

                            tbdIG.GetProfile(10).type = TBD.ProfileTypes.ptConstant
                            tbdIG.GetProfile(10).value = 0
                            tbdIG.GetProfile(10).schedule = Nothing

                            tbdIG.GetProfile(11).type = TBD.ProfileTypes.ptConstant
                            tbdIG.GetProfile(11).value = 0
                            tbdIG.GetProfile(11).schedule = Nothing

                            tbdProfile = tbdThermostat.GetProfile(1)
                            TBDHelpers.RemoveUpperLimitFromIC(tbdProfile)
                            tbdProfile = tbdThermostat.GetProfile(2)
                            TBDHelpers.RemoveLowerLimitFromIC(tbdProfile)


                        Case 16
                            'restaurant - no internal gains
                            tbdProfile = tbdThermostat.GetProfile(1)
                            TBDHelpers.RemoveUpperLimitFromIC(tbdProfile)
                            tbdProfile = tbdThermostat.GetProfile(2)
                            TBDHelpers.RemoveLowerLimitFromIC(tbdProfile)


                            SetVentilationFunction(tbdIC, False, False) 'Constant, 1ach with no thermal capacity

                        Case 12
                            tbdProfile = tbdThermostat.GetProfile(1)
                            TBDHelpers.RemoveUpperLimitFromIC(tbdProfile)

                            'Set Vent model According to TAS
                            Dim BSystem As TPDx2021.BRUKL_System = DirectCast(tpdxZone.System.RegsObject, TPDx2021.BRUKL_System)

                            ' Only constant and passive stack demand control change the
                            ' ventilation function. Other types leave it as it was.
                            If BSystem.DemandControlType.Type = TPDx2021.DemandControlType.ConstantVent Then

                                SetVentilationFunction(tbdIC, Me.Project.Building.ModelNatVentVia5ACH, False) ' 0ACH


                            ElseIf BSystem.DemandControlType.Type = TPDx2021.DemandControlType.PassiveStack Then
                                SetVentilationFunction(tbdIC, Me.Project.Building.ModelNatVentVia5ACH, True) '0ACH Initially but will vary with Temp

                            End If

                        Case 9
                            tbdProfile = tbdThermostat.GetProfile(1)
                            TBDHelpers.RemoveUpperLimitFromIC(tbdProfile)


                            SetVentilationFunction(tbdIC, False, False) 'Constant, 1ach NO thermal capacity


                        Case 8, 10, 17
                            tbdProfile = tbdThermostat.GetProfile(1)
                            TBDHelpers.RemoveUpperLimitFromIC(tbdProfile)

                        Case 11

                            'heating only thermostat
                            If tbdThermostat.GetProfile(1).type = TBD.ProfileTypes.ptYearly Then
                                For profileIndex = 1 To 8760
                                    'Only reset values which are not 150 (the year coded in Reg 13)
                                    If tbdThermostat.GetProfile(1).yearlyValues(profileIndex) <> 150 Then tbdThermostat.GetProfile(1).yearlyValues(profileIndex) = 27
                                Next
                            Else
                                tbdThermostat.GetProfile(1).type = 1
                                tbdThermostat.GetProfile(1).value = 27
                            End If

                            tbdThermostat.GetProfile(1).factor = 1
                            tbdThermostat.GetProfile(1).schedule = Nothing

                    End Select

                End If
            End If

            ICIndex = ICIndex + 1
        Loop

    End Sub

End Class

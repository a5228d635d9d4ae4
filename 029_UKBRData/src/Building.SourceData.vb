' Reads a TBD building model into a SourceSet for this Building. LoadSourceData drives the import
' in a fixed order: building elements, then zones, then zone groups, then daylight factors,
' shading step, external-zone flags and air-permeability alignment. Items found again in the
' source have bRemove set back to False. The CheckBEbRemove, CheckZonebRemove and CheckZGbRemove
' passes run after each stage. Zones pass through ZoneOKToImport and are then created by
' NewSourceSetZone or refreshed by UpdateSourceSetZone. GetNCMIC supplies each zone's internal
' condition. Progress and notices go through BackgroundWorker.ReportProgress; every -2 report is
' immediately followed by the load returning False.
Option Explicit On
Imports Ionic.Zip
Imports SpreadsheetLight
Partial Public Class Building


#Region "Internal Canvii"
#End Region
#Region "Methods"

    ''' <summary>
    ''' Builds a new Zone from a TBD zone, adds it to mySourceSet.Zones and returns it. Geometry is
    ''' always copied. Activity, lighting, fresh-air and emitter settings are filled only when
    ''' GetNCMIC returns an internal condition, and most of them only when its activity ID is found
    ''' by Project.ActivityLookupv5_2.
    ''' </summary>
    Public Function NewSourceSetZone(ByRef mySourceSet As SourceSet, ByVal tbdZone As TBD.zone, ByVal tbdBuilding As TBD.Building,
                                     dayTypes As List(Of TBD.dayType), thread As System.ComponentModel.BackgroundWorker) As Zone

        Dim myZone As Zone = Nothing, myActivityData As HelperClasses.ActivityData, myIC As TBD.InternalCondition

        Try
            myZone = New Zone
            ' The zone volume is added to the set total before anything else, so it is counted
            ' even if a later step throws and the zone is never added.
            mySourceSet.TotalVolume = mySourceSet.TotalVolume + tbdZone.volume

            myZone.GUID = tbdZone.GUID
            myZone.Name = tbdZone.name
            myZone.Area = tbdZone.floorArea
            myZone.Volume = tbdZone.volume
            myZone.WallFloorAreaRatio = tbdZone.wallFloorAreaRatio

            myZone.bRemove = False

            ' A daylight factor of zero or below is stored as 0 with the user flag off; for
            ' example -1 becomes 0 and bUserDaylightFactor False.
            myZone.CurrentLights.UserDaylightFactor = tbdZone.daylightFactor
            If myZone.CurrentLights.UserDaylightFactor > 0 Then
                myZone.CurrentLights.bUserDaylightFactor = True
            Else
                myZone.CurrentLights.UserDaylightFactor = 0
                myZone.CurrentLights.bUserDaylightFactor = False
            End If

            myIC = Nothing
            ' GetNCMIC may also write every calendar day type onto the TBD condition, so this call
            ' can change the source document.
            myIC = GetNCMIC(tbdBuilding, tbdZone, dayTypes, thread)
            If myIC IsNot Nothing Then
                myZone.ActivityID = myIC.GetInternalGain.activityID
                myZone.dhw = myIC.GetInternalGain.domesticHotWater

                myActivityData = Nothing
                ' A missing activity skips all lighting and fresh-air defaults below, but the
                ' heating emitter proportion is still read further down.
                myActivityData = Project.ActivityLookupv5_2(myZone.ActivityID)
                If myActivityData IsNot Nothing Then
                    myZone.TopLitSideLit = myActivityData.TopLitSideLit
                    ' The back-space sensor flag is decided first because the dimming branch below
                    ' reads it to choose the minimum percentage.
                    If myZone.TopLitSideLit = LitType.Roof_Lit Then
                        myZone.CurrentLights.bBackSpaceSensor = True
                    Else
                        myZone.CurrentLights.bBackSpaceSensor = False
                    End If

                    myZone.CurrentLights.APD = APDType.None
                    myZone.CurrentLights.AreaCutOff = 30

                    If myActivityData.intSolarGainCheck = 0 Then
                        myZone.bSolarGainCheck = False
                    Else
                        myZone.bSolarGainCheck = True
                    End If

                    myZone.CurrentLights.TargetIlluminance = myIC.GetInternalGain.targetIlluminance
                    myZone.CurrentLights.DesignIlluminance = myZone.CurrentLights.TargetIlluminance

                    ' Dimming gives a minimum of 0% with a back-space sensor and 50% without;
                    ' otherwise manual control at 100%. These are the only two DaylightControl
                    ' values this method assigns.
                    If myActivityData.bDimming = True Then
                        myZone.CurrentLights.DaylightControl = DaylightControlType.PhotocellDimming
                        myZone.CurrentLights.MinIlluminance = 0
                        If myZone.CurrentLights.bBackSpaceSensor = True Then
                            myZone.CurrentLights.MinimumPercentage = 0
                        Else
                            myZone.CurrentLights.MinimumPercentage = 50
                        End If
                    Else
                        myZone.CurrentLights.DaylightControl = DaylightControlType.Manual
                        myZone.CurrentLights.MinimumPercentage = 100
                    End If

                    myZone.CurrentLights.bEfficacyLightingFunc = True
                    myZone.CurrentLights.LampType = ZoneLampType.UserDefined
                    myZone.CurrentLights.LampEfficacy = 60

                    'Lighting Lamp Efficacy (lm/Wcpd) = 5.2 Lux/W/100lux or 3.75 Lux /W/100lux 
                    If myActivityData.isOfficeStorageSpace = True Then
                        ' General power density scales with design illuminance per 100 lux; for
                        ' 500 lux an office/storage space gets 3.75 × 5 = 18.75 W/m² and any other
                        ' space 5.2 × 5 = 26 W/m².
                        myZone.CurrentLights.LampEfficiencyPer100Lux = 3.75
                        'GPD (W/sq.m) = 3.75 * I   (where I is design illumination) (CIBSE LG7 - Office Lighting )
                        myZone.CurrentLights.LampGeneralPowerDensity = (3.75 * (myZone.CurrentLights.DesignIlluminance / 100))
                    Else
                        myZone.CurrentLights.LampEfficiencyPer100Lux = 5.2
                        'GPD (W/sq.m) = 5.2 * I   ( where I is design illumination) (CIBSE LG7 - Shops and Stores )
                        myZone.CurrentLights.LampGeneralPowerDensity = (5.2 * (myZone.CurrentLights.DesignIlluminance / 100))
                    End If

                    'Lighting Display Lamps Efficacy
                    If myActivityData.DisplayLighting > 0 Then
                        'Display Lighting 22 Lumens/W
                        myZone.CurrentLights.DisplayLightingLampEfficacy = 22
                    Else
                        'Display Lighting 0 Lumens/W
                        myZone.CurrentLights.DisplayLightingLampEfficacy = 0
                    End If

                    myZone.CurrentLights.DisplayLightingATS = False

                    myZone.IsCorridorCirculationArea = myActivityData.isCorridororCirculation
                    myZone.IsExternal = False

                    myZone.IsOfficeStorageSpace = myActivityData.isOfficeStorageSpace

                    ' Parasitic power stays 0 for manual (or no) control and is only calculated
                    ' for the photocell-dimming case set above.
                    If myZone.CurrentLights.DaylightControl = DaylightControlType.Manual Or myZone.CurrentLights.DaylightControl = DaylightControlType.None _
                            Then myZone.CurrentLights.ParasiticPower = 0 _
                        Else myZone.CurrentLights.ParasiticPower = CDbl(CalcNotionalParasiticPower(tbdZone.wallFloorAreaRatio, myIC.GetInternalGain.targetIlluminance, Country, myZone))

                    myZone.CurrentLights.PhotocellOnTimerClock = False

                    Dim localZo_calcOccupancy As Double

                    ' Occupancy is people density times floor area; for example 0.1 × 200 = 20,
                    ' and with a fresh-air rate of 10 FARmax is 200 and FARlower 120.
                    localZo_calcOccupancy = myActivityData.PeopleDensity * tbdZone.floorArea
                    'Fresh Air

                    myZone.FARmax = myIC.GetInternalGain.freshAirRate * localZo_calcOccupancy
                    'The lower limit of fresh air flow rate is taken as 60% of the maximum.
                    myZone.FARlower = myZone.FARmax * 0.6

                Else
                    'missing activity
                    If myIC.name <> "Unoccupied and Unconditioned" Then thread.ReportProgress(-1, myIC.name & " is not an NCM Internal Condition")
                End If

                'Calculate Radiant Loss
                myZone.HeatingEmitterRadiantProportion = myIC.GetHeatingEmitter.radiantProportion
            End If

            ' On any exception the message box is shown and the zone is not added. The partly
            ' filled zone, or Nothing if construction failed, is still returned to the caller.
            mySourceSet.Zones.Add(myZone)
        Catch ex As System.Exception
            MsgBox("Error: " + ex.Message, MsgBoxStyle.OkOnly, "Error")
        End Try

        ' LoadSourceData passes this return value straight to CalcSolarVars.
        NewSourceSetZone = myZone
    End Function

    ''' <summary>
    ''' Imports or updates the source set for sourceFile from tbdBuilding. Returns False when a
    ''' fatal condition is reported (a zone flagged by fixedConvectionCoefficient -4, an exception
    ''' in the zone pass, or an output zone outside every output group). bUpdateSS only changes the
    ''' wording of progress messages.
    ''' </summary>
    Public Function LoadSourceData(tbdDoc As TBD.TBDDocument, tbdBuilding As TBD.Building, sourceFile As String, bUpdateSS As Boolean,
                                   Optional thread As System.ComponentModel.BackgroundWorker = Nothing) As Boolean
        LoadSourceData = False
        ' Without a worker the zone warnings and the Catch below report to a stand-in one.
        If thread Is Nothing Then thread = New System.ComponentModel.BackgroundWorker With {.WorkerReportsProgress = True}

        Dim i As Integer
        Dim tbdBE As TBD.buildingElement
        Dim tbdZone As TBD.zone
        Dim myZone As Zone = Nothing
        Dim myBE As BuildingElement = Nothing
        Dim sTaskText As String
        If bUpdateSS = True Then
            sTaskText = "Updating"
        Else
            sTaskText = "Importing"
        End If
        'new set up starts here
        Dim mySourceSet As SourceSet = FindSourceSet(sourceFile, tbdDoc)

        ' The set takes the building's GUID on every load, so an existing set found by
        ' FindSourceSet is re-keyed to the current source.
        mySourceSet.GUID = tbdBuilding.GUID

        ' Must run before the element, zone and group passes, which set bRemove back to False on
        ' each item they find; the Check…bRemove calls then act on whatever is left flagged.
        Call SetbRemoveTrue(mySourceSet)
        '''BUILDING ELEMENT''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        If thread IsNot Nothing Then thread.ReportProgress(3, sTaskText & " Building Element Data...")
        'all bEs
        i = 0
        ' TBD collections are walked by index until GetBuildingElement returns Nothing; elements
        ' with a nonzero ghost value are skipped and so stay flagged for removal.
        While tbdBuilding.GetBuildingElement(i) IsNot Nothing
            tbdBE = tbdBuilding.GetBuildingElement(i)
            If tbdBE.ghost = 0 Then
                myBE = Nothing
                myBE = mySourceSet.BEByGUID(tbdBE.GUID)
                ' An element already in the set keeps its BEType; only its name, area and removal
                ' flag are refreshed.
                If myBE IsNot Nothing Then
                    myBE.Name = tbdBE.name
                    myBE.Area = CalcBESurfaceArea(tbdBE)
                    myBE.bRemove = False
                Else
                    myBE = New BuildingElement
                    myBE.GUID = tbdBE.GUID
                    myBE.Name = tbdBE.name
                    Dim beType As BuildingElementType = BuildingElementType.Unassigned
                    If tbdBE.BEType = 0 Then
                        ' With no type code in the source, the type is guessed from the name after
                        ' lowercasing and stripping spaces. Select Case True takes the first
                        ' matching case, so the order of the cases decides the result.
                        Dim sBEName As String = myBE.Name.ToLower().Replace(" ", "")
                        Select Case True
                            ' Any name containing "/" is treated only as an internal wall or
                            ' floor. For example "Ext Wall/Floor" gives InternalWalls, and a "/"
                            ' name with neither word stays Unassigned.
                            Case sBEName.Contains("/")
                                Select Case True
                                    Case sBEName.Contains("wall")
                                        beType = BuildingElementType.InternalWalls
                                    Case sBEName.Contains("floor")
                                        beType = BuildingElementType.InternalFloors
                                End Select
                            ' The window test comes before the rooflight test, so "Glazed Roof
                            ' Light" becomes "glazedrooflight", matches "glaz" then "roof", and
                            ' yields RoofWindows rather than Rooflights.
                            Case sBEName.Contains("win") Or sBEName.Contains("glaz")
                                Select Case True
                                    Case sBEName.Contains("int")
                                        beType = BuildingElementType.InternalWindows
                                    Case sBEName.Contains("roof")
                                        beType = BuildingElementType.RoofWindows
                                    Case sBEName.Contains("disp")
                                        beType = BuildingElementType.DisplayWindows
                                    Case Else
                                        beType = BuildingElementType.Windows
                                End Select
                            Case sBEName.Contains("door")
                                Select Case True
                                    Case sBEName.Contains("veh")
                                        beType = BuildingElementType.VehicleAccessDoors
                                    Case sBEName.Contains("ent")
                                        beType = BuildingElementType.HighUsageEntranceDoors
                                    Case Else
                                        beType = BuildingElementType.PedestrianDoors
                                End Select
                            Case sBEName.Contains("wall")
                                Select Case True
                                    Case sBEName.Contains("ext")
                                        beType = BuildingElementType.ExternalWalls
                                    Case sBEName.Contains("int")
                                        beType = BuildingElementType.InternalWalls
                                    Case sBEName.Contains("curt")
                                        beType = BuildingElementType.CurtainWalling
                                End Select
                            Case sBEName.Contains("ground") Or sBEName.Contains("upperfloor") Or sBEName.Contains("exposedfloor")
                                beType = BuildingElementType.ExposedAndGroundFloors
                            Case sBEName.Contains("light") And sBEName.Contains("roof")
                                beType = BuildingElementType.Rooflights
                            Case sBEName.Contains("roof") Or sBEName.Contains("ceiling")
                                beType = BuildingElementType.Roof
                        End Select
                    Else
                        ' Nonzero source type codes are mapped directly; any code not listed
                        ' leaves the element Unassigned.
                        Select Case tbdBE.BEType
                            Case 16
                                beType = BuildingElementType.CurtainWalling
                            Case 7, 11, 19
                                beType = BuildingElementType.ExposedAndGroundFloors
                            Case 2, 6
                                beType = BuildingElementType.ExternalWalls
                            Case 4, 9, 10
                                beType = BuildingElementType.InternalFloors
                            Case 1
                                beType = BuildingElementType.InternalWalls
                            Case 14
                                beType = BuildingElementType.PedestrianDoors
                            Case 3
                                beType = BuildingElementType.Roof
                            Case 13
                                beType = BuildingElementType.Rooflights
                            Case 20
                                beType = BuildingElementType.VehicleAccessDoors
                            Case 12
                                beType = BuildingElementType.Windows
                        End Select
                    End If
                    ' A notice is sent only when the resolved type is nonzero.
                    If beType <> 0 AndAlso thread IsNot Nothing Then thread.ReportProgress(-3, myBE.Name & " element type detected.")
                    myBE.BEType = beType
                    myBE.bRemove = False
                    myBE.Area = CalcBESurfaceArea(tbdBE)
                    mySourceSet.BuildingElements.Add(myBE)
                End If
            End If
            i = i + 1
        End While

        ' For each element ending "-horiz-fin" or "-vert-fin", the suffix is removed to get a base
        ' name. The fin is then flagged for removal, together with the first other element in list
        ' order that starts with that base and ends "-frame". For example, "W1-horiz-fin" also
        ' flags "W1-frame".
        For Each be As BuildingElement In mySourceSet.BuildingElements
            If be.Name.EndsWith("-fin") Then
                'This is an EE4 window with fins. Only import the actual window, not the fins
                Dim sName As String
                If be.Name.EndsWith("-horiz-fin") Then
                    sName = be.Name.Replace("-horiz-fin", "")
                ElseIf be.Name.EndsWith("-vert-fin") Then
                    sName = be.Name.Replace("-vert-fin", "")
                Else
                    Continue For
                End If
                be.bRemove = True
                For Each subBE As BuildingElement In mySourceSet.BuildingElements
                    ' The "subBE IsNot be" test stops a fin from matching itself; Exit For limits
                    ' removal to a single frame per fin.
                    If subBE.Name.StartsWith(sName) AndAlso subBE IsNot be AndAlso subBE.Name.EndsWith("-frame") Then
                        subBE.bRemove = True
                        Exit For
                    End If
                Next
            End If
        Next
        Call CheckBEbRemove(mySourceSet)

        ' Zones in every source set of the building are flagged, not only this one, while only
        ' this set is swept by CheckZonebRemove after the zone pass.
        For Each SS As SourceSet In SourceSets
            For Each z As Zone In SS.Zones
                z.bRemove = True
            Next
        Next
        '''ZONE'''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        If thread IsNot Nothing Then thread.ReportProgress(4, sTaskText & " Zone Data...")

        Dim dayTypeCol As New List(Of TBD.dayType)

        'Build daytype collection from calendar in source
        For doyIndex As Integer = 1 To 365
            ' Days 1 to 365 of the calendar are scanned and each day type is kept once, in
            ' first-seen order. GetNCMIC compares each internal condition against this list.
            Dim myDay As TBD.day = tbdBuilding.GetCalendar.days(doyIndex)
            If Not dayTypeCol.Contains(myDay.dayType) _
                Then dayTypeCol.Add(myDay.dayType)
        Next

        i = 0
        Try
            While tbdBuilding.GetZone(i) IsNot Nothing
                tbdZone = tbdBuilding.GetZone(i)
                ' A rejected zone gets one notice from the first matching branch. These branches
                ' test the same conditions as ZoneOKToImport in a similar order, so a change there
                ' should be mirrored here.
                If Not ZoneOKToImport(tbdZone) Then
                    If Not tbdZone.output Then
                        If tbdZone.facadeLength = -1 Then
                            thread.ReportProgress(-3, "External zone " & tbdZone.name & " is not output.")
                        Else
                            thread.ReportProgress(-3, tbdZone.name & " is not output.")
                        End If
                    ElseIf tbdZone.GetIC(0) Is Nothing Then
                        If tbdZone.facadeLength <> -1 AndAlso tbdZone.fixedConvectionCoefficient <> -4 Then
                            thread.ReportProgress(-3, tbdZone.name & " has no internal condition.")
                        End If
                    ElseIf tbdZone.facadeLength = -1 AndAlso tbdZone.GetIC(0) IsNot Nothing Then
                        thread.ReportProgress(-3, "External zone " & tbdZone.name & " has an internal condition assigned to it.")
                    ElseIf tbdZone.GetIC(0).name.Contains("4.1.4") Or tbdZone.GetIC(0).name.Contains("3.5") Then
                        thread.ReportProgress(-3, String.Format("{0} is not using a v5.2. NCM activity. 2013 calculations require v5.2. NCM activities.", tbdZone.name))
                    Else
                        thread.ReportProgress(-3, tbdZone.name & " has an internal condition which is not used for PartL2/EPC.")
                    End If
                    ' A zone with fixedConvectionCoefficient -4 ends the whole load with False,
                    ' after whichever notice was sent above.
                    If tbdZone.fixedConvectionCoefficient = -4 Then
                        thread.ReportProgress(-2, "Found PCM zone in source TBD """ & tbdZone.name & """.")
                        Return False
                    End If
                    i = i + 1
                Else
                    ' Accepted zones are refreshed in place when their GUID is already in the set,
                    ' otherwise created; both paths leave bRemove False.
                    If tbdZone.facadeLength = -1 AndAlso tbdZone.GetIC(0) IsNot Nothing Then
                        thread.ReportProgress(-3, "External zone " & tbdZone.name & " has an internal condition assigned to it.")
                    End If
                    myZone = Nothing
                    myZone = mySourceSet.ZoneByGUID(tbdZone.GUID)
                    If myZone IsNot Nothing Then
                        UpdateSourceSetZone(mySourceSet, myZone, tbdZone, tbdBuilding, dayTypeCol, thread)
                    Else
                        myZone = NewSourceSetZone(mySourceSet, tbdZone, tbdBuilding, dayTypeCol, thread)
                    End If
                    ' Runs for both new and updated zones, after their settings are in place.
                    CalcSolarVars(myZone, tbdZone)
                    i = i + 1
                End If
            End While
        Catch ex As System.Exception
            ' Any exception in the zone pass reports the index of the zone being read and aborts;
            ' NewSourceSetZone's own errors are caught inside it and do not reach here.
            thread.ReportProgress(-2, "Failed on zone " & i.ToString())
            Return False
        End Try

        Call CheckZonebRemove(mySourceSet)
        'ZONEGROUP''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        If thread IsNot Nothing Then thread.ReportProgress(5, sTaskText & " Zonegroup Data...")

        'build a dictionary for ease

        Dim myZoneDict As Dictionary(Of String, Zone) = mySourceSet.Zones.ToDictionary(Function(z) z.GUID)

        ' The dictionary built above is keyed by zone GUID, so duplicate GUIDs in the set make
        ' ToDictionary throw outside any Try. The output-group count is rebuilt from zero on every
        ' load.
        mySourceSet.NumberOutputGroups = 0
        i = 0
        Dim tbdZoneGroup As TBD.ZoneGroup
        While tbdBuilding.GetZoneGroup(i) IsNot Nothing
            tbdZoneGroup = tbdBuilding.GetZoneGroup(i)
            Dim myZoneGroup As ZoneGroup = Nothing

            myZoneGroup = mySourceSet.ZoneGroupByName(tbdZoneGroup.name)

            ' An existing group is refreshed only when the source group still has a zone; an empty
            ' source group leaves it flagged for removal.
            If myZoneGroup IsNot Nothing Then
                'ie an update
                'did a zone group exist in the source file??
                If tbdZoneGroup.GetZone(0) IsNot Nothing Then
                    myZoneGroup.bRemove = False
                    myZoneGroup.ZoneGroupType = tbdZoneGroup.type
                    If myZoneGroup.ZoneGroupType = 2 Then mySourceSet.NumberOutputGroups += 1

                    ' Membership is rebuilt from scratch; zones not in this set's dictionary, for
                    ' example rejected ones, are silently left out.
                    myZoneGroup.Zones.Clear()
                    'zone group in model exists in source dataset - update
                    Dim j As Integer = 0
                    While tbdZoneGroup.GetZone(j) IsNot Nothing
                        If myZoneDict.ContainsKey(tbdZoneGroup.GetZone(j).GUID) Then
                            myZone = myZoneDict.Item(tbdZoneGroup.GetZone(j).GUID)
                            If myZone IsNot Nothing Then myZoneGroup.Zones.Add(myZone)
                        End If
                        j = j + 1
                    End While
                End If

            ElseIf tbdZoneGroup.GetZone(0) IsNot Nothing Then
                'ie its new. no overwrite warning
                myZoneGroup = New ZoneGroup
                myZoneGroup.Name = tbdZoneGroup.name
                myZoneGroup.ZoneGroupType = tbdZoneGroup.type
                If myZoneGroup.ZoneGroupType = 2 Then mySourceSet.NumberOutputGroups += 1
                mySourceSet.ZoneGroups.Add(myZoneGroup)

                Dim j As Integer = 0
                While tbdZoneGroup.GetZone(j) IsNot Nothing
                    tbdZone = tbdZoneGroup.GetZone(j)

                    ' In a single-line If both statements after Then belong to it, so the index is
                    ' advanced and the loop continued only for rejected zones.
                    If Not ZoneOKToImport(tbdZone) Then _
                        j = j + 1 : Continue While

                    ' Zones passing ZoneOKToImport were added to the set in the zone pass, so
                    ' their GUID is expected in the dictionary here.
                    myZone = myZoneDict.Item(tbdZone.GUID)
                    If myZone IsNot Nothing Then
                        myZoneGroup.Zones.Add(myZone)
                    End If
                    j = j + 1
                End While
            End If

            i = i + 1

        End While

        'Every output zone must belong to an output group
        If mySourceSet.NumberOutputGroups > 0 Then
            ' Runs only when at least one group of type 2 was counted. Each zone marked output
            ' must then belong to a type-2 group, or the load stops with False.
            i = 0
            Dim tempZoneGroup As TBD.ZoneGroup
            Dim bFound As Boolean
            Dim j As Integer
            ' The index is advanced on every path, including the non-output branch, so the loop
            ' ends when GetZone returns Nothing.
            While tbdDoc.Building.GetZone(i) IsNot Nothing
                tbdZone = tbdDoc.Building.GetZone(i)
                If Not tbdZone.output Then
                    i += 1
                Else
                    bFound = False
                    For j = 0 To tbdZone.GetZoneGroupCount - 1
                        tempZoneGroup = tbdZone.GetZoneGroup(j)
                        If tempZoneGroup IsNot Nothing Then
                            If tempZoneGroup.type = 2 Then
                                bFound = True
                                Exit For
                            End If
                        End If
                    Next
                    If bFound = False Then
                        If thread IsNot Nothing Then thread.ReportProgress(-2, tbdZone.name & " is output but is not a member of an output group. Cannot proceed.")
                        Return False

                    Else
                        i += 1
                    End If
                End If
            End While
        End If

        Call CheckZGbRemove(mySourceSet)

        If thread IsNot Nothing Then thread.ReportProgress(6, "Calculating Daylight Factors...")
        Call CalcDF(tbdBuilding, BuildFileType.Design, mySourceSet)

        If thread IsNot Nothing Then thread.ReportProgress(7, "Verifying Data...")
        ' This test runs before GetExternalZoneFlag below, so it sees the flags as they stood on
        ' entry. GetExternalZoneFlag sets both back to True when any zone has facadeLength -1.
        If mySourceSet.HasExternalZones = True Then
            If mySourceSet.NotionalT3D.FilePath = mySourceSet.SourceT3D.FilePath Then
                mySourceSet.ReExport = False
                mySourceSet.HasExternalZones = False
            End If
        End If

        ' GetExternalZoneFlag also sets IsExternal on every zone of the set whose GUID matches a
        ' source zone.
        If GetExternalZoneFlag(tbdBuilding, tbdDoc, mySourceSet) = False Then Return True

        GetShadingInfo(tbdBuilding, mySourceSet)

        ' Air-permeability alignment runs last, after all zones and their ActivityID values are
        ' final.
        Call CheckZonesAirPermConsistentByIC(mySourceSet)

        LoadSourceData = True
    End Function

    ''' <summary>
    ''' Checks all the zones in each activity to be the same air permeability value
    ''' </summary>
    ''' <param name="mySourceSet"></param>
    Public Sub CheckZonesAirPermConsistentByIC(ByVal mySourceSet As SourceSet)
        ' Despite the summary, this overwrites values: zones are grouped by ActivityID in list
        ' order, and every zone after the first in a group takes the first zone's AirPermeability.
        Dim dictActivities As Dictionary(Of Integer, List(Of Zone))
        dictActivities = New Dictionary(Of Integer, List(Of Zone))

        Dim colOfZones As List(Of Zone)
        For Each z As Zone In mySourceSet.Zones

            If dictActivities.ContainsKey(z.ActivityID) Then

                'add to current collection
                colOfZones = dictActivities.Item(z.ActivityID)
                colOfZones.Add(z)

            Else

                colOfZones = New List(Of Zone)
                colOfZones.Add(z)

                'add new collection
                dictActivities.Add(z.ActivityID, colOfZones)

            End If
        Next

        Dim colOfKeys = New List(Of Integer)(dictActivities.Keys)
        Dim aperm As Single
        Dim firstZone As Boolean

        ' Keys are copied to a list before the loop, and only the zones inside each list change,
        ' never the dictionary itself.
        For Each key As Integer In colOfKeys
            'get list
            colOfZones = dictActivities.Item(key)

            aperm = 0
            firstZone = True

            'loop through and set to aperm
            For Each z As Zone In colOfZones
                If firstZone Then
                    aperm = z.AirPermeability
                    firstZone = False
                Else
                    ' Example: zones A (5), B (7) and C (5) share an activity, so B is set to 5
                    ' and A and C are unchanged.
                    If z.AirPermeability <> aperm Then z.AirPermeability = aperm
                End If
            Next
        Next

    End Sub

    ''' <summary>
    ''' A zone is importable only when it is output, has a first internal condition whose activity
    ''' is known and in NCM, the condition name lacks "4.1.4" and "3.5", and
    ''' fixedConvectionCoefficient is not -4.
    ''' </summary>
    Private Function ZoneOKToImport(ByVal tbdZone As TBD.zone) As Boolean
        If Not tbdZone.output Then Return False
        Dim tbdIC As TBD.InternalCondition
        ' Only the first condition is checked here, while NewSourceSetZone takes the last one
        ' returned by GetNCMIC.
        tbdIC = tbdZone.GetIC(0)
        If tbdIC Is Nothing Then Return False
        Dim myActivityData As HelperClasses.ActivityData = Project.ActivityLookupv5_2(tbdIC.GetInternalGain.activityID)
        If myActivityData Is Nothing OrElse myActivityData.isNotinNCM Then Return False
        If tbdIC.name.Contains("4.1.4") OrElse tbdIC.name.Contains("3.5") Then Return False
        If tbdZone.fixedConvectionCoefficient = -4 Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Sets ShadowStepSize to the gap between the two smallest shade-day values after any -1
    ''' entries, or 0 when there is none. The returned array is read at indices 1 to 365.
    ''' </summary>
    Public Sub GetShadingInfo(ByVal tbdBuilding As TBD.Building, ByVal mySourceSet As SourceSet)

        Dim i As Integer, j As Integer
        Dim ShadeDays As Object
        ShadeDays = tbdBuilding.GetShadeDays

        'Reorder array in ascending order to avoid problems with alternative orderings
        Dim tmp As Long
        ' Bubble sort into ascending order. Each pass moves the largest remaining value to the
        ' end, and the inner bound shrinks by one each time.
        For i = 1 To 365
            For j = 1 To 365 - i
                If ShadeDays(j + 1) < ShadeDays(j) Then
                    tmp = ShadeDays(j)
                    ShadeDays(j) = ShadeDays(j + 1)
                    ShadeDays(j + 1) = tmp
                End If
            Next
        Next

        ' Example: sorted values -1, -1, …, 10, 20, 30 give a step of 20 − 10 = 10; all -1, or a
        ' single value only at index 365, leave the step 0.
        For i = 1 To 365
            If Not ShadeDays(i) = -1 AndAlso i + 1 < 366 Then
                mySourceSet.ShadowStepSize = (ShadeDays(i + 1) - ShadeDays(i))
                Exit For
            Else
                mySourceSet.ShadowStepSize = 0
            End If
        Next

    End Sub

    ''' <summary>
    ''' Scans every source zone. Zones with facadeLength -1 switch on HasExternalZones and ReExport
    ''' and mark the matching set zone external. Other zones mark their match non-external. The
    ''' flags are never switched off here.
    ''' </summary>
    Public Function GetExternalZoneFlag(tbdBuilding As TBD.Building, tbdDoc As TBD.TBDDocument, mySourceSet As SourceSet) As Boolean

        Dim bFail As Boolean = True
        Dim i As Integer
        While tbdBuilding.GetZone(i) IsNot Nothing
            Dim myZone As TBD.zone = tbdBuilding.GetZone(i)
            'The facadeLength attribute of an external zone is equal to -1 in the TBD file
            If Not myZone.GUID = "" Then
                If myZone.facadeLength = -1 Then
                    mySourceSet.HasExternalZones = True
                    mySourceSet.ReExport = True
                    Dim sourceSetZone As Zone = mySourceSet.ZoneByGUID(myZone.GUID)
                    If sourceSetZone IsNot Nothing Then sourceSetZone.IsExternal = True
                Else
                    Dim sourceSetZone As Zone = mySourceSet.ZoneByGUID(myZone.GUID)
                    If sourceSetZone IsNot Nothing Then sourceSetZone.IsExternal = False
                End If
            End If
            i += 1

        End While
        Return bFail
    End Function

    ''' <summary>
    ''' Returns the last internal condition in the zone, or Nothing if it has none. An IC is given
    ''' every calendar day type when the number of its day types found in dayTypeCol differs from
    ''' dayTypeCol.Count.
    ''' </summary>
    Public Function GetNCMIC(ByVal myBuilding As TBD.Building, ByVal myZone As TBD.zone, ByVal dayTypeCol As List(Of TBD.dayType),
                             ByVal thread As System.ComponentModel.BackgroundWorker) As TBD.InternalCondition

        ' i starts at 0 because Integer locals default to zero.
        Dim i As Integer

        GetNCMIC = Nothing

        Dim myIC As TBD.InternalCondition
        Dim myDayType As TBD.dayType
        'loop thru all the internal conditions in the zone
        While myZone.GetIC(i) IsNot Nothing
            myIC = myZone.GetIC(i)

            'Check the TBD ic covers all days
            Dim icDaytypeCount As Integer = 0
            Dim j As Integer = 0
            While myIC.GetDayType(j) IsNot Nothing

                myDayType = myIC.GetDayType(j)
                If dayTypeCol.Contains(myDayType) Then icDaytypeCount = icDaytypeCount + 1
                j = j + 1
            End While

            ' Example: the calendar holds three day types and the condition covers two of them, so
            ' the count is 2 ≠ 3 and all three are set on it. A condition already holding all
            ' three is left untouched.
            If icDaytypeCount <> dayTypeCol.Count Then
                If thread IsNot Nothing Then thread.ReportProgress(-3, myIC.name & " is missing some daytypes; resolving.")
                ' Setting bSavePostImport records that the TBD document was changed during import.
                bSavePostImport = True

                For Each myDayType In dayTypeCol
                    myIC.SetDayType(myDayType, True)
                Next
            End If

            GetNCMIC = myIC
            i = i + 1

        End While

        Return GetNCMIC

    End Function


#End Region

End Class

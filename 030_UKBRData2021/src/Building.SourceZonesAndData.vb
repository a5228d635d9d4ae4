' Imports a TBD building model into this Building's matching source set by matching building
' elements and zones by GUID and zone groups by name, updating entries that already exist,
' creating those that don't, and flagging everything else for removal. LoadSourceData drives the
' import in a fixed order: building elements, then zones (through UpdateSourceSetZone or
' NewSourceSetZone, both of which use GetNCMIC and CalculateFreshAirRates), then zone groups, then
' daylight, external-zone and shading steps. The bRemove flags are the shared state: they are set
' true before a pass, cleared for each item that is found again, and then passed to the
' Check*bRemove helpers. Warnings and failures are sent through the BackgroundWorker as negative
' progress values, while positive values mark the import stages.
Imports TBD
Imports System.ComponentModel
Imports TPDx2021

Partial Public Class Building
    Implements IXmlSerialise


    ''' <summary>
    ''' Refreshes an existing zone from its TBD zone. When the NCM activity is unchanged, the user's
    ''' lighting settings are kept and only gaps are filled. When the activity has changed, the
    ''' lighting settings are reset to the same defaults NewSourceSetZone applies. Errors are shown
    ''' in a message box and swallowed, so the caller carries on with a partly updated zone.
    ''' </summary>
    Sub UpdateSourceSetZone(ByRef mySourceSet As SourceSet, ByRef myZone As Zone,
                            tbdZone As TBD.zone,
                            tbdBuilding As TBD.Building,
                            dayTypes As List(Of dayType),
                            thread As BackgroundWorker)
        Try
            myZone.Name = tbdZone.name
            myZone.Area = tbdZone.floorArea
            myZone.Volume = tbdZone.volume
            myZone.WallFloorAreaRatio = tbdZone.wallFloorAreaRatio
            myZone.bRemove = False
            ' Each imported zone, whether updated or new, adds its volume to the running total.
            mySourceSet.TotalVolume += tbdZone.volume

            myZone.CurrentLights.UserDaylightFactor = tbdZone.daylightFactor
            ' The single-line If applies both statements after Else, so a factor of zero or less
            ' is stored as 0 with the flag off. For example, -1 becomes 0 and bUserDaylightFactor
            ' becomes False.
            If myZone.CurrentLights.UserDaylightFactor > 0 Then myZone.CurrentLights.bUserDaylightFactor = True Else myZone.CurrentLights.UserDaylightFactor = 0 : myZone.CurrentLights.bUserDaylightFactor = False

            Dim tbdIC As TBD.InternalCondition = Nothing
            ' When no internal condition comes back, all activity and lighting fields keep their
            ' previous values and only the geometry above is refreshed.
            tbdIC = GetNCMIC(tbdBuilding, tbdZone, dayTypes, thread)

            Dim zActivityData As HelperClasses.ActivityData = Nothing
            If tbdIC IsNot Nothing Then
                zActivityData = Project.ActivityLookupv2021(tbdIC.GetInternalGain.activityID)


                If zActivityData Is Nothing Then
                    ' The "Unoccupied and Unconditioned" condition is skipped without a message.
                    ' Exiting here leaves the activity data and HeatingEmitterRadiantProportion
                    ' from the previous import in place.
                    If tbdIC.name <> "Unoccupied and Unconditioned" Then
                        thread.ReportProgress(-2, tbdIC.name & " is not an NCM Internal Condition")
                    End If
                    Exit Sub
                End If


                ' The activity is the same as last time, so user edits to lighting such as APD,
                ' daylight control and lamp efficacy are kept, and only the NCM-driven values are
                ' refreshed.
                If myZone.ActivityID = tbdIC.GetInternalGain.activityID Then
                    myZone.TopLitSideLit = zActivityData.TopLitSideLit
                    myZone.dhw = tbdIC.GetInternalGain.domesticHotWater
                    myZone.IsCorridorCirculationArea = zActivityData.isCorridororCirculation
                    myZone.IsOfficeStorageSpace = zActivityData.isOfficeStorageSpace
                    myZone.CurrentLights.NCMTargetIlluminance = tbdIC.GetInternalGain.targetIlluminance
                    myZone.CurrentLights.NCMMaxIlluminance = zActivityData.LightingLuxMax
                    myZone.CurrentLights.NCMMinIlluminance = zActivityData.LightingLuxMin
                    ' The design illuminance is seeded from the NCM target only when it has never
                    ' been set, so a user-entered value survives.
                    If myZone.CurrentLights.DesignIlluminance = 0 Then myZone.CurrentLights.DesignIlluminance = myZone.CurrentLights.NCMTargetIlluminance
                    CalculateFreshAirRates(myZone, tbdZone, tbdIC, zActivityData)


                    ' Activities without display lighting force the efficacy to 0. Otherwise a
                    ' stored value is kept, and only an unset value gets the default. For example,
                    ' a stored 0 with DisplayLighting 10 becomes 95.
                    If zActivityData.DisplayLighting <= 0 Then
                        myZone.CurrentLights.DisplayLightingLampEfficacy = 0
                    ElseIf myZone.CurrentLights.DisplayLightingLampEfficacy <= 0 Then
                        myZone.CurrentLights.DisplayLightingLampEfficacy = 95
                    End If

                    ' Any non-zero intSolarGainCheck turns the solar gain check on.
                    If zActivityData.intSolarGainCheck = 0 Then myZone.bSolarGainCheck = False Else myZone.bSolarGainCheck = True


                Else
                    ' The activity has changed, so every lighting setting is rebuilt from
                    ' defaults, exactly as for a newly created zone.
                    myZone.ActivityID = tbdIC.GetInternalGain.activityID
                    myZone.dhw = tbdIC.GetInternalGain.domesticHotWater
                    myZone.TopLitSideLit = zActivityData.TopLitSideLit
                    ' Roof-lit zones get a back-space sensor, which below lets photocell dimming
                    ' go down to 0% instead of 50%.
                    If myZone.TopLitSideLit = LitType.Roof_Lit Then
                        myZone.CurrentLights.bBackSpaceSensor = True
                    Else
                        myZone.CurrentLights.bBackSpaceSensor = False
                    End If

                    myZone.CurrentLights.APD = APDType.ManualOnOff
                    myZone.CurrentLights.AreaCutOff = 30

                    If zActivityData.intSolarGainCheck = 0 Then myZone.bSolarGainCheck = False Else myZone.bSolarGainCheck = True
                    myZone.CurrentLights.NCMTargetIlluminance = tbdIC.GetInternalGain.targetIlluminance
                    myZone.CurrentLights.NCMMaxIlluminance = zActivityData.LightingLuxMax
                    myZone.CurrentLights.NCMMinIlluminance = zActivityData.LightingLuxMin
                    myZone.CurrentLights.DesignIlluminance = tbdIC.GetInternalGain.targetIlluminance
                    myZone.CurrentLights.bConstantIlluminanceControl = False
                    If zActivityData.bDimming Then
                        myZone.CurrentLights.DaylightControl = DaylightControlType.PhotocellDimming
                        If myZone.CurrentLights.bBackSpaceSensor Then
                            myZone.CurrentLights.MinimumPercentage = 0
                        Else
                            myZone.CurrentLights.MinimumPercentage = 50
                        End If

                    Else
                        myZone.CurrentLights.DaylightControl = DaylightControlType.Manual
                    End If
                    myZone.CurrentLights.bEfficacyLightingFunc = True
                    myZone.CurrentLights.LampType = ZoneLampType.UserDefined
                    myZone.CurrentLights.LampEfficacy = 95

                    If zActivityData.isOfficeStorageSpace Then
                        ' The general power density is the per-100-lux figure times the design
                        ' illuminance over 100. At 300 lux, an office storage space gives 3.75 × 3
                        ' = 11.25, and any other space gives 5.2 × 3 = 15.6.
                        myZone.CurrentLights.LampEfficiencyPer100Lux = 3.75
                        myZone.CurrentLights.LampGeneralPowerDensity = 3.75 * (myZone.CurrentLights.DesignIlluminance / 100)
                    Else
                        myZone.CurrentLights.LampEfficiencyPer100Lux = 5.2
                        myZone.CurrentLights.LampGeneralPowerDensity = 5.2 * (myZone.CurrentLights.DesignIlluminance / 100)
                    End If

                    If zActivityData.DisplayLighting > 0 Then
                        myZone.CurrentLights.DisplayLightingLampEfficacy = 95
                    Else
                        myZone.CurrentLights.DisplayLightingLampEfficacy = 0
                    End If
                    myZone.CurrentLights.DisplayLightingATS = False
                    myZone.IsCorridorCirculationArea = zActivityData.isCorridororCirculation
                    myZone.IsExternal = False
                    myZone.IsOfficeStorageSpace = zActivityData.isOfficeStorageSpace
                    ' APD has just been set to ManualOnOff and DaylightControl to either
                    ' PhotocellDimming or Manual. So this gives 0 for Manual control and 0.1 for
                    ' photocell dimming.
                    If myZone.CurrentLights.DaylightControl = DaylightControlType.None Or ((myZone.CurrentLights.DaylightControl = DaylightControlType.Manual) AndAlso (myZone.CurrentLights.APD = APDType.ManualOnOff)) Then
                        myZone.CurrentLights.ParasiticPower = 0
                    Else
                        myZone.CurrentLights.ParasiticPower = 0.1
                    End If
                    myZone.CurrentLights.PhotocellOnTimerClock = False
                    CalculateFreshAirRates(myZone, tbdZone, tbdIC, zActivityData)

                End If
                ' Both activity branches reach this line, so the emitter's radiant proportion is
                ' refreshed whenever the activity was found.
                myZone.HeatingEmitterRadiantProportion = tbdIC.GetHeatingEmitter.radiantProportion
            End If
        Catch ex As Exception
            ' The exception is reported but not rethrown, and LoadSourceData goes on to
            ' CalcSolarVars for this zone.
            MsgBox("Error: " & ex.Message, MsgBoxStyle.OkOnly, "Error")
            Exit Sub
        End Try
    End Sub
    ''' <summary>
    ''' Sets the maximum and minimum fresh-air rates. The local value named floorArea is
    ''' PeopleDensity times the zone's floor area, and FARmax is the gain's freshAirRate times that
    ''' value. For example, a density of 0.1 over 200 gives 20, and a rate of 10 gives FARmax 200.
    ''' With a minimum occupancy factor of 0.5, FARmin is 100.
    ''' </summary>
    Private Shared Sub CalculateFreshAirRates(ByRef myZone As Zone, tbdZone As TBD.zone, tbdIC As TBD.InternalCondition, actData As HelperClasses.ActivityData)

        Dim floorArea As Double = actData.PeopleDensity * tbdZone.floorArea
        ' The factor comes from the full year of hourly values of the gain's occupancy-rate
        ' profile.
        Dim minimumOccupancyFactor As Double = MinOccCalcs.CalculateMinOccupancyFactor(tbdIC.GetInternalGain.GetProfile(TBD.ProfilePurposes.occupancyRate).GetYearlyValues())
        myZone.FARmax = tbdIC.GetInternalGain.freshAirRate * floorArea
        myZone.FARmin = tbdIC.GetInternalGain.freshAirRate * floorArea * minimumOccupancyFactor
    End Sub

    ''' <summary>
    ''' Builds a new zone from a TBD zone using the same defaults as the activity-changed branch of
    ''' UpdateSourceSetZone. The zone is added to the source set even when it has no internal
    ''' condition or its activity isn't recognised. If an exception occurs before the Add, the zone
    ''' is returned but not added, or Nothing is returned if construction itself failed.
    ''' </summary>
    Function NewSourceSetZone(ByRef mySourceSet As SourceSet, tbdZone As TBD.zone, tbdBuilding As TBD.Building, dayTypes As List(Of dayType), thread As BackgroundWorker) As Zone
        Dim myZone As Zone = Nothing
        Try
            myZone = New Zone

            ' Unlike the update path, the GUID is copied here because it is the key that later
            ' imports use to find this zone with ZoneByGUID.
            myZone.GUID = tbdZone.GUID
            myZone.Name = tbdZone.name
            myZone.Area = tbdZone.floorArea
            myZone.Volume = tbdZone.volume
            myZone.WallFloorAreaRatio = tbdZone.wallFloorAreaRatio
            myZone.bRemove = False
            mySourceSet.TotalVolume += tbdZone.volume

            myZone.CurrentLights.UserDaylightFactor = tbdZone.daylightFactor
            If myZone.CurrentLights.UserDaylightFactor > 0 Then myZone.CurrentLights.bUserDaylightFactor = True Else myZone.CurrentLights.UserDaylightFactor = 0 : myZone.CurrentLights.bUserDaylightFactor = False


            Dim tbdIC As TBD.InternalCondition = Nothing
            tbdIC = GetNCMIC(tbdBuilding, tbdZone, dayTypes, thread)
            If tbdIC IsNot Nothing Then
                myZone.ActivityID = tbdIC.GetInternalGain.activityID
                myZone.dhw = tbdIC.GetInternalGain.domesticHotWater

                Dim zActivityData As HelperClasses.ActivityData = Nothing
                ' The activity ID is stored before the lookup, so an unrecognised activity still
                ' leaves its ID on the zone.
                zActivityData = Project.ActivityLookupv2021(myZone.ActivityID)

                If zActivityData IsNot Nothing Then

                    myZone.TopLitSideLit = zActivityData.TopLitSideLit

                    If myZone.TopLitSideLit = LitType.Roof_Lit Then
                        myZone.CurrentLights.bBackSpaceSensor = True
                    Else
                        myZone.CurrentLights.bBackSpaceSensor = False
                    End If

                    myZone.CurrentLights.APD = APDType.ManualOnOff
                    myZone.CurrentLights.AreaCutOff = 30
                    If zActivityData.intSolarGainCheck = 0 Then
                        myZone.bSolarGainCheck = False
                    Else
                        myZone.bSolarGainCheck = True
                    End If
                    myZone.CurrentLights.NCMTargetIlluminance = tbdIC.GetInternalGain.targetIlluminance
                    myZone.CurrentLights.NCMMaxIlluminance = zActivityData.LightingLuxMax
                    myZone.CurrentLights.NCMMinIlluminance = zActivityData.LightingLuxMin
                    myZone.CurrentLights.DesignIlluminance = myZone.CurrentLights.NCMTargetIlluminance
                    If zActivityData.bDimming Then
                        myZone.CurrentLights.DaylightControl = DaylightControlType.PhotocellDimming
                        If myZone.CurrentLights.bBackSpaceSensor Then
                            myZone.CurrentLights.MinimumPercentage = 0
                        Else
                            myZone.CurrentLights.MinimumPercentage = 50
                        End If

                    Else
                        myZone.CurrentLights.DaylightControl = DaylightControlType.Manual
                    End If
                    myZone.CurrentLights.bEfficacyLightingFunc = True
                    myZone.CurrentLights.LampType = ZoneLampType.UserDefined
                    myZone.CurrentLights.LampEfficacy = 95

                    If zActivityData.isOfficeStorageSpace Then
                        myZone.CurrentLights.LampEfficiencyPer100Lux = 3.75
                        myZone.CurrentLights.LampGeneralPowerDensity = 3.75 * (myZone.CurrentLights.DesignIlluminance / 100)
                    Else
                        myZone.CurrentLights.LampEfficiencyPer100Lux = 5.2
                        myZone.CurrentLights.LampGeneralPowerDensity = 5.2 * (myZone.CurrentLights.DesignIlluminance / 100)
                    End If

                    If zActivityData.DisplayLighting > 0 Then
                        myZone.CurrentLights.DisplayLightingLampEfficacy = 95
                    Else
                        myZone.CurrentLights.DisplayLightingLampEfficacy = 0
                    End If
                    myZone.CurrentLights.DisplayLightingATS = False
                    myZone.IsCorridorCirculationArea = zActivityData.isCorridororCirculation
                    myZone.IsExternal = False
                    myZone.IsOfficeStorageSpace = zActivityData.isOfficeStorageSpace
                    If myZone.CurrentLights.DaylightControl = DaylightControlType.None Or ((myZone.CurrentLights.DaylightControl = DaylightControlType.Manual) AndAlso (myZone.CurrentLights.APD = APDType.ManualOnOff)) Then
                        myZone.CurrentLights.ParasiticPower = 0
                    Else
                        myZone.CurrentLights.ParasiticPower = 0.1
                    End If
                    myZone.CurrentLights.PhotocellOnTimerClock = False

                    CalculateFreshAirRates(myZone, tbdZone, tbdIC, zActivityData)


                ElseIf tbdIC.name <> "Unoccupied and Unconditioned" Then
                    ' Unlike the update path, an unrecognised condition is only a -1 warning here.
                    ' The zone keeps its defaults and is still added.
                    thread.ReportProgress(-1, tbdIC.name & " is not an NCM Internal Condition")
                End If

                ' This runs even when the activity lookup failed, unlike UpdateSourceSetZone,
                ' which exits before this step.
                myZone.HeatingEmitterRadiantProportion = tbdIC.GetHeatingEmitter.radiantProportion

            End If


            ' The zone is appended only on the success path, after all its fields are set.
            mySourceSet.Zones.Add(myZone)
        Catch ex As Exception
            MsgBox("Error: " & ex.Message, MsgBoxStyle.OkOnly, "Error")
        End Try
        Return myZone
    End Function

    ''' <summary>
    ''' Runs the whole import and returns False on a PCM zone, a CalcSolarVars failure, an exception
    ''' in the zone loop, or an output zone outside every output group. Otherwise it returns True.
    ''' bUpdateSS only changes the wording of the progress messages.
    ''' </summary>
    Public Function LoadSourceData(tbdDoc As TBDDocument, tbdBuilding As TBD.Building, sourceFile As String, bUpdateSS As Boolean, Optional thread As BackgroundWorker = Nothing) As Boolean
        ' A local worker is created when none is given, so every later ReportProgress call has a
        ' target. This also means the later Nothing checks always pass.
        If thread Is Nothing Then thread = New BackgroundWorker With {.WorkerReportsProgress = True}
        Dim myZone As Zone = Nothing
        Dim myGroup As ZoneGroup = Nothing
        Dim myBE As BuildingElement = Nothing
        Dim tString As String
        If bUpdateSS Then
            tString = "Updating"
        Else
            tString = "Importing"
        End If
        ' The source set takes the building's GUID on every import.
        Dim mySourceSet = CType(FindSourceSet(sourceFile, tbdDoc), SourceSet)
        mySourceSet.GUID = tbdBuilding.GUID
        ' Every existing item is flagged for removal first. Each item matched in the passes below
        ' clears its own flag, so only items missing from the TBD stay flagged.
        SetbRemoveTrue(mySourceSet)

        ' A checksum mismatch only produces a warning, and the import continues.
        If Functions.ValidateWeatherIntegrity(WeatherFile, tbdBuilding.GetWeatherYear().CalculateDataChecksum()) = False Then
            If thread IsNot Nothing Then thread.ReportProgress(-1, "CIBSE 2016 weather appears to have been modified, so may be invalid.")
        End If
        If thread IsNot Nothing Then thread.ReportProgress(3, tString & " Building Element Data...")

        Dim i As Integer = 0
        ' GetBuildingElement returns Nothing past the last index, which ends the loop. Indices
        ' start at 0.
        Do Until tbdBuilding.GetBuildingElement(i) Is Nothing
            Dim tbdBE As TBD.buildingElement = tbdBuilding.GetBuildingElement(i)
            ' Only elements whose ghost value is 0 are imported. All other elements stay flagged
            ' for removal.
            If tbdBE.ghost = 0 Then
                myBE = Nothing
                ' An existing element keeps the BEType it already has, possibly set by the user.
                ' Only its name and area are refreshed.
                myBE = mySourceSet.BEByGUID(tbdBE.GUID)
                If myBE IsNot Nothing Then
                    myBE.Name = tbdBE.name
                    myBE.Area = CalcBESurfaceArea(tbdBE)
                    myBE.bRemove = False
                Else
                    myBE = New BuildingElement
                    myBE.GUID = tbdBE.GUID
                    myBE.Name = tbdBE.name

                    'Also need to determine building element type
                    Dim beType As BuildingElementType = BuildingElementType.Unassigned
                    ' The name is lower-cased with its spaces removed, then tested in order, and
                    ' Select Case True takes the first case that matches. For example, "Internal
                    ' Window" becomes "internalwindow", matches "win" and then "int", and is typed
                    ' InternalWindows. A name containing "/" but neither "wall" nor "floor" stays
                    ' Unassigned.
                    If tbdBE.BEType = 0 Then 'if is simple, need to rely on element name to select type
                        Dim beName As String = myBE.Name.ToLower.Replace(" ", "")
                        Select Case True
                            Case beName.Contains("/")
                                Select Case True
                                    Case beName.Contains("wall")
                                        beType = BuildingElementType.InternalWalls
                                    Case beName.Contains("floor")
                                        beType = BuildingElementType.InternalFloors
                                End Select
                            ' Inside this group, "int" is tested before "roof", so "Int Roof
                            ' Window" is typed InternalWindows.
                            Case beName.Contains("win") Or beName.Contains("glaz")
                                Select Case True
                                    Case beName.Contains("int")
                                        beType = BuildingElementType.InternalWindows
                                    Case beName.Contains("roof")
                                        beType = BuildingElementType.RoofWindows
                                    Case beName.Contains("disp")
                                        beType = BuildingElementType.DisplayWindows
                                    Case Else
                                        beType = BuildingElementType.Windows
                                End Select

                            Case beName.Contains("door")
                                Select Case True
                                    Case beName.Contains("veh")
                                        beType = BuildingElementType.VehicleAccessDoors
                                    Case beName.Contains("ent")
                                        beType = BuildingElementType.HighUsageEntranceDoors
                                    Case Else
                                        beType = BuildingElementType.PedestrianDoors
                                End Select

                            ' A wall name without "ext", "int" or "curt" falls through and stays
                            ' Unassigned.
                            Case beName.Contains("wall")
                                Select Case True
                                    Case beName.Contains("ext")
                                        beType = BuildingElementType.ExternalWalls
                                    Case beName.Contains("int")
                                        beType = BuildingElementType.InternalWalls
                                    Case beName.Contains("curt")
                                        beType = BuildingElementType.CurtainWalling
                                End Select

                            Case beName.Contains("ground") Or beName.Contains("upperfloor") Or beName.Contains("exposedfloor")
                                beType = BuildingElementType.ExposedAndGroundFloors
                            ' The rooflight test comes before the general roof test, so "Roof
                            ' Light" is not typed as a pitched or flat roof.
                            Case beName.Contains("light") And beName.Contains("roof")
                                beType = BuildingElementType.Rooflights
                            Case beName.Contains("roof") Or beName.Contains("ceiling")
                                If beName.Contains("flat") Then
                                    beType = BuildingElementType.FlatRoof
                                Else
                                    beType = BuildingElementType.PitchedRoof
                                End If
                        End Select
                    Else 'otherwise we can just work it out directly based on building element type
                        ' Codes that are not listed leave the element Unassigned.
                        Select Case tbdBE.BEType
                            Case 16 : beType = BuildingElementType.CurtainWalling
                            Case 7, 11, 19 : beType = BuildingElementType.ExposedAndGroundFloors
                            Case 2, 6 : beType = BuildingElementType.ExternalWalls
                            Case 4, 9, 10 : beType = BuildingElementType.InternalFloors
                            Case 1 : beType = BuildingElementType.InternalWalls
                            Case 14 : beType = BuildingElementType.PedestrianDoors
                            Case 3 : beType = BuildingElementType.PitchedRoof
                            Case 13 : beType = BuildingElementType.Rooflights
                            Case 20 : beType = BuildingElementType.VehicleAccessDoors
                            Case 12 : beType = BuildingElementType.Windows
                        End Select
                    End If
                    ' A message is sent only when a type was found, so unclassified elements are
                    ' imported without any notice.
                    If beType <> BuildingElementType.Unassigned Then thread.ReportProgress(-3, myBE.Name & " element type detected.")
                    myBE.BEType = beType
                    myBE.bRemove = False
                    myBE.Area = CalcBESurfaceArea(tbdBE)
                    mySourceSet.BuildingElements.Add(myBE)
                End If
            End If
            i += 1
        Loop

        'Modification: if source has horiz and vert fin, any frames are removed from TAS
        For Each be As BuildingElement In mySourceSet.BuildingElements
            Dim name As String
            ' When an element's name ends in "-horiz-fin" or "-vert-fin", that element and the
            ' first other element whose name starts with the same prefix and ends in "-frame" are
            ' both flagged for removal. For example, "w1-horiz-fin" gives the prefix "w1", so
            ' "w1-frame" is flagged. Names ending in "-fin" without those forms are skipped.
            If be.Name.EndsWith("-fin") Then
                If (be.Name.EndsWith("-horiz-fin")) Then
                    name = be.Name.Replace("-horiz-fin", "")
                ElseIf (be.Name.EndsWith("-vert-fin")) Then
                    name = be.Name.Replace("-vert-fin", "")
                Else
                    Continue For
                End If
                be.bRemove = True
                For Each be2 As BuildingElement In mySourceSet.BuildingElements
                    If be2.Name.StartsWith(name) AndAlso Not (be2 Is be) AndAlso be2.Name.EndsWith("-frame") Then
                        be2.bRemove = True
                        Exit For
                    End If
                Next
            End If
        Next
        ' This runs after the fin pass, so elements it flagged are treated like elements missing
        ' from the TBD.
        CheckBEbRemove(mySourceSet)
        ' Zones in every source set are flagged here, not only in the set being imported. Each
        ' zone that is imported again clears its flag in UpdateSourceSetZone or NewSourceSetZone.
        For Each ss In SourceSets
            For Each z1 In ss.Zones
                z1.bRemove = True
            Next
        Next

        If thread IsNot Nothing Then thread.ReportProgress(4, tString & " Zone Data...")

        ' Collects the distinct day types used over calendar days 1 to 365, in the order they
        ' first appear. GetNCMIC receives this list for each zone.
        Dim dayTypes As New List(Of dayType) 'need to get a list of all the different day types from the calendar
        For c As Integer = 1 To 365
            Dim tbdDay As TBD.day = tbdBuilding.GetCalendar.days(c)
            If Not dayTypes.Contains(tbdDay.dayType) Then
                dayTypes.Add(tbdDay.dayType)

            End If
        Next

        i = 0
        Dim tbdZone As TBD.zone = Nothing
        Dim tbdIC As TBD.InternalCondition = Nothing
        Try
            ' A single Try covers the whole zone loop, so one exception ends the import with the
            ' index of the failing zone.
            Do Until tbdBuilding.GetZone(i) Is Nothing
                tbdZone = tbdBuilding.GetZone(i)
                Dim zName As String = tbdZone.name
                tbdIC = tbdZone.GetIC(0)
                ' A rejected zone is never imported, and the branches below only explain why. A
                ' zone whose output isn't -1 is switched to -1 and bSavePostImport is set, but the
                ' zone is still skipped on this pass.
                If Not ZoneOKToImport(tbdZone) Then
                    If tbdZone.output <> -1 Then
                        tbdZone.output = -1
                        thread.ReportProgress(-3, tbdZone.name & " was changed to be output.")
                        bSavePostImport = True
                    ElseIf tbdIC Is Nothing Then
                        ' A missing internal condition is reported only for zones whose
                        ' facadeLength isn't -1 and that aren't PCM zones.
                        If tbdZone.facadeLength <> -1 AndAlso tbdZone.fixedConvectionCoefficient <> -4 Then
                            thread.ReportProgress(-3, tbdZone.name & " has no internal condition.")
                        End If
                    Else
                        If tbdZone.facadeLength = -1 AndAlso tbdZone.GetIC(0) IsNot Nothing Then
                            thread.ReportProgress(-3, "External zone " & tbdZone.name & " has an internal condition assigned to it.")
                        Else
                            ' Condition names containing these version markers are reported as
                            ' older NCM activities, which the 2021 calculation rejects.
                            If tbdZone.GetIC(0).name.Contains("5.2.7") Or tbdZone.GetIC(0).name.Contains("4.1.4") Or tbdZone.GetIC(0).name.Contains("3.5") Then
                                thread.ReportProgress(-3, $"{tbdZone.name} is not using a v6.1. NCM activity. 2021 calculations require v6.1. NCM activities.")
                            Else

                                thread.ReportProgress(-3, tbdZone.name & " has an internal condition which is not used for PartL2/EPC.")
                            End If

                        End If
                    End If
                    ' A PCM zone stops the whole import at once, whatever the reason it was
                    ' rejected. Any other rejected zone is skipped.
                    If tbdZone.fixedConvectionCoefficient = -4 Then 'if is PCM zone, need to stop everything
                        thread.ReportProgress(-2, "Found PCM zone in source TBD """ & tbdZone.name & """.")
                        Return False
                    Else
                        i += 1
                        Continue Do
                    End If
                End If

                ' An accepted zone with facadeLength -1 that has an internal condition is still
                ' imported, but with a warning.
                If tbdZone.facadeLength = -1 AndAlso tbdZone.GetIC(0) IsNot Nothing Then
                    thread.ReportProgress(-3, "External zone " & tbdZone.name & " has an internal condition assigned to it.")
                End If

                CheckICForChanges(thread, tbdZone, tbdIC)

                myZone = Nothing
                ' GUID matching decides the path. A zone found from an earlier import is
                ' refreshed, and any other zone is created and appended to the source set.
                myZone = mySourceSet.ZoneByGUID(tbdZone.GUID)
                If myZone IsNot Nothing Then 'then it already exists
                    UpdateSourceSetZone(mySourceSet, myZone, tbdZone, tbdBuilding, dayTypes, thread)
                Else
                    myZone = NewSourceSetZone(mySourceSet, tbdZone, tbdBuilding, dayTypes, thread)
                End If

                ' A failure in the solar calculation for any zone ends the whole import.
                If Not CalcSolarVars(myZone, tbdZone) Then
                    Return False
                End If
                i += 1
            Loop
        Catch ex As Exception
            thread.ReportProgress(-2, "Failed on zone " & i.ToString)
            Return False
        End Try
        ' Only this source set's flags are processed here, and only after every zone has had the
        ' chance to clear its own flag.
        CheckZonebRemove(mySourceSet)
        gotSolarValues = True


        If thread IsNot Nothing Then thread.ReportProgress(5, tString & " Zonegroup Data...")

        ' Group membership is resolved through this GUID map of the imported zones. A duplicate
        ' GUID would make ToDictionary throw, and this line is outside the zone loop's Try.
        Dim zones = mySourceSet.Zones.ToDictionary(Function(z) z.GUID)

        ' Output groups are counted again from zero on each import, using group type 2.
        mySourceSet.NumberOutputGroups = 0
        i = 0
        ' Zone groups are matched by name, not GUID, so renaming a group in TBD creates a new
        ' group and leaves the old one flagged for removal.
        Do Until tbdBuilding.GetZoneGroup(i) Is Nothing
            'Starting with ZoneGroup
            Dim tbdgroup As TBD.ZoneGroup = tbdBuilding.GetZoneGroup(i)
            myGroup = Nothing
            myGroup = mySourceSet.ZoneGroupByName(tbdgroup.name)

            If myGroup IsNot Nothing Then 'Then already exists, may need updating. 
                'groups without zones (i.e. void) are not removed
                If tbdgroup.GetZone(0) IsNot Nothing Then
                    ' Only groups that contain at least one zone have their removal flag cleared.
                    myGroup.bRemove = False
                    myGroup.ZoneGroupType = tbdgroup.type
                    If myGroup.ZoneGroupType = 2 Then mySourceSet.NumberOutputGroups += 1
                    ' Membership is rebuilt from scratch, so zones skipped during the zone pass
                    ' drop out of the group.
                    myGroup.Zones.Clear()

                    Dim j As Integer = 0
                    Do Until tbdgroup.GetZone(j) Is Nothing
                        'Now for each zone, link the zone by GUID
                        If zones.ContainsKey(tbdgroup.GetZone(j).GUID) Then
                            myZone = zones(tbdgroup.GetZone(j).GUID)
                            If myZone IsNot Nothing Then
                                myGroup.Zones.Add(myZone)
                            End If
                        End If
                        j += 1
                    Loop
                End If
            Else 'need to create a new one
                ' A new group is added even if none of its zones pass ZoneOKToImport, which leaves
                ' it empty.
                If tbdgroup.GetZone(0) IsNot Nothing Then
                    myGroup = New ZoneGroup
                    myGroup.Name = tbdgroup.name
                    myGroup.ZoneGroupType = tbdgroup.type
                    If myGroup.ZoneGroupType = 2 Then mySourceSet.NumberOutputGroups += 1
                    mySourceSet.ZoneGroups.Add(myGroup)
                    Dim j As Integer = 0
                    'Find each zone with this zonegroup, create zone and then add to zonegroup
                    Do Until tbdgroup.GetZone(j) Is Nothing
                        tbdZone = tbdgroup.GetZone(j)
                        If Not ZoneOKToImport(tbdZone) Then
                            j += 1
                            Continue Do
                        End If
                        'Finds the source zone and adds to group
                        If zones.TryGetValue(tbdZone.GUID, myZone) AndAlso myZone IsNot Nothing Then
                            myGroup.Zones.Add(myZone)
                        End If
                        j += 1
                    Loop
                End If
            End If
            i += 1
        Loop


        ' When output groups exist, every zone in tbdDoc.Building with output -1 must belong to a
        ' type-2 group. Otherwise the import is refused. The index advances only on the passing
        ' paths because a failure returns at once.
        If mySourceSet.NumberOutputGroups > 0 Then
            i = 0
            Do Until tbdDoc.Building.GetZone(i) Is Nothing
                tbdZone = tbdDoc.Building.GetZone(i)
                If tbdZone.output = -1 Then
                    Dim bIsInOG As Boolean = False
                    For j As Integer = 0 To tbdZone.GetZoneGroupCount() - 1
                        Dim tbdgroup As TBD.ZoneGroup = tbdZone.GetZoneGroup(j)
                        If tbdgroup IsNot Nothing AndAlso tbdgroup.type = 2 Then bIsInOG = True : Exit For
                    Next
                    If bIsInOG Then
                        i += 1
                    Else
                        thread.ReportProgress(-2, tbdZone.name & " is output but is not a member of an output group. Cannot proceed.")
                        Return False
                    End If
                Else
                    i += 1
                End If
            Loop
        End If
        'End of ZoneGroups
        CheckZGbRemove(mySourceSet)

        If thread IsNot Nothing Then thread.ReportProgress(6, "Calculating Daylight Factors...")
        ' Daylight factors are calculated after the zone groups exist, for the design file type.
        CalcDF(tbdBuilding, BuildFileType.Design, mySourceSet)

        If thread IsNot Nothing Then thread.ReportProgress(7, "Verifying Data...")

        If mySourceSet.HasExternalZones AndAlso mySourceSet.NotionalT3D.FilePath = mySourceSet.SourceT3D.FilePath Then
            'This is a fix - when the source and notional T3D are the same, shading is incorrectly included in source treated area values.
            'Instead, exclude external zones from source treated area values.
            mySourceSet.ReExport = False
            mySourceSet.HasExternalZones = False
        End If

        ' When GetExternalZoneFlag returns False, the import still reports success but skips the
        ' shading and air-permeability steps.
        If Not GetExternalZoneFlag(tbdBuilding, tbdDoc, mySourceSet) Then Return True
        GetShadingInfo(tbdBuilding, mySourceSet)

        ' This runs last, after every zone's internal condition and activity have been imported.
        CheckZonesAirPermConsistentByIC(mySourceSet)
        Return True
    End Function

End Class

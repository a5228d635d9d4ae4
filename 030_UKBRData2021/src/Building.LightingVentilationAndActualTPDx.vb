Option Explicit On
Option Strict On

Imports System.ComponentModel
Imports System.Collections.ObjectModel
Imports TPDx2021

Partial Public Class Building
    Implements IXmlSerialise

#Region "Fields for Source Models and Shared Areas"

#End Region

#Region "Set Thermostat and Light Functions"
    ''' <summary>
    ''' Sets lighting profile inside internal conditions
    ''' </summary>
    ''' <param name="myZone">Bounded Zone to get the light data from</param>
    ''' <param name="tbdIC">TBD internal condition whose lighting profile needs to be set</param>
    ''' <param name="buildingType">Which building to get data from</param>
    ''' <returns>Always True</returns>
    Private Function SetLightingFunction(ByVal myZone As Zone, ByVal tbdIC As TBD.InternalCondition, ByVal buildingType As BuildFileType) As Boolean
        Dim tbdGain As TBD.InternalGain
        Dim tbdLightingProfile As TBD.Profile
        tbdGain = tbdIC.GetInternalGain
        tbdLightingProfile = tbdGain.GetProfile(TBD.GainTypes.lighting)
        Dim myTPDXZone As TPDx2021.Zone
        myTPDXZone = Me.Project.Building.TPDxSource.ZoneByGUID(myZone.GUID)
        Dim isHeatedAndNaturallyVentilated As Boolean = False
        Dim tbdLightingData As TBDLightingData = Nothing
        Dim myActivity As HelperClasses.ActivityData
        myActivity = Project.ActivityLookupv2021(tbdGain.activityID)
        ' With no activity found, the lighting profile is left unchanged and the function still
        ' returns True.
        If myActivity Is Nothing Then Return True
        ' A zone missing from the TPDx source is treated as not heated and naturally ventilated.
        If Not myTPDXZone Is Nothing Then isHeatedAndNaturallyVentilated = Me.Project.IsTPDxZoneHeatedAndNatVent(myTPDXZone)

        ' Any other building type passes Nothing as the lighting data.
        Select Case buildingType
            Case BuildFileType.Design
                tbdGain.targetIlluminance = CSng(myZone.CurrentLights.GetActualBuildingZoneIlluminance)
                tbdLightingData = TBDLightingData.ExtractLightingDataFromZoneData(myZone, myActivity)
            Case BuildFileType.Notional
                tbdGain.targetIlluminance = CSng(myZone.CurrentLights.GetNotionalAndReferenceZoneIlluminance)
                tbdLightingData = NotionalFactory.CreateNotionalBuilding(Project.Country).Lighting.GenerateNotionalLightingDataForZone(myZone, myActivity)
            Case BuildFileType.Reference
                tbdGain.targetIlluminance = CSng(myZone.CurrentLights.GetNotionalAndReferenceZoneIlluminance)
                tbdLightingData = ReferenceLighting.GenerateReferenceLightingDataForZone(myZone, myActivity)

        End Select

        LightingDataToTBD.SetupTBDLightingProfileForUKRegs(tbdLightingProfile, isHeatedAndNaturallyVentilated, tbdLightingData)

        Return True
    End Function

    ''' <summary>
    ''' Sets overheating ventilation function inside internal conditions
    ''' </summary>
    ''' <param name="tbdIC">TBD internal condition whose ventilation needs to be set</param>
    Public Function SetOverheatingVentFunction(ByVal tbdIC As TBD.InternalCondition) As Boolean
        ' The overheating flag is passed as True, so the function minimum is 5, and the schedule
        ' is the binary occupancy profile.
        Return SetVentilationFunction(tbdIC, True, False)
    End Function

    ''' <summary>
    ''' Sets ventilation function inside internal conditions
    ''' </summary>
    ''' <param name="tbdIC">TBD internal condition whose ventilation needs to be set</param>
    ''' <param name="bOverHeat">True: Has Overheating ventilation function; False: Standard ventilation function</param>
    ''' <param name="bOccProfileExact">bOccProfileExact to the exact occupancy profile; False:use a binary profile (occupancy>0 = 1; occupancy = 0)</param>
    ''' <returns>Always True</returns>
    ''' <remarks>The FreshAirRate is taken from the IC gain</remarks>
    Private Function SetVentilationFunction(ByVal tbdIC As TBD.InternalCondition, ByVal bOverHeat As Boolean, ByVal bOccProfileExact As Boolean) As Boolean
        Dim tbdGain As TBD.InternalGain
        Dim tbdvent As TBD.Profile
        tbdGain = tbdIC.GetInternalGain
        tbdvent = tbdGain.GetProfile(TBD.GainTypes.vent)
        Dim zoneConstant As Single
        ' With no activity found, the ventilation profile is left unchanged, as in the lighting
        ' function. Example: a people density of 0.1 and a fresh air rate of 10 give a zone
        ' constant of 1.
        Dim myActivity As HelperClasses.ActivityData = Project.ActivityLookupv2021(tbdGain.activityID)
        If myActivity Is Nothing Then Return True
        zoneConstant = CSng(myActivity.PeopleDensity) * tbdGain.freshAirRate
        Dim occProfile As TBD.Profile
        Dim heatSetpoint As Single
        Dim coolSetpoint As Single
        Dim th As TBD.Thermostat

        tbdvent.type = TBD.ProfileTypes.yearly
        tbdvent.type = TBD.ProfileTypes.ticFunctionProfile
        tbdvent.schedule = Nothing
        tbdvent.factor = 1
        th = tbdIC.GetThermostat
        occProfile = th.GetProfile(TBD.thermostatPurposes.heating)

        ' Any other profile type leaves both setpoints at 0.
        Select Case occProfile.type
            Case TBD.ProfileTypes.Constant
                heatSetpoint = CSng(occProfile.value) + 1
                coolSetpoint = CSng(occProfile.value) + 2
            Case TBD.ProfileTypes.Daily
                ' The search starts at -50, so a profile entirely below -50 still gives setpoints
                ' of -49 and -48. Hourly values are indexed 1 to 24 and yearly values 1 to 8760.
                Dim maxTemp As Single = -50
                For k As Integer = 1 To 24
                    If occProfile.hourlyValues(k) > maxTemp Then maxTemp = CSng(occProfile.hourlyValues(k))
                Next k
                heatSetpoint = maxTemp + 1
                coolSetpoint = maxTemp + 2
            Case TBD.ProfileTypes.yearly
                Dim maxTemp As Single = -50
                For k As Integer = 1 To 8760
                    If occProfile.yearlyValues(k) > maxTemp Then maxTemp = CSng(occProfile.yearlyValues(k))
                Next k
                heatSetpoint = maxTemp + 1
                coolSetpoint = maxTemp + 2
        End Select

        If bOverHeat Then
            If bOccProfileExact Then
                Dim totalOcc As Double, minOcc As Double
                totalOcc = zoneConstant
                minOcc = MinOccCalcs.CalculateMinOccupancyFactor(CType(tbdIC.GetInternalGain.GetProfile(TBD.GainTypes.people).GetYearlyValues(), Array))
                Dim minDemandAirFlow As Double
                ' Example: a zone constant of 1.0 and a minimum occupancy factor of 0.2 give a
                ' minimum demand airflow of 0.2.
                minDemandAirFlow = totalOcc * minOcc
                Dim demandControl As New BRUKLDemandControl(AirFlowRegulationType.constantAirFlow, _
                                                            DemandControlType.none)
                zoneConstant = CSng(demandControl.CalculateDemandControlFreshAirRate(totalOcc, minDemandAirFlow))
            End If
        End If
        Dim fnString As String
        Dim heatString As String
        Dim coolString As String
        Dim min As String

        ' fnString holds the heating setpoint plus 1, heatString the setpoint plus 2, and
        ' coolString the zone constant. The current culture's decimal separator is
        ' swapped for a dot, because commas also separate the function arguments.
        fnString = CStr(heatSetpoint).Replace(Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".")
        heatString = CStr(coolSetpoint).Replace(Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".")
        coolString = CStr(zoneConstant).Replace(Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".")
        If bOverHeat Then min = CStr(5) Else min = CStr(0)
        ' Example: a static heating setpoint of 21 and a zone constant of 1 give
        ' "tmmvn,0,22,23,1,0,-50", or "tmmvn,0,22,23,1,5,-50" when bOverHeat is True.
        tbdvent.Function = "tmmvn,0," & fnString & "," & heatString & "," & coolString & "," & min & ",-50"

        Dim i As Integer
        ' The people profile is copied exactly only when bOverHeat is False. Otherwise every hour
        ' with any occupancy becomes 1 and every empty hour becomes 0.
        If bOccProfileExact AndAlso bOverHeat = False Then
            For i = 1 To 8760
                tbdvent.yearlyValues(i) = tbdGain.GetProfile(TBD.GainTypes.people).yearlyValues(i)
            Next i
        Else
            For i = 1 To 8760
                If tbdGain.GetProfile(TBD.GainTypes.people).yearlyValues(i) > 0 Then tbdvent.yearlyValues(i) = 1 Else tbdvent.yearlyValues(i) = 0

            Next i
        End If
        Return True
    End Function
#End Region

#Region "Create and Setup NCM Heating Design Day"

    Public Function CreateNCMHeatingDesignDay(ByVal tbdBuilding As TBD.Building) As Boolean
        Dim bDeleteOld As Boolean = False
        Dim zoneIndex As Integer
        Dim daytypeIndex As Integer
        Dim dayType As TBD.dayType
        Dim IC As TBD.InternalCondition
        Dim Zone As TBD.zone
        Dim icColl As New Collections.ObjectModel.Collection(Of TBD.InternalCondition)
        Dim tbdCalendar As TBD.Calendar = tbdBuilding.GetCalendar
        Dim heatLossDayType As TBD.dayType = TBDHelpers.AddDaytypeToCalendar(tbdCalendar, _
                                                                  "NCM Design Day", _
                                                                  "NCM Heating Design Day for sizing the actual building heating load", _
                                                                  CUInt(RGB(115, 115, 0)))

        Dim heatingLoadDay As TBD.HeatingDesignDay = tbdBuilding.AddHeatingDesignDay()

        With heatingLoadDay
            .name = "NCM Design Day"
            Dim designDay As TBD.DesignDay = .GetDesignDay(0)
            With designDay
                .repetitions = 0
                .yearDay = 10
                .name = "NCM Heat Loss"
                .description = "Zero degree external temperature"
                .SetDayType(heatLossDayType)
                Dim wDay As TBD.WeatherDay = .GetWeatherDay
                ' The design day weather is set up for a zero degree external temperature.
                TBDDesignDayHelper.SetupHeatingDesignSizingWeather(wDay, 0)
            End With
        End With


        'create a collection with ICs in current building
        zoneIndex = 0
        ' The IC list is collected before the loop that calls AddIC, so the new design-day ICs are
        ' not picked up and copied again.
        Do Until tbdBuilding.GetIC(zoneIndex) Is Nothing
            IC = tbdBuilding.GetIC(zoneIndex)
            icColl.Add(IC)
            zoneIndex = zoneIndex + 1
        Loop
        'Add Design ICs and assign to current zones
        For Each sourceIC As TBD.InternalCondition In icColl
            'Create new Design ICs and assign to the copied zones
            IC = tbdBuilding.AddIC(sourceIC)
            IC.name = IC.name & " NCM Design Day"
            daytypeIndex = 1
            ' This loop also clears heatLossDayType, which was added to the calendar above. The
            ' explicit True on the next line must therefore come after the loop.
            Do Until tbdCalendar.dayTypes(daytypeIndex) Is Nothing
                dayType = tbdCalendar.dayTypes(daytypeIndex)
                IC.SetDayType(dayType, False)
                daytypeIndex += 1
            Loop
            ' Only the new NCM day type is active for the design-day IC.
            IC.SetDayType(heatLossDayType, True)
            'Setup profiles
            Dim internalGain As TBD.InternalGain = IC.GetInternalGain
            Dim thermostat As TBD.Thermostat
            Dim gainProfile As TBD.profile
            ' Vent, lighting, people and electrical gains are removed, so the design day sizes
            ' heating on fabric loss at zero degrees alone.
            gainProfile = internalGain.GetProfile(TBD.GainTypes.vent) : TBDHelpers.RemoveGainFromIC(gainProfile)
            gainProfile = internalGain.GetProfile(TBD.GainTypes.lighting) : TBDHelpers.RemoveGainFromIC(gainProfile)
            gainProfile = internalGain.GetProfile(TBD.GainTypes.people) : TBDHelpers.RemoveGainFromIC(gainProfile)
            gainProfile = internalGain.GetProfile(TBD.GainTypes.lightingrec) : TBDHelpers.RemoveGainFromIC(gainProfile)
            gainProfile = internalGain.GetProfile(TBD.GainTypes.ElecPr0) : TBDHelpers.RemoveGainFromIC(gainProfile)
            gainProfile = internalGain.GetProfile(TBD.GainTypes.ElecPr1) : TBDHelpers.RemoveGainFromIC(gainProfile)

            thermostat = IC.GetThermostat
            ' The cooling upper limit is removed so that cooling does not act on the heating
            ' design day.
            gainProfile = thermostat.GetProfile(TBD.thermostatPurposes.cooling) : TBDHelpers.RemoveUpperLimitFromIC(gainProfile)

            Dim dbLowerLimitDeltaT As Object = Nothing
            'Set the setpoint as Zone's Lower limit delta T
            Dim lowerSetpoint As Single = -50
            ' Only the first zone's lower limit is read, and that setpoint applies to every zone
            ' that shares the IC. It stays at -50 if there is no zone or no limit.
            If Not sourceIC.GetZone(0) Is Nothing Then
                Zone = sourceIC.GetZone(0)
                dbLowerLimitDeltaT = Zone.GetLowerLimitForDeltaT
            End If
            If Not dbLowerLimitDeltaT Is Nothing Then
                lowerSetpoint = CSng(dbLowerLimitDeltaT)
            End If
            Dim ncmThermostat As TBD.profile = thermostat.GetProfile(TBD.thermostatPurposes.heating)
            With ncmThermostat
                .type = TBD.ProfileTypes.Constant
                .value = lowerSetpoint
                .factor = 1
                .setbackValue = lowerSetpoint
            End With

            'Assign to current zones
            zoneIndex = 0
            Do Until sourceIC.GetZone(zoneIndex) Is Nothing
                Zone = sourceIC.GetZone(zoneIndex)
                Zone.AssignIC(IC, True)
                If bDeleteOld Then Zone.sizeHeating = 1
                zoneIndex = zoneIndex + 1
            Loop
        Next
        icColl = Nothing
        Return True
    End Function

#End Region

#Region "Prepare Baseline and Actual TPDx Models"

    ''' <summary>
    ''' Function to create actual TPDx model for this task.
    ''' </summary>
    ''' <param name="fs">The file set containing the tpdx, the tsds, the bsd and the as3d files</param>
    ''' <param name="bgw">Background worker to check for interruption</param>
    ''' <returns>TPDx template with hvac data and tsd file reference</returns>
    Public Function PrepareActualTPDx(ByVal fs As FileSet, _
                                      Optional ByVal bgw As BackgroundWorker = Nothing) As TPDx2021.Model
        Dim atStep As String = ""
        Dim result As TPDx2021.Model = Nothing
        Try

            atStep = "Cloning source HVAC data"
            result = TPDxSource.Clone(New Dictionary(Of TPDx2021.IFuelSource, TPDx2021.IFuelSource))
            result.TPDFilePath = fs.TPDFile.FilePath
            ' The TSD list is rebuilt from every building set in the file set, in order.
            result.TSDs.Clear()
            For Each bs As BuildingSet In fs.BuildingSet
                For Each myTSD As FileDetails In bs.TSDFiles
                    result.TSDs.Add(myTSD.FilePath)
                Next
            Next
            '----------------------------------
            ' set flowrates for fans and pipes
            atStep = "Sizing flowrates"
            SizeFlowRatesActual(result, bgw)

            atStep = "Sizing coils"
            SetupActualCoilSizing(result)

            ' attempt to find an existing fuel source set to
            ' electricity
            Dim fs2 As TPDx2021.IFuelSource = Nothing
            ' The first electric fuel source found is reused. A new one is added only if none
            ' exists.
            For Each fuelSrc As TPDx2021.IFuelSource In result.Plantroom.FuelSources
                If fuelSrc.Type = tpdxEnums.FuelType.GridSuppliedElectricity Then
                    fs2 = fuelSrc
                    Exit For
                End If
            Next

            ' if no electric fuel source exists, add one
            If fs2 Is Nothing Then
                fs2 = New TPDx2021.FuelSourceDefaults(TPDx2021.tpdxEnums.FuelType.GridSuppliedElectricity)
                result.Plantroom.FuelSources.Add(fs2)
            End If

            ' Every call adds another electric group, and zone heating in monitored systems is
            ' moved into it.
            Dim tpdxGrup As New TPDx2021.ElecGroup(result.Plantroom)
            tpdxGrup.FuelSource = fs2
            tpdxGrup.Name = "Electrical Group - Monitored Direct Electric"
            result.Plantroom.ElectricGroups.Add(tpdxGrup)

            For Each tpdxSystem In result.Systems
                ' RegsObject must be a BRUKL_System, or the cast throws and the step is reported
                ' as an error.
                If CType(tpdxSystem.RegsObject, TPDx2021.BRUKL_System).HVACMonitoring = True Then

                    For Each tpdxMember In tpdxSystem.Members

                        For Each tpdxComp In tpdxMember.Components
                            ' Only ZONEHEAT components join the monitored direct electric group.
                            If tpdxComp.ComponentType = TPDx2021.tpdxEnums.ComponentType.ZONEHEAT Then
                                CType(tpdxComp, TPDx2021.compZoneHeating).Group = tpdxGrup
                            End If
                        Next

                    Next
                End If
            Next
            'Calculate the areas here
            Areas = New AreaCalculator(SourceSets, result, Project.Building.FoundationArea, Project.Building.NumberOfStoreys, Project.Building.FoundationAreaMethod)
            Project.BRUKLData.General.FOUNDATION_AREA = CStr(Areas.FoundationArea)
            'Handle shell and core systems as excluded from simulation
            ExcludeNonShellAsBuiltSystems(TPDxSource)
            ExcludeNonShellAsBuiltSystems(result)
            ' fs.TPDxTemplate is set only when every earlier step succeeds.
            fs.TPDxTemplate = result

        Catch ex As Exception
            ' On an error the step name is shown, and Nothing is returned.
            MsgBox("Error at step: " & atStep & ", Error: " & ex.Message, MsgBoxStyle.OkOnly, "Error")
            Return Nothing
        End Try

        ' Cancellation is checked only after all steps finish. Nothing is returned only when
        ' fs.TPDxTemplate does not already hold the new model.
        If Not bgw Is Nothing Then
            If bgw.CancellationPending = True AndAlso fs.TPDxTemplate IsNot result Then
                Return Nothing
            End If
        End If
        Return result
    End Function

    Public Sub ExcludeNonShellAsBuiltSystems(ByVal tpdxModel As TPDx2021.Model)
        For Each tpdxSystem In tpdxModel.Systems
            If Not tpdxSystem Is Nothing Then
                Dim regsSystem As BRUKL_System = DirectCast(tpdxSystem.RegsObject, BRUKL_System)

                ' A system is hidden only for a shell-and-core project at the as-built stage when
                ' the system is not shell assumed.
                If Me.Project.BRUKLData.Compliance.SHELL_AND_CORE = "YES" And Me.Project.BRUKLData.Compliance.eBR_STAGE = brStageType.AsBuilt And
                    regsSystem.ShellAssumed.Type = TPDx2021.ShellAssumedType.NonShellAssumed Then
                    'hide system
                    tpdxSystem.ExcludeFromExport = True
                Else
                    ' Every other system is reset to included, so calling this again reverses
                    ' earlier exclusions.
                    tpdxSystem.ExcludeFromExport = False
                End If
            End If
        Next
    End Sub

#End Region


End Class

Imports TasConv
Imports System.Math
Imports System.Text
Imports TBD

Partial Class frmMain
    Inherits System.Windows.Forms.Form

#Region "tbd"
#Region "tbd import/export"
#Region "internal condition"

    ''' <summary>
    ''' Fills myZoneIC from the TBD internal condition. .Area must already hold a number, because
    ''' the people count multiplies by it.
    ''' </summary>
    Private Sub CopyFromExistingIC(ByRef myZoneIC As ZoneIC, myTBDIC As InternalCondition, myTBDZone As zone)

        Dim myTBDProfile As profile
        Dim ActivePersonGain As Double = myTBDIC.GetInternalGain().personGain 'this is apparently specific to humans
        Dim SensibleIntGain As Double
        Dim LatentIntGain As Double
        ' The flag stays True while the zone fields are filled and is cleared only after the last
        ' field, before the combo boxes are refreshed.
        noConvert = True
        Dim myProfile As clsHourlyProfile

        With myZoneIC
            myTBDProfile = myTBDIC.GetInternalGain().GetProfile(ProfilePurposes.occupancyRate)
            SensibleIntGain = myTBDProfile.GetExtremeValue(True)
            myTBDProfile = myTBDIC.GetInternalGain().GetProfile(ProfilePurposes.occupantLatentGain)
            LatentIntGain = myTBDProfile.GetExtremeValue(True)

            ' Person gain is split in the ratio of sensible to latent peaks. For example, sensible
            ' 6, latent 4, person gain 100 and area 50 give 0.1 persons per area, 5 people, 60
            ' sensible and 40 latent per occupant.
            If ActivePersonGain <> 0 AndAlso SensibleIntGain + LatentIntGain <> 0 Then   'we divide by the person gains, if person gains are 0 we get infinity
                .NumPeople = CStr((SensibleIntGain + LatentIntGain) / ActivePersonGain * CDbl(.Area))
                .SensibleGainPerOccupant = CStr(SensibleIntGain * ActivePersonGain / (LatentIntGain + SensibleIntGain))
                .LatentGainPerOccupant = CStr(LatentIntGain * ActivePersonGain / (LatentIntGain + SensibleIntGain))
            End If
            '...People / AreaExample: a higher density people schedule made for a grocery store:6 / 100: A lower density people schedule that was used in a pet superstore model:. 045 5 / 100 Same department store schedule for people and lights, except lights run 16 hrs instead of 15 (0900 - 0900 vs 0800 - 2100)1.1 / 100
            If ActivePersonGain <> 0 Then
                ' This needs only a non-zero person gain, so zero sensible and latent peaks give 0
                ' persons per area.
                .PersonsPerArea = CStr((LatentIntGain + SensibleIntGain) / ActivePersonGain)
            End If

            'Occupant profile
            myProfile = ImportHrData(myTBDIC.GetInternalGain().GetProfile(ProfilePurposes.occupancyRate), CSng(SensibleIntGain), HrlyProfType.GainProf, False)
            If Not myProfile Is Nothing Then
                .OccProfile = myProfile.Name
                .OccGUID = myProfile.GUID
            End If


            myTBDProfile = myTBDIC.GetInternalGain().GetProfile(ProfilePurposes.equipmentSensibleGainRate)
            .EquipmentSensibleGainArea = CStr(myTBDProfile.GetExtremeValue(True))
            myProfile = ImportHrData(myTBDProfile, CSng(.EquipmentSensibleGainArea), HrlyProfType.GainProf, False)
            If Not myProfile Is Nothing Then
                .EqSensProfile = myProfile.Name
                .EqSensGUID = myProfile.GUID
            End If


            myTBDProfile = myTBDIC.GetInternalGain().GetProfile(ProfilePurposes.equipmentLatentGainRate)
            .EquipmentLatentGainArea = CStr(myTBDProfile.GetExtremeValue(True))
            myProfile = ImportHrData(myTBDProfile, CSng(.EquipmentLatentGainArea), HrlyProfType.GainProf, False)
            If Not myProfile Is Nothing Then
                .EqLatProfile = myProfile.Name
                .EqLatGUID = myProfile.GUID
            End If

            myTBDProfile = myTBDIC.GetInternalGain().GetProfile(ProfilePurposes.lightingGainRate)
            ' This local shadows the form column of the same name. The dotted members inside the
            ' With block belong to the zone.
            Dim LightsPerArea As Double = 0

            'always set functional profiles as fraction, other profile options as lighting level

            'lighting level
            If myTBDProfile.type = ProfileTypes.functionalMonthlyWithDaytypeHourlyChoice OrElse
                myTBDProfile.type = ProfileTypes.functionalMonthlyWithYearlyHourlyChoice OrElse
                myTBDProfile.type = ProfileTypes.functionPeriodDayWeekYear Then
                .LightLevel = CStr(GetTargetLightLevelFromFunc(myTBDProfile))
                If CDbl(.LightLevel) <> 0 Then
                    .LightEfficiency = CStr(GetLightEffFromFunc(myTBDProfile, myTBDZone))
                    ' Power is efficiency per 100 lux units. For example, efficiency 3 and level
                    ' 500 give 15.
                    .LightsPerArea = CStr(CDbl(.LightEfficiency) * CDbl(.LightLevel) * 0.01)
                End If
            Else
                .LightLevel = CStr(myTBDIC.GetInternalGain().targetIlluminance)
                LightsPerArea = myTBDProfile.GetExtremeValue(True)
                ' With no target illuminance but a non-zero lighting peak, a level of 100 is
                ' assumed, so the efficiency equals the peak. For example, a peak of 10 gives
                ' efficiency 10.
                If CDbl(.LightLevel) = 0 AndAlso LightsPerArea > 0 Then
                    .LightLevel = CStr(100)
                End If
                If CDbl(.LightLevel) <> 0 Then
                    .LightEfficiency = CStr((LightsPerArea * 100) / CDbl(.LightLevel))
                    .LightsPerArea = CStr(LightsPerArea)
                End If
            End If

            myProfile = ImportHrData(myTBDProfile, CSng(.LightsPerArea), HrlyProfType.GainProf, False)
            If Not myProfile Is Nothing Then
                .LightsProfile = myProfile.Name
                .LightsGUID = myProfile.GUID
            End If

            .FreshAir = CStr(myTBDIC.GetInternalGain().freshAirRate)  'always fresh air per person so no area conversion

            myTBDProfile = myTBDIC.GetThermostat().GetProfile(TBD.thermostatPurposes.heating)
            Dim minTemp As Single = myTBDProfile.GetExtremeValue(True)
            Dim minTempConv As Single = minTemp
            ' Converted to the user's IP units for the profile's name (SI needs no conversion),
            ' then rounded by Rnd3.
            If myUnitsSystem = TUnits.ut_IP Then
                minTempConv = CSng(Converter.GetValueByValue(minTempConv, TasConv.Temperature.TC_C, 0, -1))
            End If
            minTempConv = Rnd3(minTempConv)
            ' The test is on the raw minimum, not the converted value, so an exact -50 always maps
            ' to no heating whatever the units.
            If minTemp = -50 Then
                .SetHtngProfNoCheck(FmtStr("LBL_NoHeating"))
            Else
                myProfile = ImportHrData(myTBDProfile, minTempConv, HrlyProfType.ThermoPrf, False)
                If Not myProfile Is Nothing Then
                    .SetHtngProfNoCheck(myProfile.Name)
                End If
            End If

            myTBDProfile = myTBDIC.GetThermostat().GetProfile(TBD.thermostatPurposes.cooling)
            ' Cooling takes the other extreme of its profile, and an exact raw 150 maps to no
            ' cooling.
            Dim maxTemp As Single = myTBDProfile.GetExtremeValue(False)
            Dim maxTempConv As Single = maxTemp
            If myUnitsSystem = TUnits.ut_IP Then
                maxTempConv = CSng(Converter.GetValueByValue(maxTempConv, TasConv.Temperature.TC_C, 0, -1))
            End If
            maxTempConv = Rnd3(maxTempConv)
            If maxTemp = 150 Then
                .SetClngProfNoCheck(FmtStr("LBL_NoCooling"))
            Else
                myProfile = ImportHrData(myTBDProfile, maxTempConv, HrlyProfType.ThermoPrf, True)
                If Not myProfile Is Nothing Then
                    .SetClngProfNoCheck(myProfile.Name)
                End If
            End If

            .HeatEmitterRadProp = CStr(myTBDIC.GetHeatingEmitter().radiantProportion)
            .HeatEmitterViewCoeff = CStr(myTBDIC.GetHeatingEmitter().viewCoefficient)
            .CoolEmitterRadProp = CStr(myTBDIC.GetCoolingEmitter().radiantProportion)
            .CoolEmitterViewCoeff = CStr(myTBDIC.GetCoolingEmitter().viewCoefficient)

            'infiltration
            myTBDProfile = myTBDIC.GetInternalGain().GetProfile(ProfilePurposes.infiltrationRate)
            ' Only the peak is kept for infiltration; no profile is imported.
            .Infiltration = CStr(myTBDProfile.GetExtremeValue(True))

            myTBDProfile = myTBDIC.GetInternalGain().GetProfile(ProfilePurposes.pollutantSourceRate)
            .PollutantPerArea = CStr(myTBDProfile.GetExtremeValue(True))
            myProfile = ImportHrData(myTBDProfile, CSng(.PollutantPerArea), HrlyProfType.GainProf, False)
            If Not myProfile Is Nothing Then
                .PollProfile = myProfile.Name
                .PollGUID = myProfile.GUID
            End If

            .DHWPerArea = CStr(myTBDIC.GetInternalGain().domesticHotWater)

            myTBDProfile = myTBDIC.GetInternalGain().GetProfile(ProfilePurposes.outdoorAirflowRate)
            .FreshAirACH = CStr(myTBDProfile.GetExtremeValue(True))
            myProfile = ImportHrData(myTBDProfile, CSng(.FreshAirACH), HrlyProfType.GainProf, False)
            If Not myProfile Is Nothing Then
                .VentProfile = myProfile.Name
                .VentGUID = myProfile.GUID
            End If

        End With

        noConvert = False

        'cleanup
        UpdateAllProfCombos()   'make sure all profile comboboxes are updated

    End Sub

    ''' <summary>
    ''' Returns the lighting level held in the function string, or 0 for an unknown function name,
    ''' too few fields or a non-numeric field.
    ''' </summary>
    Private Function GetTargetLightLevelFromFunc(myProf As profile) As Double

        'looks for the lighting level required in the function ie: mlclg,0.15,0,100 (at 100% load provides 100 lux units) or nlcle,1.5,0,1 (at 100% load gives 1.5)

        Dim myTotal As Double = 0.0
        ' The field count differs by function name, for example index 3 for mlclg and plclg, 5 for
        ' mlcle and plcle, and 4 for nlcle.
        Dim myParams As String() = myProf.function.Split(","c)
        Try
            Select Case myParams(0)
                Case "mlclg" '"mlclg,1.5,0,100" this means at 100% load provides 100 lux units 
                    myTotal = CDbl(myParams(3))
                Case "mlcle"
                    myTotal = CDbl(myParams(5))
                Case "plclg" 'at 0% load 1.5 lux units, at 100% load, 100 lux units
                    myTotal = CDbl(myParams(3))
                Case "plcle" 'at 0% load 1.5 lux units, at 100% load, 100 lux units
                    myTotal = CDbl(myParams(5))
                Case "nlcle" '"nlcle,15,0.05,1" this does not have any unknowns, 15 lux units at 100% load
                    myTotal = CDbl(myParams(4))
            End Select
            Return myTotal
        Catch
            Return 0
        End Try

    End Function

    ''' <summary>
    ''' Returns lighting efficiency from the function string, scaled by a floor-area factor derived
    ''' from the zone.
    ''' </summary>
    Private Function GetLightEffFromFunc(myProf As profile, myTBDZone As zone) As Double

        'this is a bit tricky given the numerous# encoding options.
        'we are attempting to extract the lighting efficiency. we have to use the below calcuation method to tease that value out of other information
        'do it this way, max(lamps, lum/sf * sf) = lamps per area
        '                max(models.lamps.RatedPower(idx) * Models.lamps.UsageFactor(idx), Models.lamps.TotalLumn(idx) * Models.Lamps.LumnToWactt(idx)) = MaxLightingPower

        Dim myParams As String() = myProf.function.Split(","c)
        Dim myTotal As Double = 0.0
        Dim myActualLightsmax As Double = myProf.GetExtremeValue(True)
        Dim flArea As Double
        ' Without a zone, 2.5 is used as the factor directly and does not go through the formula
        ' below.
        If myTBDZone Is Nothing Then
            flArea = 2.5
        Else
            flArea = myTBDZone.wallFloorAreaRatio
            ' The ratio is capped only from above at 8, and there is no lower bound.
            If flArea > 8 Then
                flArea = 8
            End If 'pnnlbcapct          8.0         4   5   5          1.93+0.007*MIN(8,MAX(wf, 3.507))+0.063*MIN(8,MAX(wf,3.507))^2
            ' For example, a ratio of 4 gives (1.93 + 0.028 + 1.008) / 0.8 = 3.7075.
            flArea = (1.93 + 0.007 * flArea + 0.063 * flArea * flArea) / 0.8 'btar2 -patternsstudy 1.2MMB.xls, column EH, mlclg formula
        End If

        Try
            Select Case myParams(0)
                Case "mlclg" '"mlclg,1.5,0,100" this means at 100% load provides 100 lux units 
                    'nlum is 1.5 this is lux per sf
                    myTotal = CDbl(myParams(4)) * 100 / CDbl(myParams(3))
                Case "mlcle"
                    ' A zero params(3) gives Infinity or NaN in Double division instead of
                    ' throwing, so the Catch does not turn it into 0.
                    myTotal = (myActualLightsmax * CDbl(myParams(2)) * flArea * 60) / CDbl(myParams(3)) 'list of function paramaters
                Case "plclg" 'at 0% load 1.5 lux units, at 100% load, 100 lux units
                    myTotal = CDbl(myParams(4)) * 100 / CDbl(myParams(3))
                Case "plcle" 'at 0% load 1.5 lux units, at 100% load, 100 lux units
                    myTotal = (myActualLightsmax * CDbl(myParams(2)) * flArea * 60) / CDbl(myParams(3)) 'list of function paramaters
                Case "nlcle" '"nlcle,15,0.05,1" this does not have any unknowns, 15 lux units at 100% load
                    myTotal = (myActualLightsmax * CDbl(myParams(2)) * flArea * 60) / CDbl(myParams(3)) 'list of function paramaters
            End Select
            Return myTotal
        Catch
            Return 0
        End Try

    End Function

    ''' <summary>
    ''' Turns a TBD profile into 24 hourly values of the gain (hpType 1) or thermostat (2) list and
    ''' returns the list's profile with those values, adding it when there is none. Gain values
    ''' become fractions of peak; thermostat values stay temperatures, and peak names the profile.
    ''' Nothing for a zero gain peak or a profile kind without hourly values.
    ''' </summary>
    Private Function ImportHrData(ByVal tbdProf As profile, ByVal peak As Single, ByVal hpType As Short, ByVal invert As Boolean) As clsHourlyProfile
        Dim profForm As frmHrlyProf = If(hpType = HrlyProfType.ThermoPrf, myThermoProfForm, myGainProfForm)
        Dim newProf As New clsHourlyProfile
        newProf.HPType = hpType
        If hpType = HrlyProfType.GainProf AndAlso peak = 0 Then Return Nothing
        For i As Short = 0 To 23
            Dim hrValue As Single
            If tbdProf.type = ProfileTypes.ticHourlyProfile Then
                hrValue = tbdProf.hourlyValues(i + 1)
            ElseIf tbdProf.type = ProfileTypes.ticValueProfile Then
                hrValue = tbdProf.value
                If tbdProf.schedule IsNot Nothing AndAlso tbdProf.schedule.values(i + 1) = 0 Then hrValue = tbdProf.setbackValue
            Else
                Return Nothing
            End If
            hrValue = hrValue * tbdProf.factor
            If hpType = HrlyProfType.GainProf Then hrValue = hrValue / peak
            newProf.Value(i) = hrValue
        Next

        Dim existing As clsHourlyProfile = profForm.AProfileLikeThisExists(newProf)
        If existing IsNot Nothing Then Return existing

        Dim profName As String = newProf.GenerateScheduleName(invert)
        If hpType = HrlyProfType.ThermoPrf Then
            profName = If(newProf.AllIdentical, CStr(peak), CStr(peak) & ", " & profName)
        End If
        newProf.Name = profName
        Dim n As Integer = 1
        While profForm.IsUsedName(newProf.Name)
            n += 1
            newProf.Name = profName & " (" & n & ")"
        End While
        newProf.GUID = System.Guid.NewGuid().ToString()
        profForm.profileList.Add(newProf, newProf.GUID)
        Return newProf
    End Function

    ''' <summary>
    ''' Adds a building schedule to the gain profiles as its on/off (1/0) hours under the schedule's
    ''' name, unless a profile with those values or that name is there already.
    ''' </summary>
    Private Sub ImportSchedule(ByVal tbdSchedule As TBD.schedule)
        Dim newProf As New clsHourlyProfile
        newProf.HPType = HrlyProfType.GainProf
        newProf.Name = tbdSchedule.name
        For i As Short = 0 To 23
            newProf.Value(i) = tbdSchedule.values(i + 1)
        Next
        If myGainProfForm.IsUsedName(newProf.Name) OrElse myGainProfForm.AProfileLikeThisExists(newProf) IsNot Nothing Then Exit Sub
        newProf.GUID = System.Guid.NewGuid().ToString()
        myGainProfForm.profileList.Add(newProf, newProf.GUID)
    End Sub

#End Region

#End Region
#End Region

End Class

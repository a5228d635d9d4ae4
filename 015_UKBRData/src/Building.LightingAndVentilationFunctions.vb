' Builds lighting and ventilation function profiles on TBD internal conditions and sets zone
' daylight factors for the design, notional and reference building files. Each profile routine
' looks up activity data with Project.ActivityLookupv4_1d for the internal gain's activity ID and
' does nothing when none is found. Otherwise it writes a comma-separated function string whose
' decimals always use a dot, whatever the current culture. ICAdjustLightingGain and SetDFTBDValues
' walk the TBD building, match zones by GUID in the SourceSet and dispatch on BuildFileType.
' ICByNotionalDaylightStrategy splits internal conditions by NotionalParasiticPower and can zero
' that value, which SetNotionalLightingFunction later reads, so the notional strings depend on
' whether the split ran first.
Option Strict Off
Option Explicit On

Imports System.Collections.ObjectModel
Imports UKBRData.LTCache

Imports TBD
Imports TCD
Imports TPD
Imports TSD
Imports TAS3D
Imports TPDx
Imports TPDX_Utils
Imports System.ComponentModel

Partial Public Class Building
    Implements IXmlSerialise

    ''' <summary>
    ''' Set internal condition ventilation profile to assume OFF when space is unoccupied
    ''' </summary>
    ''' <param name="tbdIC">TBD Internal Condition Object</param>
    ''' <param name="bOverHeat">Boolean indicates OverHeating Calc.</param>
    ''' <param name="bOccProfileExact">Boolean other profiles will be copied occupancy</param>
    Private Function SetVentilationFunction(ByVal tbdIC As TBD.InternalCondition, ByVal bOverHeat As Boolean, bOccProfileExact As Boolean) As Boolean
        ' The internal gain is shared by the internal condition, so the ventilation profile below
        ' is changed in place on the TBD model and no copy is returned.
        Dim tbdIG As TBD.InternalGain = tbdIC.GetInternalGain
        Dim tbdVentilationProfile As TBD.profile = tbdIG.GetProfile(UKBRProfileType.UKBRProfile_Ventilation)
        ' An unknown activity ID yields Nothing. The function then returns True and leaves the
        ' ventilation profile exactly as it was, so callers cannot tell a skip from a success.
        Dim activityData As HelperClasses.ActivityData = Me.Project.ActivityLookupv4_1d(tbdIG.activityID)
        If activityData Is Nothing Then
            Return True
        End If
        ' The fixed ventilation rate is people density times fresh air rate. For example, a
        ' density of 0.1 and a rate of 10 give 1, which becomes the fifth argument of the function
        ' string.
        Dim ventRate As Single = activityData.PeopleDensity * tbdIG.freshAirRate
        Dim OverheatLowerLimit As Single
        Dim OverheatUpperLimit As Single
        Dim tbdTermostat As TBD.profile

        tbdVentilationProfile.type = TBD.ProfileTypes.ticYearlyProfile
        ' The second assignment wins, so the profile ends as a function profile. The hourly
        ' yearlyValues written at the end of this function are stored on the same profile
        ' alongside the function string.
        tbdVentilationProfile.type = TBD.ProfileTypes.ticFunctionProfile
        ' The schedule is cleared and the factor reset to 1 so that no earlier schedule or scaling
        ' stays attached to the rewritten profile.
        tbdVentilationProfile.schedule = Nothing
        tbdVentilationProfile.factor = 1

        ' The thermostat's internal temperature profile sets the two temperature limits in the
        ' function string.
        tbdTermostat = tbdIC.GetThermostat.GetProfile(UKBRProfileType.UKBRProfile_InternalTemperature)

        ' Both limits sit 1 and 2 degrees above the highest setpoint. A value profile of 23 gives
        ' 24 and 25. For any other profile type no case matches, both limits stay 0, and the
        ' string carries "0,0".
        Select Case tbdTermostat.type
            Case TBD.ProfileTypes.ticValueProfile
                OverheatLowerLimit = tbdTermostat.value + 1
                OverheatUpperLimit = tbdTermostat.value + 2
            Case TBD.ProfileTypes.ticHourlyProfile
                ' The maximum starts at -50, so any realistic setpoint replaces it. Hourly values
                ' are read from indices 1 to 24; for hours at 21 and 23 the maximum is 23, giving
                ' limits 24 and 25.
                Dim TMax As Single = -50
                For i As Integer = 1 To 24
                    If tbdTermostat.hourlyValues(i) > TMax Then
                        TMax = tbdTermostat.hourlyValues(i)
                    End If
                Next
                OverheatLowerLimit = TMax + 1
                OverheatUpperLimit = TMax + 2
            Case TBD.ProfileTypes.ticYearlyProfile
                Dim TMax As Single = -50
                ' The yearly profile is scanned over all 8760 hours, indices 1 to 8760, and only
                ' the single highest value is kept.
                For i As Integer = 1 To 8760
                    If tbdTermostat.yearlyValues(i) > TMax Then
                        TMax = tbdTermostat.yearlyValues(i)
                    End If
                Next
                OverheatLowerLimit = TMax + 1
                OverheatUpperLimit = TMax + 2
        End Select

        ' CStr formats with the current culture, so the culture's decimal separator is swapped for
        ' a dot. For example, "24,5" under a comma culture becomes "24.5", which keeps the
        ' function string's commas as the only argument delimiters.
        Dim strOverHeatLowerLimit As String = CStr(OverheatLowerLimit).Replace(Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".")
        Dim strOverHeatUpperLimit As String = CStr(OverheatUpperLimit).Replace(Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".")

        Dim strventRate As String = CStr(ventRate).Replace(Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".")
        Dim strOverHeatFlag As String
        ' The sixth argument is "5" for an overheating calculation and "0" otherwise.
        If bOverHeat = True Then
            strOverHeatFlag = "5"
        Else : strOverHeatFlag = "0"
        End If
        ' With limits 24 and 25, a rate of 1 and overheating on, the result is
        ' "tmmvn,0,24,25,1,5,-50".
        tbdVentilationProfile.function = "tmmvn,0," & strOverHeatLowerLimit & "," & strOverHeatUpperLimit & "," & strventRate & "," & strOverHeatFlag & ",-50"

        ' In exact mode each hour copies the occupancy value unchanged. Otherwise the hours become
        ' a 0/1 switch: any positive occupancy gives 1, and zero or negative gives 0, so 0.3
        ' becomes 1.
        If bOccProfileExact = True Then
            For i As Integer = 1 To 8760
                tbdVentilationProfile.yearlyValues(i) = tbdIG.GetProfile(UKBRProfileType.UKBRProfile_Occupancy).yearlyValues(i)
            Next i
        Else
            For i As Integer = 1 To 8760
                ' The occupancy profile is fetched again from the gain on every one of the 8760
                ' iterations.
                If tbdIG.GetProfile(UKBRProfileType.UKBRProfile_Occupancy).yearlyValues(i) > 0 Then
                    tbdVentilationProfile.yearlyValues(i) = 1
                Else
                    tbdVentilationProfile.yearlyValues(i) = 0
                End If
            Next i
        End If

        ' Every path returns True, so the Boolean result carries no error information.
        Return True
    End Function

    ''' <summary>
    ''' Calls with the overheating flag and the 0/1 occupancy switch.
    ''' </summary>
    Public Function SetOverheatingVentFunction(tbdIC As TBD.InternalCondition) As Boolean
        ' Passes True for overheating and False for exact copying, so overheating runs get the "5"
        ' flag and a 0/1 occupancy switch.
        SetOverheatingVentFunction = SetVentilationFunction(tbdIC, True, False)
    End Function

    ''' <summary>
    ''' Builds the design-building lighting function for the zone's internal condition. The string
    ''' and numbers are chosen from the zone's APD type, display lighting, lamp data and daylight
    ''' control type, and the profile is rewritten in place.
    ''' </summary>
    Private Function SetLightingFunction(ByVal myZone As Zone, ByVal tbdIC As TBD.InternalCondition) As Boolean
        Dim tbdIG As TBD.InternalGain = tbdIC.GetInternalGain
        Dim tbdLightingProfile As TBD.profile = tbdIG.GetProfile(UKBRProfileType.UKBRProfile_Lighting)
        Dim sngAPDValue As Single
        'APD Value
        Select Case myZone.APD

            ' These APD multipliers scale lamp power in every branch below. An APD value not
            ' listed here leaves the multiplier at 0, which drops the lamp terms from the factor
            ' and the non-efficacy strings.
            Case APDType.None
                sngAPDValue = 1
            Case APDType.AutoOn_Dimmed
                sngAPDValue = 0.95!
            Case APDType.AutoOn_AutoOff, APDType.ManualOn_Dimmed
                sngAPDValue = 0.9!
            Case APDType.ManualOn_AutoOff
                sngAPDValue = 0.82!
        End Select

        Dim UkBspStandby As Single
        Dim UkBspTarget As Single
        Dim UkBRLuxLevels As Single
        Dim ukBRLamp1 As Single
        Dim UKBRLampOutput As Single
        Dim UkBspFun2 As Single
        Dim UKBRSPz1 As Single
        Dim UKBRADOF As Single
        Dim UKBrADONcount As Single
        Dim UKBRLampOutputfumc3 As Single
        Dim UKBrlampoutfunc4 As Single
        Dim UKBrlampoutfunc5 As Single
        Dim UKBRlampoutfunc6 As Single
        Dim UKBRTargetlampOutput As Single

        Dim UKBRLampVal As HelperClasses.ActivityData = Me.Project.ActivityLookupv4_1d(tbdIG.activityID)
        If UKBRLampVal Is Nothing Then
            Return True
        Else

            ' Display lighting from the activity data becomes the standby term. When it is zero it
            ' stays zero and is never rescaled.
            UkBspStandby = UKBRLampVal.DisplayLighting

            ' A non-zero value is rescaled by 15 over the zone's display lamp efficacy. With
            ' display lighting 10 and efficacy 30 the result is 15 / 30 * 10 = 5, and 4 when ATS
            ' is set. An efficacy of 0 is replaced by 0.01 to avoid division by zero, which gives
            ' 15000 for the same input.
            If UkBspStandby <> 0 Then
                UkBspTarget = myZone.DisplayLightingLampEfficacy
                If UkBspTarget = 0 Then
                    UkBspTarget = 0.01
                End If
                UkBspStandby = 15 / UkBspTarget * UkBspStandby
                If myZone.DisplayLightingATS = True Then
                    UkBspStandby = 0.8 * UkBspStandby
                End If
            End If

            ' This looked-up value is written, to one decimal place, as the second argument of
            ' every efficacy-based ("...le") function string below.
            UkBRLuxLevels = Functions.LampTypeEfficacyLookup(myZone)

            UKBRSPz1 = myZone.MinimumPercentage
            UKBRLampOutput = myZone.TargetIlluminance
            ukBRLamp1 = myZone.MinIlluminance

            UkBspFun2 = myZone.AreaCutOff
            ' The minimum output is the full output scaled by the minimum percentage. With 3 per
            ' 100 lux, a 500 lux target and 20 percent, func3 is 3 * 5 * 0.2 = 3 and func4 is 3 *
            ' 5 = 15.
            UKBRLampOutputfumc3 = myZone.LampEfficiencyPer100Lux * (myZone.TargetIlluminance / 100) * (myZone.MinimumPercentage / 100)
            UKBrlampoutfunc4 = myZone.LampEfficiencyPer100Lux * (myZone.TargetIlluminance / 100)
            UKBrlampoutfunc5 = myZone.TargetIlluminance
            UKBRlampoutfunc6 = myZone.MinIlluminance
            UKBRTargetlampOutput = myZone.ParasiticPower

            ' With a photocell timer clock the "on" count is 1 and the off-state parasitic term is
            ' 0. Without one the count is 0 and the zone's parasitic power is used instead. These
            ' values feed the photocell strings only.
            If myZone.PhotocellOnTimerClock = True Then
                UKBrADONcount = 1
                UKBRADOF = 0
            Else
                UKBrADONcount = 0
                UKBRADOF = myZone.ParasiticPower
            End If

            ' The profile value is the first non-zero hourly value of a yearly lighting profile,
            ' for example 0.8 when the first seven hours are 0. It stays 1 for other profile types
            ' or an all-zero year. It must be read here, before the branches below switch the type
            ' to a function profile.
            Dim Profilefunction As Single = 1
            If tbdLightingProfile.type = TBD.ProfileTypes.ticYearlyProfile Then
                Dim i As Integer = 1
                Do
                    If tbdLightingProfile.yearlyValues(i) <> 0 Then
                        Profilefunction = tbdLightingProfile.yearlyValues(i)
                        Exit Do
                    End If
                    i = i + 1
                Loop Until i > 365 * 24

            End If
            ' Each control type writes either an efficacy-based string or a power-based one,
            ' depending on bEfficacyLightingFunc. A control type not listed here leaves the
            ' profile untouched.
            Select Case myZone.DaylightControl

                Case DaylightControlType.None
                    'no daylight control, set the same as before
                    If myZone.bEfficacyLightingFunc = True Then

                        tbdLightingProfile.type = TBD.ProfileTypes.ticFunctionProfile
                        tbdLightingProfile.factor = 1
                        Dim strsptarget As String = Format(sngAPDValue, "0.00").Replace(Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".")
                        Dim strbsptarget As String = Format(UkBRLuxLevels, "0.0").Replace(Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".")

                        ' Formats with no decimals carry no decimal separator, so these need no
                        ' dot replacement.
                        Dim strlampoutput3 As String = Format(UKBRLampOutput, "0")
                        Dim strlampstandby3 As String = Format(UkBspStandby, "0.00").Replace(Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".")
                        tbdLightingProfile.function = "nlcle,0," & strsptarget & "," & strbsptarget & "," & strlampoutput3 & "," & strlampstandby3
                    Else
                        ' Without the efficacy function, only the factor changes and the profile
                        ' keeps its existing type. With func4 15, APD 0.9 and standby 5 the factor
                        ' is 15 * 0.9 + 5 = 18.5.
                        tbdLightingProfile.factor = UKBrlampoutfunc4 * sngAPDValue + UkBspStandby
                    End If

                Case DaylightControlType.Manual

                    If myZone.bEfficacyLightingFunc = True Then

                        tbdLightingProfile.type = TBD.ProfileTypes.ticFunctionProfile
                        tbdLightingProfile.factor = 1
                        Dim strsptarget As String = Format(sngAPDValue, "0.00").Replace(Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".")
                        Dim strbsptarget As String = Format(UkBRLuxLevels, "0.0").Replace(Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".")

                        Dim strSPz1 As String = Format(UKBRSPz1, "0.0").Replace(Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".")

                        Dim strlampoutput3 As String = Format(UKBRLampOutput, "0")
                        Dim strUkBspFun2 As String = Format(UkBspFun2, "0")
                        Dim strlampstandby3 As String = Format(UkBspStandby, "0.00").Replace(Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".")
                        ' Arguments in order: APD, lux level value, minimum percentage, target
                        ' illuminance, area cut-off, standby.
                        tbdLightingProfile.function = "mlcle,0," & strsptarget & "," & strbsptarget & "," & strSPz1 & "," & strlampoutput3 & "," & strUkBspFun2 & "," & strlampstandby3
                    Else
                        tbdLightingProfile.type = TBD.ProfileTypes.ticFunctionProfile
                        tbdLightingProfile.factor = 1
                        ' Both outputs are overwritten with APD, the first profile value and
                        ' standby folded in. With 15, 0.9, 0.8 and 5, func4 becomes 15.8; func3 of
                        ' 3 becomes 3 * 0.9 * 0.8 + 5 = 7.16.
                        UKBrlampoutfunc4 = UKBrlampoutfunc4 * sngAPDValue * Profilefunction + UkBspStandby
                        UKBRLampOutputfumc3 = UKBRLampOutputfumc3 * sngAPDValue * Profilefunction + UkBspStandby
                        Dim strSPz3 As String = Format(UKBrlampoutfunc5, "0")
                        Dim strSPz4 As String = Format(UKBRlampoutfunc6, "0")
                        Dim strSPz5 As String = Format(UKBrlampoutfunc4, "0.000").Replace(Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".")
                        Dim strSPz6 As String = Format(UKBRLampOutputfumc3, "0.000").Replace(Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".")
                        Dim strUkBspFun2 As String = Format(UkBspFun2, "0")
                        ' Arguments in order: minimum illuminance, target illuminance, full
                        ' output, minimum output, area cut-off.
                        tbdLightingProfile.function = "mlclg,0," & strSPz4 & "," & strSPz3 & "," & strSPz5 & "," & strSPz6 & "," & strUkBspFun2
                    End If

                Case DaylightControlType.PhotocellOnOff

                    If myZone.bEfficacyLightingFunc = True Then
                        tbdLightingProfile.type = TBD.ProfileTypes.ticFunctionProfile
                        tbdLightingProfile.factor = 1
                        Dim strsptarget As String = Format(sngAPDValue, "0.00").Replace(Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".")
                        Dim strbsptarget As String = Format(UkBRLuxLevels, "0.0").Replace(Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".")

                        Dim strSPz1 As String = Format(UKBRSPz1, "0.0").Replace(Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".")

                        Dim strlampoutput3 As String = Format(UKBRLampOutput, "0")
                        Dim strukBRLamp1 As String = Format(ukBRLamp1, "0")
                        Dim strparasitic As String = Format(UKBRTargetlampOutput, "0.00").Replace(Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".")
                        ' Written without decimals here, so the "on" count appears as "1" or "0".
                        Dim strADOn = Format(UKBrADONcount, "0")
                        Dim strlampstandby3 As String = Format(UkBspStandby, "0.00").Replace(Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".")
                        tbdLightingProfile.function = "plcle,0," & strsptarget & "," & strbsptarget & "," & strSPz1 & "," & strlampoutput3 & "," & strukBRLamp1 & "," & strparasitic & "," & strADOn & "," & strlampstandby3
                    Else
                        tbdLightingProfile.type = TBD.ProfileTypes.ticFunctionProfile
                        tbdLightingProfile.factor = 1

                        ' Photocell branches also add the zone's parasitic power to both outputs.
                        ' With 15, 0.9, 0.8, parasitic 0.5 and standby 5, func4 becomes 16.3.
                        UKBrlampoutfunc4 = UKBrlampoutfunc4 * sngAPDValue * Profilefunction + UKBRTargetlampOutput + UkBspStandby
                        UKBRLampOutputfumc3 = UKBRLampOutputfumc3 * sngAPDValue * Profilefunction + UKBRTargetlampOutput + UkBspStandby
                        Dim strukBRLamp1 As String = Format(UKBrlampoutfunc5, "0")
                        Dim strukBRLamp2 As String = Format(UKBRlampoutfunc6, "0")
                        Dim strtarget As String = Format(UKBrlampoutfunc4, "0.000").Replace(Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".")
                        Dim streffic As String = Format(UKBRLampOutputfumc3, "0.000").Replace(Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".")
                        ' This term is 0.00 when a timer clock is fitted, and the zone's parasitic
                        ' power otherwise.
                        Dim strADOF As String = Format(UKBRADOF, "0.00").Replace(Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".")
                        tbdLightingProfile.function = "plclg,0," & strukBRLamp1 & "," & strukBRLamp1 & "," & strtarget & "," & streffic & "," & strADOF
                    End If

                Case DaylightControlType.PhotocellDimming

                    If myZone.bEfficacyLightingFunc = True Then
                        'Funtion6 'plcle,0,<SPz1>,<BSPz1>,<OCCz1>,<lampoutput>,<lamp2>,<parasitic>,
                        'SPz2>,<lampstandby>
                        tbdLightingProfile.type = TBD.ProfileTypes.ticFunctionProfile
                        ' This string uses the same plcle layout as the on/off branch, but here
                        ' the "on" count is written with two decimals.
                        tbdLightingProfile.factor = 1
                        Dim strsptarget As String = Format(sngAPDValue, "0.00").Replace(Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".")
                        Dim strbsptarget As String = Format(UkBRLuxLevels, "0.0").Replace(Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".")
                        Dim strSPz1 As String = Format(UKBRSPz1, "0.0").Replace(Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".")
                        Dim strlampoutput As String = Format(UKBRLampOutput, "0")
                        Dim strukBRLamp2 As String = Format(ukBRLamp1, "0")
                        Dim strparasitic As String = Format(UKBRTargetlampOutput, "0.00").Replace(Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".")
                        Dim strADOn As String = Format(UKBrADONcount, "0.00").Replace(Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".")
                        Dim strlampstandby3 As String = Format(UkBspStandby, "0.00").Replace(Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".")
                        tbdLightingProfile.function = "plcle,0," & strsptarget & "," & strbsptarget & "," & strSPz1 & "," & strlampoutput & "," & strukBRLamp2 & "," & strparasitic & "," & strADOn & "," & strlampstandby3
                    Else
                        tbdLightingProfile.type = TBD.ProfileTypes.ticFunctionProfile
                        tbdLightingProfile.factor = 1
                        UKBrlampoutfunc4 = UKBrlampoutfunc4 * sngAPDValue * Profilefunction + UKBRTargetlampOutput + UkBspStandby
                        UKBRLampOutputfumc3 = UKBRLampOutputfumc3 * sngAPDValue * Profilefunction + UKBRTargetlampOutput + UkBspStandby
                        'Funtion5 'plclg,0,<ukbrlamp2>,<ukbrlamp1>,<blampoutput>, _
                        Dim strukBRLamp1 As String = Format(UKBrlampoutfunc5, "0")
                        Dim strukBRLamp2 As String = Format(UKBRlampoutfunc6, "0")
                        Dim strtarget As String = Format(UKBrlampoutfunc4, "0.000").Replace(Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".")
                        Dim streffic As String = Format(UKBRLampOutputfumc3, "0.000").Replace(Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".")
                        Dim strADOF As String = Format(UKBRADOF, "0.00").Replace(Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".")
                        ' Arguments in order: minimum illuminance, target illuminance, full
                        ' output, minimum output, off-state parasitic term.
                        tbdLightingProfile.function = "plclg,0," & strukBRLamp2 & "," & strukBRLamp1 & "," & strtarget & "," & streffic & "," & strADOF
                    End If

            End Select

        End If
        ' Reached for every daylight control type, including those that changed nothing.
        Return True

    End Function

    ''' <summary>
    ''' Builds the notional-building lighting function from fixed parameters. Only the zone's target
    ''' illuminance and NotionalParasiticPower come from the zone; the activity's dimming and
    ''' corridor flags pick the string.
    ''' </summary>
    Private Function SetNotionalLightingFunction(ByVal myZone As Zone, ByVal tbdIC As TBD.InternalCondition, tbdType As BuildFileType) As Boolean

        Dim tbdIG As TBD.InternalGain = tbdIC.GetInternalGain
        Dim tbdLightingProfile As TBD.profile = tbdIG.GetProfile(UKBRProfileType.UKBRProfile_Lighting)
        Dim UkBRLamp3 As Single
        Dim UKBRLampOutput As Single
        Dim UKBRTargetlampOutput As Single
        Dim UkBspStandby As Single
        Dim UKBRSPz1 As Single

        Dim UKBRLampVal As HelperClasses.ActivityData = Me.Project.ActivityLookupv4_1d(tbdIG.activityID)
        If UKBRLampVal Is Nothing Then
            Return True
        Else
            ' Display lighting from the activity data is the starting standby value.
            UkBspStandby = UKBRLampVal.DisplayLighting

            ' The first two string arguments are fixed at 1 and 55 for every notional zone.
            UKBRSPz1 = 1
            UkBRLamp3 = 55
            ' Standby is scaled by a fixed ratio, so display lighting of 10 becomes about 6.82.
            UkBspStandby = 0.6818181818181818 * (UkBspStandby)

            UKBRLampOutput = myZone.TargetIlluminance
            ' This value may already have been set to 0 by ICByNotionalDaylightStrategy for zones
            ' whose notional daylight factor is 0.
            UKBRTargetlampOutput = myZone.NotionalParasiticPower

            Dim Profilefunction As Single = 1
            If tbdLightingProfile.type = TBD.ProfileTypes.ticYearlyProfile Then
                Dim i As Integer = 1
                Do
                    If tbdLightingProfile.yearlyValues(i) <> 0 Then
                        Profilefunction = tbdLightingProfile.yearlyValues(i)
                        Exit Do
                    End If
                    i = i + 1
                Loop Until i > 365 * 24

            End If
            ' An activity ID of 0 leaves the profile untouched, even when the lookup above
            ' returned data.
            If tbdIG.activityID <> 0 Then
                tbdLightingProfile.type = TBD.ProfileTypes.ticFunctionProfile
                tbdLightingProfile.factor = 1
                ' Dimming is tested first, so an activity flagged as both dimming and corridor
                ' gets the plcle string.
                If (UKBRLampVal.bDimming = True) Then
                    'FUNCTION 'plcle,0,<SPz1>,<BSPz1>,<OCCz1>,<lampoutput>,<lamp2>,<parasitic>,<SPz2>,<lampstandby>
                    Dim UKBSP2 As Single = 0
                    Dim ukBspBase As Single = 0
                    ' Roof-lit zones write 0 for both the threshold and the base. Other zones use
                    ' half the target illuminance and 50, so a 400 lux target gives 200.
                    If myZone.TopLitSideLit = LitType.Roof_Lit Then
                        UKBSP2 = 0
                        ukBspBase = 0


                    Else
                        UKBSP2 = myZone.TargetIlluminance / 2
                        ukBspBase = 50


                    End If

                    Dim UKBSP1 As String = Format(UKBRSPz1, "0.00").Replace(Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".")
                    Dim UKBRADN2 As String = Format(UkBRLamp3, "0.0").Replace(Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".")
                    Dim UkBspBase2 As String = Format(ukBspBase, "0")

                    Dim strlampoutput3 As String = Format(UKBRLampOutput, "0")
                    Dim strukUpperThresh As String = Format(UKBSP2, "0")
                    Dim strparasitic3 As String = Format(UKBRTargetlampOutput, "0.00").Replace(Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".")
                    Dim strlampstandby3 As String = Format(UkBspStandby, "0.00").Replace(Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".")

                    ' For a side-lit 400 lux zone this gives
                    ' "plcle,0,1.00,55.0,50,400,200,<parasitic>,0,<standby>".
                    tbdLightingProfile.function = "plcle,0," & UKBSP1 & "," & UKBRADN2 & "," & UkBspBase2 & "," & strlampoutput3 & "," & strukUpperThresh & "," & strparasitic3 & ",0," & strlampstandby3
                ElseIf (UKBRLampVal.isCorridororCirculation = True) Then

                    Dim UKBSP1 As String = Format(UKBRSPz1, "0.00").Replace(Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".")
                    Dim UKBRADN2 As String = Format(UkBRLamp3, "0.0").Replace(Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".")

                    Dim strlampoutput3 As String = Format(UKBRLampOutput, "0")
                    Dim strlampstandby3 As String = Format(UkBspStandby, "0.00").Replace(Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".")

                    tbdLightingProfile.function = "nlcle,0," & UKBSP1 & "," & UKBRADN2 & "," & strlampoutput3 & "," & strlampstandby3
                Else
                    Dim UKBSP1 As String = Format(UKBRSPz1, "0.00").Replace(Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".")
                    Dim UKBRADN2 As String = Format(UkBRLamp3, "0.0").Replace(Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".")
                    ' The base of 100 and the threshold of 30 are fixed for every non-dimming,
                    ' non-corridor notional zone.
                    Dim ukBspBase2 As String = "100"
                    Dim strlampoutput3 As String = Format(UKBRLampOutput, "0")
                    Dim strukLowerthresh As String = Format(30, "0")
                    Dim strlampstandby3 As String = Format(UkBspStandby, "0.00").Replace(Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".")

                    tbdLightingProfile.function = "mlcle,0," & UKBSP1 & "," & UKBRADN2 & "," & ukBspBase2 & "," & strlampoutput3 & "," & strukLowerthresh & "," & strlampstandby3
                End If

            End If

        End If
        Return True


    End Function

    ''' <summary>
    ''' Builds the reference-building lighting function. Lamp power per 100 lux is 3.75 for office
    ''' storage spaces and 5.2 otherwise, scaled by the zone's target illuminance.
    ''' </summary>
    Private Function SetReferenceLightingFunction(ByVal myZone As Zone, ByVal tbdIC As TBD.InternalCondition, tbdType As BuildFileType) As Boolean

        Dim tbdIG As TBD.InternalGain = tbdIC.GetInternalGain
        Dim TIClamp As TBD.profile = tbdIG.GetProfile(UKBRProfileType.UKBRProfile_Lighting)
        Dim UKBRLampOutput As Single
        Dim UKBRLowerThresh As Single
        Dim UKBRTargetLamp As Single
        Dim UKBRRefLamp As Single
        Dim UkBspStandby As Single

        Dim sngReferenceLightingInternalGain As Single
        If myZone.IsOfficeStorageSpace Then
            sngReferenceLightingInternalGain = 3.75!
        Else
            sngReferenceLightingInternalGain = 5.2!
        End If
        If TIClamp.type = TBD.ProfileTypes.ticYearlyProfile Then
            Dim i As Integer = 1
            Do
                If TIClamp.yearlyValues(i) <> 0 Then
                    UkBspStandby = TIClamp.yearlyValues(i)

                    Exit Do

                End If

                i = i + 1
            Loop Until i > 365 * 24
        End If

        Dim UKBRLampVal As HelperClasses.ActivityData = Me.Project.ActivityLookupv4_1d(tbdIG.activityID)
        If UKBRLampVal Is Nothing Then
            Return True

        Else
            ' Display lighting from the activity data sets the standby term used in both lamp
            ' values below.
            UkBspStandby = UKBRLampVal.DisplayLighting
            UKBRRefLamp = 0
            ' With a 400 lux target and the 5.2 rate, the target lamp value is 5.2 * 4 = 20.8.
            UKBRTargetLamp = sngReferenceLightingInternalGain * (myZone.TargetIlluminance / 100)
            UKBRLampOutput = myZone.TargetIlluminance
            UKBRLowerThresh = 0

            ' Only activities that are neither corridors nor dimming get a function. All others
            ' keep their existing lighting profile, type included.
            If Not UKBRLampVal.isCorridororCirculation And Not UKBRLampVal.bDimming Then
                TIClamp.type = TBD.ProfileTypes.ticFunctionProfile
                TIClamp.factor = 1

                ' Standby is added to both values, so the reference value ends equal to the
                ' standby alone. With standby 2 the values are 22.8 and 2.
                UKBRTargetLamp += UkBspStandby
                UKBRRefLamp += UkBspStandby

                Dim strUpperThresh As String = Format(UKBRLampOutput, "0")
                Dim strLowerThresh As String = Format(UKBRLowerThresh, "0")
                Dim strTargetLamp As String = Format(UKBRTargetLamp, "0.00").Replace(Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".")
                Dim strRefLamp As String = Format(UKBRRefLamp, "0.00").Replace(Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".")

                ' With the numbers above the result is "mlclg,0,0,400,22.80,2.00,30".
                TIClamp.function = "mlclg,0," & strLowerThresh & "," & strUpperThresh & "," & strTargetLamp & "," & strRefLamp & ",30"
            End If

        End If

        Return True


    End Function

    ''' <summary>
    ''' Visits each internal condition in index order until GetIC returns Nothing. Only the first
    ''' zone of each condition decides the source zone, and conditions with no zone or no matched
    ''' zone are skipped. The return values of the profile routines are ignored.
    ''' </summary>
    Private Sub ICAdjustLightingGain(tbdBuilding As TBD.Building, tbdType As BuildFileType, mySourceSet As SourceSet, bgw As BackgroundWorker)
        ' Holds the code of the stage in progress, so a failure is reported as 2018, 2019 or 2020
        ' by build type.
        Dim ErrorProgress As Integer = 2018

        Try
            Dim i As Integer = 0
            While tbdBuilding.GetIC(i) IsNot Nothing

                Dim tbdIC As TBD.InternalCondition = tbdBuilding.GetIC(i)
                Dim myZone As Zone

                If tbdIC.GetZone(0) IsNot Nothing Then

                    Dim tbdZone As TBD.zone = tbdIC.GetZone(0)
                    myZone = mySourceSet.ZoneByGUID(tbdZone.GUID)

                    If myZone IsNot Nothing Then

                        Select Case tbdType
                            Case BuildFileType.Design
                                ErrorProgress = 2018
                                SetLightingFunction(myZone, tbdIC)

                            Case BuildFileType.Notional
                                ErrorProgress = 2019
                                SetNotionalLightingFunction(myZone, tbdIC, tbdType)

                            Case BuildFileType.Reference
                                ErrorProgress = 2020
                                SetReferenceLightingFunction(myZone, tbdIC, tbdType)

                        End Select

                    End If

                End If

                i = i + 1
            End While
        Catch ex As Exception
            ' Any exception ends the whole loop, leaving later internal conditions unprocessed,
            ' and is reported as progress -10 with the stage code when a worker is supplied.
            If bgw IsNot Nothing Then bgw.ReportProgress(-10, ErrorProgress)
        End Try
    End Sub

    ''' <summary>
    ''' Writes a daylight factor onto each TBD zone that has a matching source zone, by build type.
    ''' Zones without a match keep their current factor.
    ''' </summary>
    Private Sub SetDFTBDValues(tbdBuilding As TBD.Building, buildType As BuildFileType, mySourceSet As SourceSet, bgw As BackgroundWorker)
        Dim ErrorProgress As Integer = 2015
        Try
            Dim tbdZone As TBD.zone
            Dim myZone As Zone
            Dim y As Integer = 0

            While Not tbdBuilding.GetZone(y) Is Nothing
                tbdZone = tbdBuilding.GetZone(y)
                myZone = mySourceSet.ZoneByGUID(tbdZone.GUID)

                If myZone IsNot Nothing Then
                    Select Case buildType
                        Case BuildFileType.Design
                            ErrorProgress = 2015

                            ' For design photocell zones, the factor is used as is with a
                            ' back-space sensor and multiplied by 1.75 without one, so 2 becomes
                            ' 3.5. A user daylight factor always takes precedence over the design
                            ' value.
                            If myZone.DaylightControl = DaylightControlType.PhotocellDimming Or myZone.DaylightControl = DaylightControlType.PhotocellOnOff Then

                                If myZone.bBackSpaceSensor = True Then
                                    If myZone.bUserDaylightFactor Then
                                        tbdZone.daylightFactor = myZone.UserDaylightFactor


                                    Else
                                        tbdZone.daylightFactor = myZone.DesignDaylightFactor
                                    End If
                                Else
                                    If myZone.bUserDaylightFactor = True Then
                                        tbdZone.daylightFactor = myZone.UserDaylightFactor * 1.75


                                    Else
                                        tbdZone.daylightFactor = myZone.DesignDaylightFactor * 1.75
                                    End If

                                End If


                            Else
                                If myZone.bUserDaylightFactor = True Then
                                    tbdZone.daylightFactor = myZone.UserDaylightFactor


                                Else
                                    tbdZone.daylightFactor = myZone.DesignDaylightFactor

                                End If

                            End If

                        ' Notional zones use the 1.75 multiplier only for dimming activities that
                        ' are not roof-lit. A missing activity falls back to the plain notional
                        ' factor.
                        Case BuildFileType.Notional
                            ErrorProgress = 2016
                            Dim definition As HelperClasses.ActivityData = Nothing

                            definition = Me.Project.ActivityLookupv4_1d(myZone.ActivityID)
                            If definition IsNot Nothing Then
                                If definition.bDimming Then

                                    If myZone.TopLitSideLit = LitType.Roof_Lit Then
                                        tbdZone.daylightFactor = myZone.NotionalDaylightFactor
                                    Else
                                        tbdZone.daylightFactor = myZone.NotionalDaylightFactor * 1.75

                                    End If
                                Else
                                    tbdZone.daylightFactor = myZone.NotionalDaylightFactor
                                End If

                            Else
                                tbdZone.daylightFactor = myZone.NotionalDaylightFactor
                            End If

                        Case BuildFileType.Reference
                            ErrorProgress = 2017
                            tbdZone.daylightFactor = myZone.ReferenceDaylightFactor

                    End Select

                End If

                y = y + 1

            End While

        Catch ex As Exception
            ' Any exception stops the zone loop and reports progress -10 with the stage code 2015,
            ' 2016 or 2017.
            bgw.ReportProgress(-10, ErrorProgress)
        End Try


    End Sub

    ''' <summary>
    ''' Splits each internal condition so that all zones sharing one have the same
    ''' NotionalParasiticPower. The first distinct value stays on the original condition, and each
    ''' further value gets a copy made with AddIC, to which matching zones are moved. If GetIC later
    ''' reaches those copies in this loop, their zones share one value, so they yield a single entry
    ''' and are not split again.
    ''' </summary>
    Private Sub ICByNotionalDaylightStrategy(tbdBuilding As TBD.Building, mySourceSet As SourceSet)

        Dim j As Integer = 0
        While tbdBuilding.GetIC(j) IsNot Nothing
            Dim tbdIC As TBD.InternalCondition = tbdBuilding.GetIC(j)
            Dim tbdZone As TBD.zone
            Dim myZone As Zone
            Dim tbdNewIC As TBD.InternalCondition
            Dim bIdentified As Boolean

            ' Holds one representative zone per distinct parasitic power value, in the order the
            ' values are first met.
            Dim ICArray As Collection(Of Zone) = New Collection(Of Zone)
            Dim x As Integer = 0
            While tbdIC.GetZone(x) IsNot Nothing
                tbdZone = tbdIC.GetZone(x)
                ' Zones rejected by ZoneOKToImport are ignored entirely, so they neither add a
                ' value nor move.
                If ZoneOKToImport(tbdZone) = True Then
                    myZone = mySourceSet.ZoneByGUID(tbdZone.GUID)
                    ' A missing source zone shows a modal message and is skipped; processing
                    ' continues.
                    If myZone Is Nothing Then
                        'zone cannot be found lets not proceed.
                        MsgBox("Zone Name '" & tbdZone.name & "' assigned to Internal Condition '" & tbdIC.name & "' not found in generator zones list.", MsgBoxStyle.OkOnly, "Error")
                    Else
                        ' This mutates the shared source zone, so zones without notional daylight
                        ' group with zero-parasitic zones, and SetNotionalLightingFunction later
                        ' writes 0.00 for them.
                        If myZone.NotionalDaylightFactor = 0 Then
                            myZone.NotionalParasiticPower = 0
                        End If

                        bIdentified = False
                        ' Matching uses exact floating-point equality. Values 1.2, 0 and 1.2 give
                        ' two entries, 1.2 and 0.
                        For i = 0 To ICArray.Count - 1

                            If ICArray(i).NotionalParasiticPower = myZone.NotionalParasiticPower Then
                                bIdentified = True
                                Exit For
                            End If

                        Next
                        If bIdentified = False Then
                            ICArray.Add(myZone)
                        End If

                    End If

                End If

                x = x + 1

            End While
            For y As Integer = 0 To ICArray.Count - 1
                'first one assigned to original IC
                If y <> 0 Then
                    ' Entry 0 keeps the original condition. Each later entry gets a new condition
                    ' whose name gains a suffix such as "_ds_3-1" for condition 3, entry 1.
                    tbdNewIC = tbdBuilding.AddIC(tbdIC)
                    tbdNewIC.name = tbdNewIC.name & "_ds_" & j & "-" & y
                    'now assign correct zones
                    x = 0
                    ' After a zone is moved the index is not advanced, so the same slot is read
                    ' again. This relies on the unassignment removing that zone from tbdIC's zone
                    ' list.
                    While tbdIC.GetZone(x) IsNot Nothing
                        tbdZone = tbdIC.GetZone(x)
                        If ZoneOKToImport(tbdZone) = True Then
                            myZone = mySourceSet.ZoneByGUID(tbdZone.GUID)
                            If myZone Is Nothing Then
                                'zone cannot be found lets not proceed.
                                MsgBox("Zone Name '" & tbdZone.name & "' assigned to Internal Condition '" & tbdIC.name & "' not found in generator zones list.", MsgBoxStyle.OkOnly, "Error")
                                x = x + 1
                            Else
                                bIdentified = False
                                If ICArray(y).NotionalParasiticPower = myZone.NotionalParasiticPower Then
                                    bIdentified = True

                                End If

                                If bIdentified = True Then
                                    'assign to new IC
                                    tbdZone.AssignIC(tbdNewIC, True)
                                    'remove from tbdIC
                                    tbdZone.AssignIC(tbdIC, False)
                                Else
                                    x = x + 1
                                End If
                            End If
                        Else
                            x = x + 1
                        End If

                    End While
                End If
            Next
            ' The list is rebuilt for each internal condition, so values are never shared across
            ' conditions.
            ICArray = Nothing
            j = j + 1
        End While

    End Sub
End Class

Imports System.Globalization

Partial Public Class Building
    Implements TPDx.IXmlSerialise

#Region "TBD Functions"
    Private Function SetLightingFunction(ByVal myZone As Zone, ByVal tbdIC As TBD.InternalCondition) As Boolean
        'set lighting function to zone gain profile
        Dim tbdIg As TBD.InternalGain
        Dim tbdprofile As TBD.profile

        tbdIg = tbdIC.GetInternalGain
        tbdprofile = tbdIg.GetProfile(9)
        tbdIg.targetIlluminance = myZone.CurrentLights.GetZoneIlluminance

        ' 2011 regs

        'return control is comprised of the daylight control, the display factor and the constant illuminance control
        Dim iControl As Single
        Dim iConstantIlluminanceControlFactor As Single
        Dim iMaintenanceFactor As Single

        Dim iGain As Single
        Dim iEffic As Single
        Dim iMinimumPercentageLightLevel As Single
        Dim iDaylightSetpoint As Single
        Dim iDaylightLevelDeltaT As Single
        Dim iDaylightCutoff As Single
        Dim iFullOnOccupancyLoad As Single
        Dim iFullOnDaylightLevel As Single
        Dim iLightingLoadFractionDaylightCheck As Single
        Dim iIllumAtMinimumLuminaireLoad As Single
        Dim iDaylightControlOccupancyLoad As Single
        Dim iParasitics2 As Single
        Dim iPhotocellOnLighting As Single
        Dim iPhotocellOffLighting As Single
        Dim iDisplayLightFraction As Single
        Dim sMinLum As String
        Dim sDsetp As String
        Dim sDdelt As String
        Dim sCeff As String
        Dim sParas As String
        Dim sPhObc As String
        Dim sSwitchable As String
        Dim sGainOn As String
        Dim sGainOn2 As String
        Dim sAreaCut As String
        Dim sDisp As String
        Dim sMaint As String
        Dim sReg As String

        Dim OccCorrectionFactor As Single

        ' initialise parameters
        iGain = 0
        iEffic = 0
        iMinimumPercentageLightLevel = 0
        iDaylightSetpoint = 0
        iDaylightLevelDeltaT = 0
        iDaylightCutoff = 0
        iFullOnOccupancyLoad = 0
        iFullOnDaylightLevel = 0
        iLightingLoadFractionDaylightCheck = 0
        iIllumAtMinimumLuminaireLoad = 0
        iDaylightControlOccupancyLoad = 0
        iParasitics2 = 0
        iPhotocellOnLighting = 0
        iPhotocellOffLighting = 0

        Dim myZoneTPDx As TPDx.Zone = Nothing
        Dim bHasHeating As Boolean = False

        ' find the tpdx zone
        myZoneTPDx = Project.Building.TPDxSource.ZoneByGUID(myZone.GUID)
        If Not myZoneTPDx Is Nothing Then
            bHasHeating = Project.IsTPDxZoneHeatedAndNatVent(myZoneTPDx)
        End If

        ' England, and any country not listed, uses "1" and Wales uses "2". In Scotland "1"
        ' applies only to heated, naturally ventilated zones. If no TPDx zone matches the GUID,
        ' bHasHeating stays False and the result is "2".
        sReg = "1"
        Select Case Country
            Case Is = CountryType.England
                sReg = "1"
            Case Is = CountryType.Wales
                sReg = "2"
            Case Is = CountryType.Scotland
                If bHasHeating Then
                    sReg = "1"
                Else
                    sReg = "2"
                End If
        End Select

        'set return control factor
        Select Case myZone.CurrentLights.APD
            Case Is = APDType.None
                iControl = 1
            Case Is = APDType.AutoOn_Dimmed
                iControl = 0.95
            Case Is = APDType.AutoOn_AutoOff
                iControl = 0.9
            Case Is = APDType.ManualOn_Dimmed
                iControl = 0.9
            Case Is = APDType.ManualOn_AutoOff
                iControl = 0.82
        End Select

        'set constant illuminace control factor
        If myZone.CurrentLights.bConstantIlluminanceControl = True Then
            sCeff = Format(0.9, "0.000")
            iConstantIlluminanceControlFactor = 0.9
        Else
            sCeff = Format(1, "0.000")
            iConstantIlluminanceControlFactor = 1
        End If
        iMaintenanceFactor = CSng(myZone.CurrentLights.MaintenanceFactor)
        sMinLum = Format(iMinimumPercentageLightLevel, "0.0")

        ' get activity data
        Dim myAct As HelperClasses.ActivityData = Project.ActivityLookupv5_2(tbdIg.activityID)
        ' When the activity is not found, the function returns without writing a function string,
        ' but the target illuminance has already been set.
        If myAct Is Nothing Then
            Return True
        End If

        ' fraction electric display lighting
        iDisplayLightFraction = myAct.DisplayLighting
        If iDisplayLightFraction <> 0 Then
            Dim iElecCorrection As Single = myZone.CurrentLights.DisplayLightingLampEfficacy
            If iElecCorrection = 0 Then iElecCorrection = 0.01
            ' Display lighting is rescaled by 15 divided by the lamp efficacy. For example, an
            ' efficacy of 30 and a fraction of 0.5 give 15 / 30 * 0.5 = 0.25, and ATS then gives
            ' 0.2. A zero efficacy is replaced by 0.01 to avoid dividing by zero, which multiplies
            ' the fraction by 1500.
            iDisplayLightFraction = (15 / (iElecCorrection)) * iDisplayLightFraction
            If myZone.CurrentLights.DisplayLightingATS = True Then
                iDisplayLightFraction = 0.8 * iDisplayLightFraction
            End If
        End If

        'Lighting efficacy
        iEffic = Functions.LampTypeEfficacyLookup(myZone)

        ' light to power input voltage
        iMinimumPercentageLightLevel = myZone.CurrentLights.MinimumPercentage

        iDaylightSetpoint = myZone.CurrentLights.GetZoneIlluminance
        sDsetp = Format(iDaylightSetpoint, "0")
        If myZone.CurrentLights.bBackSpaceSensor = True Then
            iDaylightLevelDeltaT = 0
        Else
            ' Without a back-space sensor the delta is half the illuminance, so 500 gives 250.
            iDaylightLevelDeltaT = myZone.CurrentLights.GetZoneIlluminance / 2
        End If

        ' daylight cutoff as a percentage
        iDaylightCutoff = myZone.CurrentLights.AreaCutOff
        sAreaCut = Format(iDaylightCutoff, "0")


        ' determine maximum lighting load
        ' occupied load
        iFullOnOccupancyLoad = CSng(myZone.CurrentLights.GetLightingGain * (myZone.CurrentLights.MinimumPercentage / 100))
        ' unoccupied load
        iFullOnDaylightLevel = CSng(myZone.CurrentLights.GetLightingGain)

        ' daylight control power level
        iLightingLoadFractionDaylightCheck = myZone.CurrentLights.GetZoneIlluminance

        ' calculate load at minimum daylight level

        ' if daylight controls are manual this value is set at minimum daylight level
        If myZone.CurrentLights.DaylightControl = DaylightControlType.Manual Then
            ' daylight control occ power level
            iDaylightControlOccupancyLoad = CSng(myZone.CurrentLights.GetZoneIlluminance * (myZone.CurrentLights.MinimumPercentage / 100))
        Else
            If myZone.CurrentLights.bBackSpaceSensor = True Then
                iDaylightControlOccupancyLoad = 0
            Else
                ' halve delta lum if a daylight sensor
                iDaylightControlOccupancyLoad = CSng(myZone.CurrentLights.GetZoneIlluminance / 2)
            End If
        End If

        ' daylight parasitics
        iParasitics2 = CSng(myZone.CurrentLights.ParasiticPower)

        ' other parasitics 
        If myZone.CurrentLights.PhotocellOnTimerClock = True Then
            ' A photocell on a timer clock contributes no switchable parasitics. Otherwise the
            ' parasitic power is carried as iPhotocellOffLighting and later written in the sCeff
            ' field of plclg.
            iPhotocellOnLighting = 1
            iPhotocellOffLighting = 0
            sSwitchable = Format(0, "0")
            sParas = Format(0.0, "0.00")
        Else
            iPhotocellOnLighting = 0
            iPhotocellOffLighting = CSng(myZone.CurrentLights.ParasiticPower)
            sSwitchable = Format(myZone.CurrentLights.ParasiticPower, "0.00")
            sParas = sSwitchable
        End If

        ' occupancy correction
        OccCorrectionFactor = 1
        ' OccCorrectionFactor is the first non-zero hourly value of the yearly lighting profile.
        ' It stays 1 when the profile is not yearly or every hour is zero. Only the gain-based
        ' Manual and photocell branches multiply by it.
        If tbdprofile.type = TBD.ProfileTypes.Ptyp_Yearly Then
            Dim i As Integer
            For i = 1 To 8760
                If tbdprofile.yearlyValues(i) <> 0 Then
                    OccCorrectionFactor = tbdprofile.yearlyValues(i)
                    Exit For
                End If
            Next
        End If

        ' lighting function depends upon the daylight control
        ' set illuminance data and
        ' select appropriate lighting function

        Select Case myZone.CurrentLights.DaylightControl
            Case Is = DaylightControlType.None

                ' choose lighting gain type based on switch
                If myZone.CurrentLights.bEfficacyLightingFunc Then
                    ' efficacy based
                    tbdprofile.type = TBD.ProfileTypes.Ptyp_TaskLighting
                    tbdprofile.factor = 1
                    ' Values are formatted in the current culture, and the number decimal
                    ' separator is then swapped for "." because commas delimit the fields. For
                    ' example, "0,855" becomes "0.855".
                    sGainOn = Format(iControl * iConstantIlluminanceControlFactor, "0.000").Replace(CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".")
                    sGainOn2 = Format(iEffic, "0.0").Replace(CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".")
                    sDsetp = Format(iDaylightSetpoint, "0")
                    sDisp = Format(iDisplayLightFraction, "0.00").Replace(CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".")
                    sMaint = Format(iMaintenanceFactor, "0.00").Replace(CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".")

                    ' The fields are positional: a leading 0, then the control times the constant
                    ' illuminance factor, efficacy, illuminance setpoint, display fraction,
                    ' maintenance factor and region code.
                    tbdprofile.function = "nlcle,0," & sGainOn & "," & sGainOn2 & "," _
                                              & sDsetp & "," & sDisp & "," & sMaint & "," & sReg

                Else

                    'Gain switch'UKBR15
                    iGain = iFullOnDaylightLevel * iControl + iDisplayLightFraction
                    ' This branch changes only the factor. The existing profile type and values
                    ' are kept and scaled. For example, a gain of 10 with control 0.9 and display
                    ' 0.2 gives 9.2.
                    sGainOn = Format(iGain, "0.000").Replace(CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".")
                    tbdprofile.factor = iGain

                End If

            Case Is = DaylightControlType.Manual

                If myZone.CurrentLights.bEfficacyLightingFunc Then
                    ' efficacy based
                    tbdprofile.type = TBD.ProfileTypes.Ptyp_TaskLighting
                    tbdprofile.factor = 1
                    sGainOn = Format(iControl * iConstantIlluminanceControlFactor, "0.000").Replace(CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".")
                    sGainOn2 = Format(iEffic, "0.0").Replace(CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".")
                    sMinLum = Format(iMinimumPercentageLightLevel, "0.0").Replace(CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".")

                    sDsetp = Format(iDaylightSetpoint, "0")
                    sAreaCut = Format(iDaylightCutoff, "0")
                    sDisp = Format(iDisplayLightFraction, "0.00").Replace(CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".")
                    sParas = Format(iParasitics2, "0.00").Replace(CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".")
                    sMaint = Format(iMaintenanceFactor, "0.00").Replace(CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".")

                    tbdprofile.function = "mlcle,0," & sGainOn & "," & sGainOn2 & "," _
                                              & sMinLum & "," & sDsetp & "," & sAreaCut & "," & sDisp & "," & sParas & "," _
                                              & sMaint & "," & sReg

                Else
                    'Gain type
                    tbdprofile.type = TBD.ProfileTypes.Ptyp_TaskLighting
                    tbdprofile.factor = 1

                    'set gain values UKBR15
                    'Gain switch
                    sGainOn = Format(iFullOnDaylightLevel * iControl * OccCorrectionFactor + iDisplayLightFraction, "0.000").Replace(CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".")
                    sGainOn2 = Format((iFullOnOccupancyLoad * iControl * OccCorrectionFactor + iDisplayLightFraction), "0.000").Replace(CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".")


                    sDsetp = Format(iLightingLoadFractionDaylightCheck, "0")
                    sSwitchable = Format(iDaylightCutoff, "0")
                    ' The daylight setpoint is passed in both illuminance positions, followed by
                    ' the full gain, the minimum-percentage gain and the area cut-off.
                    tbdprofile.function = "mlclg,0," & sDsetp & _
                                            "," & sDsetp & "," & sGainOn & _
                                            "," & sGainOn2 & "," & sSwitchable
                End If

            Case Is = DaylightControlType.PhotocellOnOff
                If myZone.CurrentLights.bEfficacyLightingFunc Then
                    ' efficacy based
                    tbdprofile.type = TBD.ProfileTypes.Ptyp_TaskLighting
                    tbdprofile.factor = 1

                    ' gain was the efficacy times the control factor, now just the efficacy
                    sGainOn = Format(iControl * iConstantIlluminanceControlFactor, "0.000").Replace(CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".")
                    sGainOn2 = Format(iEffic, "0.0").Replace(CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".")
                    sMinLum = Format(iMinimumPercentageLightLevel, "0.0").Replace(CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".")

                    sDsetp = Format(iDaylightSetpoint, "0")
                    sDdelt = Format(iDaylightLevelDeltaT, "0")

                    ' changed from whole zone iParasticsPower2 to iParasitics2 = parasitics

                    sParas = Format(iParasitics2, "0.00").Replace(CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".")
                    sPhObc = Format(iPhotocellOnLighting, "0")
                    sDisp = Format(iDisplayLightFraction, "0.00").Replace(CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".")
                    sMaint = Format(iMaintenanceFactor, "0.00").Replace(CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".")

                    ' On/off control passes the setpoint in both illuminance positions, whereas
                    ' the dimming branch passes the setpoint and then the delta.
                    tbdprofile.function = "plcle,0," & sGainOn & "," & sGainOn2 & "," _
                                              & sMinLum & "," & sDsetp & "," & sDsetp & "," & sParas & "," _
                                              & sPhObc & "," & sDisp & "," & sMaint & "," & sReg

                Else

                    'Gain type
                    tbdprofile.type = TBD.ProfileTypes.Ptyp_TaskLighting
                    tbdprofile.factor = 1

                    'set gain values 
                    'Gain switch
                    sGainOn = Format(iFullOnDaylightLevel * iControl * OccCorrectionFactor + iParasitics2 + iDisplayLightFraction, "0.000").Replace(CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".")
                    sGainOn2 = Format((iFullOnOccupancyLoad * iControl * OccCorrectionFactor + iParasitics2 + iDisplayLightFraction), "0.000").Replace(CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".")

                    sDsetp = Format(iLightingLoadFractionDaylightCheck, "0")
                    sDdelt = Format(iDaylightControlOccupancyLoad, "0")
                    ' In this branch sCeff carries the photocell-off parasitics, not the constant
                    ' illuminance factor.
                    sCeff = Format(iPhotocellOffLighting, "0.00").Replace(CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".")
                    tbdprofile.function = "plclg,0," & sDsetp & "," & sDsetp & "," & sGainOn & _
                                        "," & sGainOn2 & "," & sCeff
                End If

            Case Is = DaylightControlType.PhotocellDimming
                If myZone.CurrentLights.bEfficacyLightingFunc Then
                    ' efficacy based
                    tbdprofile.type = TBD.ProfileTypes.Ptyp_TaskLighting
                    tbdprofile.factor = 1

                    ' gain was the efficacy times the control factor, now just the efficacy
                    sGainOn = Format(iControl * iConstantIlluminanceControlFactor, "0.000").Replace(CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".")
                    sGainOn2 = Format(iEffic, "0.0").Replace(CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".")
                    sMinLum = Format(iMinimumPercentageLightLevel, "0.0").Replace(CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".")

                    sDsetp = Format(iDaylightSetpoint, "0")
                    sDdelt = Format(iDaylightLevelDeltaT, "0")

                    ' changed from whole zone parasitics to just the user input parasitics
                    sParas = Format(iParasitics2, "0.00").Replace(CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".")
                    sPhObc = Format(iPhotocellOnLighting, "0.00").Replace(CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".")
                    sDisp = Format(iDisplayLightFraction, "0.00").Replace(CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".")
                    sMaint = Format(iMaintenanceFactor, "0.00").Replace(CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".")


                    tbdprofile.function = "plcle,0," & sGainOn & "," & sGainOn2 & "," _
                                              & sMinLum & "," & sDsetp & "," & sDdelt & "," & sParas & "," _
                                              & sPhObc & "," & sDisp & "," & sMaint & "," & sReg

                Else

                    'Gain type
                    tbdprofile.type = TBD.ProfileTypes.Ptyp_TaskLighting
                    tbdprofile.factor = 1

                    sGainOn = Format(iFullOnDaylightLevel * iControl * OccCorrectionFactor + iParasitics2 + iDisplayLightFraction, "0.000").Replace(CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".")
                    sGainOn2 = Format((iFullOnOccupancyLoad * iControl * OccCorrectionFactor + iParasitics2 + iDisplayLightFraction), "0.000").Replace(CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".")

                    sDsetp = Format(iLightingLoadFractionDaylightCheck, "0")
                    sDdelt = Format(iDaylightControlOccupancyLoad, "0")
                    sCeff = Format(iPhotocellOffLighting, "0.00").Replace(CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".")

                    ' Here the first illuminance field is the occupancy-load delta, where on/off
                    ' control passes the setpoint.
                    tbdprofile.function = "plclg,0," & sDdelt & "," & sDsetp & "," & sGainOn & _
                                            "," & sGainOn2 & "," & sCeff
                End If

        End Select

        Return True

    End Function

    Public Function SetOverheatingVentFunction(tbdIC As TBD.InternalCondition) As Boolean
        ' gain is the people gain for the zone times the fresh air rate 
        ' the profile is a setback profile where the normal on 
        ' time is the same as the gain.

        ' the set point profile in this case has a time average
        ' heating temperature (to disable heating) and a time average 
        ' cooling temperature (to enable cooling) 
        Return SetVentilationFunction(tbdIC, True, False)
    End Function

    Private Function SetVentilationFunction(tbdIC As TBD.InternalCondition, bOverHeat As Boolean, bOccProfileExact As Boolean) As Boolean
        ' gain is the people gain for the zone times the fresh air rate 
        ' the profile is a setback profile where the normal on 
        ' time is the same as the gain.

        ' the set point profile in this case has a time average
        ' heating temperature (to disable heating) and a time average 
        ' cooling temperature (to enable cooling) 

        'profile='tmmvn,0,TBH,TBC,GAIN,POFF
        '   TBH
        Dim tBH As String
        '   TBC
        Dim tBC As String
        '   GAIN
        Dim Gain As String

        Dim tbdIg As TBD.InternalGain
        Dim vGain As Single

        Dim tbdprofile As TBD.profile
        Dim tbdProfileSet As TBD.profile


        tbdIg = tbdIC.GetInternalGain

        tbdprofile = tbdIg.GetProfile(8)
        ' The gain is people density times fresh air rate, so 0.1 and 10 give 1. When the
        ' activity is not found, the function returns without writing a function string.
        Dim myAct As HelperClasses.ActivityData = Project.ActivityLookupv5_2(tbdIg.activityID)
        If myAct Is Nothing Then
            Return True
        End If
        vGain = myAct.PeopleDensity * tbdIg.freshAirRate


        tbdprofile.type = TBD.ProfileTypes.Ptyp_Yearly
        tbdprofile.type = TBD.ProfileTypes.Ptyp_TaskLighting

        tbdprofile.schedule = Nothing
        tbdprofile.factor = 1

        Dim tbdThermostat As TBD.Thermostat
        tbdThermostat = tbdIC.GetThermostat
        tbdProfileSet = tbdThermostat.GetProfile(2)

        Dim vHeat As Single
        Dim vCool As Single

        ' calculate a value for heating to turn it off permanently
        Select Case tbdProfileSet.type

            Case Is = TBD.ProfileTypes.Ptyp_Constant
                vHeat = tbdProfileSet.value + 1
                vCool = tbdProfileSet.value + 2
            Case Is = TBD.ProfileTypes.Ptyp_Daily
                ' find the maximum
                Dim vH As Single
                Dim i As Integer
                vH = -50
                For i = 1 To 24
                    If tbdProfileSet.hourlyValues(i) > vH Then
                        vH = tbdProfileSet.hourlyValues(i)
                    End If
                Next
                vHeat = vH + 1
                vCool = vH + 2
            Case Is = TBD.ProfileTypes.Ptyp_Yearly
                ' find the maximum
                Dim vH As Single
                Dim i As Integer
                vH = -50
                For i = 1 To 8760
                    If tbdProfileSet.yearlyValues(i) > vH Then
                        vH = tbdProfileSet.yearlyValues(i)
                    End If
                Next
                vHeat = vH + 1
                vCool = vH + 2
        End Select

        ' average low temperature for heating always on
        tBH = CStr(vHeat).Replace(CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".")
        ' average high temperature
        tBC = CStr(vCool).Replace(CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".")

        ' added gain value to the function
        Gain = CStr(vGain).Replace(CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".")
        ' turn off setback value
        Dim toffBack As String
        If bOverHeat Then
            ' The setback value is 5 only when bOverHeat is set, as SetOverheatingVentFunction
            ' passes it.
            toffBack = 5
        Else
            toffBack = 0
        End If

        tbdprofile.function = "tmmvn,0," & tBH & "," & tBC & "," & Gain & "," & toffBack & ",-50"

        Dim i2 As Integer
        ' In exact mode the hourly people profile is copied. Otherwise each hour becomes 1 when
        ' any people gain is present and 0 when it is not.
        If bOccProfileExact Then
            ' occupied profile same as people profile
            For i2 = 1 To 8760
                tbdprofile.yearlyValues(i2) = tbdIg.GetProfile(10).yearlyValues(i2)
            Next
        Else
            ' occupied profile normalised
            ' profile is 1 if gain is greater than 0, otherwise 0
            For i2 = 1 To 8760
                If tbdIg.GetProfile(10).yearlyValues(i2) > 0 Then
                    tbdprofile.yearlyValues(i2) = 1
                Else
                    tbdprofile.yearlyValues(i2) = 0
                End If
            Next
        End If

        Return True
    End Function
    ''' <summary>
    ''' creates internal conditions for NCM design days
    ''' hvac design day heating only
    ''' </summary>
    ''' <param name="tbdBuilding">TBD building</param>
    ''' <returns>Success</returns>
    ''' <remarks></remarks>
    Public Function CreateNCMHeatingDesignDay(ByVal tbdBuilding As TBD.Building) As Boolean
        ' purpose is to create a heating design day
        ' and a copy of each internal condition
        ' each must have the correct daytype and thermostat
        ' and weather data

        'create heating DD
        Dim tbdIcole As System.Collections.ObjectModel.Collection(Of TBD.InternalCondition)

        tbdIcole = New System.Collections.ObjectModel.Collection(Of TBD.InternalCondition)

        ' get new daytypes
        Dim tbdCalendar As TBD.Calendar
        tbdCalendar = tbdBuilding.GetCalendar
        Dim tbdDaytype As TBD.dayType
        tbdDaytype = tbdCalendar.AddDayType

        tbdDaytype.name = "NCM Design Day"
        tbdDaytype.description = "NCM Heating Design Day for sizing the actual building heating load"
        tbdDaytype.color = RGB(115, 115, 0)

        ' add heating design day
        Dim tbdHDD As TBD.HeatingDesignDay
        Dim tbdDD As TBD.DesignDay
        tbdHDD = tbdBuilding.AddHeatingDesignDay
        tbdHDD.name = "NCM Design Day"
        tbdDD = tbdHDD.GetDesignDay(0)
        tbdDD.repetitions = 0
        tbdDD.yearDay = 10
        tbdDD.name = "NCM Heat Loss"
        tbdDD.description = "Zero degree external temperature"
        tbdDD.SetDayType(tbdDaytype)
        ' set weather data
        Dim tbdWD As TBD.WeatherDay
        Dim i As Integer

        ' The day is fixed at 0 degrees with no solar radiation, 100% humidity and a 3 wind speed
        ' for every hour, so the result does not depend on the site weather file.
        tbdWD = tbdDD.GetWeatherDay
        For i = 1 To 24
            tbdWD.globalRadiation(i) = 0
            tbdWD.diffuseRadiation(i) = 0
            tbdWD.cloudCover(i) = 0
            tbdWD.dryBulb(i) = 0
            tbdWD.humidity(i) = 100
            tbdWD.windSpeed(i) = 3
            tbdWD.windDirection(i) = 0
        Next i

        Dim tbdIC As TBD.InternalCondition

        ' loop to create internal conditions

        ' store
        i = 0
        ' Existing conditions are gathered before any copy is added. AddIC below therefore works
        ' from a fixed list, and this scan stops at the first Nothing index.
        Do While tbdBuilding.GetIC(i) Is Nothing = False
            tbdIC = tbdBuilding.GetIC(i)
            tbdIcole.Add(tbdIC)
            i = i + 1
        Loop

        ' loop through imported IC's and create DD IC's 
        For Each tbdstoredic In tbdIcole

            ' add IC
            tbdIC = tbdBuilding.AddIC(tbdstoredic)
            ' modify IC's name
            tbdIC.name = tbdIC.name & " NCM Design Day"

            ' remove all other day types
            Dim tbdOtherDayType As TBD.dayType
            i = 1
            ' Day types are read from index 1, while GetIC and GetZone start at 0. Every day type,
            ' including the new design day, is cleared first, and only then is the design day
            ' enabled. Reversing these steps would leave it disabled.
            Do While tbdCalendar.dayTypes(i) Is Nothing = False
                tbdOtherDayType = tbdCalendar.dayTypes(i)
                tbdIC.SetDayType(tbdOtherDayType, False)
                i = i + 1
            Loop

            ' set daytype
            tbdIC.SetDayType(tbdDaytype, True)

            ' zero all effects
            ' set thermoregulation to none - just to be safe
            Dim tbdIG As TBD.InternalGain
            tbdIG = tbdIC.GetInternalGain

            Dim tbdprofile As TBD.profile
            ' Internal gain profiles 8 to 13 are forced to constant zero, so only fabric and
            ' infiltration losses drive the heating load.
            tbdprofile = tbdIG.GetProfile(8)
            tbdprofile.type = TBD.ProfileTypes.Ptyp_Constant
            tbdprofile.setbackValue = 0
            tbdprofile.value = 0
            tbdprofile.factor = 0

            tbdprofile = tbdIG.GetProfile(9)
            tbdprofile.type = TBD.ProfileTypes.Ptyp_Constant
            tbdprofile.setbackValue = 0
            tbdprofile.value = 0
            tbdprofile.factor = 0

            tbdprofile = tbdIG.GetProfile(10)
            tbdprofile.type = TBD.ProfileTypes.Ptyp_Constant
            tbdprofile.setbackValue = 0
            tbdprofile.value = 0
            tbdprofile.factor = 0

            tbdprofile = tbdIG.GetProfile(11)
            tbdprofile.type = TBD.ProfileTypes.Ptyp_Constant
            tbdprofile.setbackValue = 0
            tbdprofile.value = 0
            tbdprofile.factor = 0

            tbdprofile = tbdIG.GetProfile(12)
            tbdprofile.type = TBD.ProfileTypes.Ptyp_Constant
            tbdprofile.setbackValue = 0
            tbdprofile.value = 0
            tbdprofile.factor = 0

            tbdprofile = tbdIG.GetProfile(13)
            tbdprofile.type = TBD.ProfileTypes.Ptyp_Constant
            tbdprofile.setbackValue = 0
            tbdprofile.value = 0
            tbdprofile.factor = 0

            ' thermostat
            Dim tbdThermo As TBD.Thermostat
            tbdThermo = tbdIC.GetThermostat

            ' set heating setpoint
            Dim tbdProfileSet As TBD.profile
            tbdProfileSet = tbdThermo.GetProfile(1)

            tbdProfileSet.type = TBD.ProfileTypes.Ptyp_Constant
            ' A constant setpoint of 150 keeps heating demanded all day, so the result is the peak
            ' load at 0 degrees.
            tbdProfileSet.value = 150
            tbdProfileSet.factor = 1
            tbdProfileSet.setbackValue = 150

            ' set lower limit as well
            Dim o As Object
            Dim vlowerlimit As Single
            o = Nothing
            vlowerlimit = -50

            ' Only the first zone's lower limit is read. If there is no zone or no value, -50 is
            ' used.
            If tbdstoredic.GetZone(0) Is Nothing = False Then
                o = tbdstoredic.GetZone(0).GetLowerLimitForDeltaT
            End If

            If o Is Nothing = False Then
                vlowerlimit = o
            End If

            tbdProfileSet = tbdThermo.GetProfile(2)

            tbdProfileSet.type = TBD.ProfileTypes.Ptyp_Constant
            tbdProfileSet.value = vlowerlimit
            tbdProfileSet.factor = 1
            tbdProfileSet.setbackValue = vlowerlimit

            ' add IC to zones
            i = 0
            ' The copy is assigned to every zone that used the original condition.
            Do While tbdstoredic.GetZone(i) Is Nothing = False
                tbdstoredic.GetZone(i).AssignIC(tbdIC, True)
                i = i + 1
            Loop
        Next tbdstoredic

        ' empty temp collections
        tbdIcole = Nothing

        Return True

    End Function
#End Region
#Region "BRUKL CREATION"
    Public Function PrepareActualTPDx(fs As FileSet, Optional bgw As System.ComponentModel.BackgroundWorker = Nothing) As TPDx.Model

        Dim currentTask As String = ""
        Dim retTPDx As TPDx.Model = Nothing

        Try

            currentTask = "Cloning source HVAC data"
            ' Sizing and grouping work on a clone. The source model is left alone until the
            ' exclusion step below.
            retTPDx = Me.TPDxSource.Clone(Nothing)
            retTPDx.TPDFilePath = fs.TPDFile.FilePath

            ' The TSD list is rebuilt from every building set in the fileset, so paths carried
            ' over from the clone are dropped.
            retTPDx.TSDs.Clear()
            For Each bs In fs.BuildingSet
                For Each tsdfile In bs.TSDFiles
                    retTPDx.TSDs.Add(tsdfile.FilePath)
                Next
            Next

            currentTask = "Sizing flowrates"
            ' Flow rates are sized before coils.
            Me.SizeFlowRatesActual(retTPDx, bgw)

            currentTask = "Sizing coils"
            Me.SetupActualCoilSizing(retTPDx)


            'handle electric monitored globally

            ' create a dirct electric fuel type to  assign to group
            Dim eSource As TPDx.FuelSource = Nothing

            ' The first existing direct electric fuel source is reused, and a new one is added
            ' only when none exists.
            For Each fs2 In retTPDx.Plantroom.FuelSources
                If fs2.Type = TPDx.tpdxEnums.FuelType.fDirectElectric_2013 Then
                    eSource = fs2
                    Exit For
                End If
            Next

            If eSource Is Nothing Then
                eSource = New TPDx.FuelSource(TPDx.tpdxEnums.FuelType.fDirectElectric_2013)
                retTPDx.Plantroom.FuelSources.Add(eSource)
            End If

            ' When electric monitoring is active the electric fuel type is given a new electric group
            Dim electricGroup As New TPDx.ElecGroup(retTPDx.Plantroom)
            electricGroup.FuelSource = eSource
            electricGroup.Name = "Electrical Group - Monitored Direct Electric"
            retTPDx.Plantroom.ElectricGroups.Add(electricGroup)


            For Each sys In retTPDx.Systems
                ' CType fails when RegsObject is not a BRUKL_System. When it is Nothing, reading
                ' HVACMonitoring raises an error. Either way the Catch shows the step name and
                ' returns Nothing without assigning the model to the fileset.
                If CType(sys.RegsObject, TPDx.BRUKL_System).HVACMonitoring = True Then
                    For Each spsystem In sys.Members
                        For Each comp In spsystem.Components
                            ' Only zone heating components of monitored systems are moved into the
                            ' electric group. All other components keep their own group.
                            If comp.ComponentType = TPDx.tpdxEnums.ComponentType.ControlZoneHeating_2013 Then
                                Dim compZheat As TPDx.compZoneHeating = comp
                                compZheat.Group = electricGroup
                            End If
                        Next
                    Next
                End If
            Next

            ' Both the source model and the prepared copy get the same export flags, so the source
            ' is changed by this call too.
            ExcludeNonShellAsBuiltSystems(Me.TPDxSource)
            ExcludeNonShellAsBuiltSystems(retTPDx)

            'assign the final template model back to the fileset
            fs.TPDxTemplate = retTPDx

        Catch ex As Exception
            MsgBox("Error at step: " & currentTask & ", Error: " & ex.Message, MsgBoxStyle.OkOnly, "Error")
            retTPDx = Nothing
        End Try

        ' A pending cancellation discards the result even when every step finished, and also after
        ' a caught error.
        If Not bgw Is Nothing AndAlso bgw.CancellationPending Then
            retTPDx = Nothing
        End If

        Return retTPDx

    End Function

    Public Sub ExcludeNonShellAsBuiltSystems(tpdxModel As TPDx.Model)


        'If current BRUKL stage is As Built and Non-Shell As Built is desired,
        '   then set ExcludeFromExport to True for all HVAC so the baseline build can conduct LTO
        For Each sys In tpdxModel.Systems
            If Not sys Is Nothing Then

                Dim sysBreg As TPDx.BRUKL_System = sys.RegsObject
                ' The plain And evaluates all three conditions, so a system whose RegsObject is
                ' Nothing raises an error here. Systems that do not match are set back to False,
                ' which overwrites any earlier flag.
                If Me.Project.BRUKLData.Compliance.SHELL_AND_CORE = "YES" And _
                    Me.Project.BRUKLData.Compliance.eBR_STAGE = brStageType.AsBuilt And _
                    sysBreg.ShellAssumed.Type = TPDx.ShellAssumedType.ShellNotAssumed_2013 Then
                    sys.ExcludeFromExport = True
                Else
                    sys.ExcludeFromExport = False
                End If

            End If
        Next sys
    End Sub
#End Region
End Class

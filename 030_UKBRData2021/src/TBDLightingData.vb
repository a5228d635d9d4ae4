''' <summary>
''' Holds one zone's lighting parameters, copied by ExtractLightingDataFromZoneData from the zone's
''' current lights and the activity data, and derives numbers and display text from them. The
''' read-only properties recompute from the stored fields on every read, so they follow any later
''' change to those fields. The text properties return "-" where a value does not apply to the
''' zone's settings, such as efficacy when the efficacy lighting function is off.
''' </summary>
Public Class TBDLightingData
    Public Property DisplayLightingGain As Double
    Public Property DisplayLightingEfficacy As Double
    Public Property Efficacy As Double
    Public Property MinLightingPercentage As Double
    Public Property TargetIlluminance As Double
    Public Property MinIlluminance As Double
    Public Property AreaCutOff As Double
    Public Property PIR As APDType
    Public Property ParasiticPower As Double
    Public Property MinLightingGain As Double
    Public Property MaxLightingGain As Double
    Public Property HighLuxForLightingGain As Double
    Public Property ConstantIlluminanceControlFactor As Double
    Public Property MaintenanceFactor As Double
    Public Property DaylightControl As DaylightControlType
    Public Property SensorOnTimerClock As Boolean
    Public Property EfficacyLightingFunction As Boolean
    Public Property DisplayLightingTimerClock As Boolean
    Public Property BackSpaceSensor As Boolean = False
    Public ReadOnly Property PIRFactor() As Double
        Get
            ' Recomputed from the current PIR value on each read through the helper's coefficient
            ' lookup.
            Return APDTypeHelperMethods.GetAPDCoefficient(PIR)
        End Get
    End Property
    Public ReadOnly Property TimerClock() As Double
        Get
            ' Numeric form of SensorOnTimerClock: 1 when set, 0 otherwise.
            If SensorOnTimerClock Then Return 1
            Return 0
        End Get
    End Property
    Public ReadOnly Property UnoccupiedGain() As Double
        Get
            ' With the photocell on a timer clock the unoccupied gain is zero; otherwise the
            ' parasitic power stands as the unoccupied gain.
            If SensorOnTimerClock = True Then
                Return 0
            End If
            Return ParasiticPower
        End Get
    End Property
    Public ReadOnly Property LowLuxForLightingGain() As Double
        Get
            ' Under manual control the low lux point is a share of the target, e.g. target 500 lux
            ' at 20% gives 100 lux; every other control type uses MinIlluminance as stored.
            If DaylightControl = DaylightControlType.Manual Then
                Return TargetIlluminance * (MinLightingPercentage / 100.0)
            End If
            Return MinIlluminance
        End Get
    End Property
    Public ReadOnly Property EfficacyString() As String
        Get
            Dim strRes As String = ""
            ' EfficacyString and GeneralPowerDensityString are complementary: for a given
            ' EfficacyLightingFunction exactly one shows a number and the other shows "-".
            If EfficacyLightingFunction = True Then
                strRes = CStr(Efficacy)
            Else
                strRes = "-"
            End If
            Return strRes
        End Get
    End Property
    Public ReadOnly Property GeneralPowerDensityString() As String
        Get
            Dim strRes As String = ""
            If EfficacyLightingFunction = True Then
                strRes = "-"
            Else
                strRes = CStr(MaxLightingGain)
            End If
            Return strRes
        End Get
    End Property
    Public ReadOnly Property SensorTimerString() As String
        Get
            Dim strRes As String = ""
            ' Only the two photocell types give "Yes" or "No"; manual and none give "-", and any
            ' other enum value leaves the empty string set above.
            Select Case DaylightControl
                Case DaylightControlType.Manual, DaylightControlType.None
                    strRes = "-"
                Case DaylightControlType.PhotocellDimming, DaylightControlType.PhotocellOnOff
                    If SensorOnTimerClock Then
                        strRes = "Yes"
                    Else
                        strRes = "No"
                    End If
            End Select
            Return strRes
        End Get
    End Property
    Public ReadOnly Property DisplayLightingTimerClockString() As String
        Get
            ' The empty Then branch is deliberate: when both display gain and efficacy are zero,
            ' control drops through to return "-".
            If DisplayLightingGain = 0 AndAlso DisplayLightingEfficacy = 0 Then
            Else
                If DisplayLightingTimerClock Then
                    Return "Yes"
                Else
                    Return "No"
                End If
            End If
            Return "-"
        End Get
    End Property
    Public ReadOnly Property DisplayLightingEfficacyString() As String
        Get
            Dim strRes As String = ""
            ' A zero efficacy, which is what the extractor leaves when the activity has no display
            ' lighting, is shown as "-".
            If (DisplayLightingEfficacy = 0) Then
                strRes = "-"
            Else
                strRes = CStr(DisplayLightingEfficacy)
            End If
            Return strRes
        End Get
    End Property
    Public ReadOnly Property BackSpaceSensorString() As String
        Get
            Dim strRes As String = ""
            Select Case DaylightControl
                Case DaylightControlType.Manual, DaylightControlType.None
                    strRes = "-"
                Case DaylightControlType.PhotocellDimming, DaylightControlType.PhotocellOnOff
                    ' Same control-type rule as SensorTimerString, but reports BackSpaceSensor
                    ' instead of the timer clock flag.
                    If BackSpaceSensor Then
                        strRes = "Yes"
                    Else
                        strRes = "No"
                    End If
            End Select
            Return strRes
        End Get
    End Property
    Public Shared Function ExtractLightingDataFromZoneData(ByVal myZone As Zone, ByVal actData As HelperClasses.ActivityData) As TBDLightingData
        Dim myData As New TBDLightingData
        With myData
            .PIR = myZone.CurrentLights.APD
            .ConstantIlluminanceControlFactor = myZone.CurrentLights.ConstantIlluminanceControlFactor
            .MaintenanceFactor = myZone.CurrentLights.MaintenanceFactor
            .TargetIlluminance = myZone.CurrentLights.GetActualBuildingZoneIlluminance
            .MinIlluminance = myZone.CurrentLights.MinIlluminance
            .ParasiticPower = myZone.CurrentLights.ParasiticPower
            .AreaCutOff = myZone.CurrentLights.AreaCutOff
            .MinLightingPercentage = myZone.CurrentLights.MinimumPercentage
            .Efficacy = Functions.LampTypeEfficacyLookup(myZone)
            ' The high lux point reuses the same building zone illuminance as TargetIlluminance.
            .HighLuxForLightingGain = myZone.CurrentLights.GetActualBuildingZoneIlluminance
            .MaxLightingGain = myZone.CurrentLights.GetLightingGain
            ' Minimum gain is the full lighting gain scaled by the minimum percentage, e.g. gain
            ' 10 at 30% gives 3.
            .MinLightingGain = myZone.CurrentLights.GetLightingGain * (myZone.CurrentLights.MinimumPercentage / 100.0)
            .EfficacyLightingFunction = myZone.CurrentLights.bEfficacyLightingFunc
            .DaylightControl = myZone.CurrentLights.DaylightControl
            .SensorOnTimerClock = myZone.CurrentLights.PhotocellOnTimerClock
            .DisplayLightingTimerClock = myZone.CurrentLights.DisplayLightingATS
            .BackSpaceSensor = myZone.CurrentLights.bBackSpaceSensor
            .DisplayLightingGain = actData.DisplayLighting
            ' When the activity has no display lighting, both display fields stay zero, which
            ' makes the display text properties show "-".
            If .DisplayLightingGain <> 0 Then
                .DisplayLightingEfficacy = myZone.CurrentLights.DisplayLightingLampEfficacy
                If .DisplayLightingEfficacy = 0 Then
                    ' Replaces a zero lamp efficacy so the division on the next line cannot divide
                    ' by zero; the stored efficacy then reads 0.01.
                    .DisplayLightingEfficacy = 0.01
                End If
                ' Rescales the activity's display gain by 15 over the lamp efficacy, e.g. gain 20
                ' with efficacy 60 becomes 5; with efficacy forced to 0.01 the gain is multiplied
                ' by 1500.
                .DisplayLightingGain *= 15.0 / .DisplayLightingEfficacy
                If myZone.CurrentLights.DisplayLightingATS = True Then
                    ' A further 20% cut applies when the lights' display lighting flag is set, the
                    ' same flag copied into DisplayLightingTimerClock above.
                    .DisplayLightingGain *= 0.8
                End If
            End If
        End With
        Return myData
    End Function
End Class

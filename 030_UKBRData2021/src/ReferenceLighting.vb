''' <summary>
''' Builds reference-building lighting settings for a zone: full-output manual switching with a
''' maximum gain scaled from the zone's illuminance. It also tests whether two zones share the same
''' reference illuminance.
''' </summary>
Public Class ReferenceLighting


  Public Shared Function GenerateReferenceLightingDataForZone(myZone As IZone, actData As HelperClasses.ActivityData) As TBDLightingData

    If actData Is Nothing Then Throw New ArgumentNullException("actData")
    If myZone Is Nothing Then Throw New ArgumentNullException("myZone")

    Dim lightGain As Double = 0
    Dim areaCutOff As Double = 0
    Dim daylightControl As DaylightControlType = DaylightControlType.None

    ' Circulation spaces keep no daylight control and no area cut-off. All other spaces get manual
    ' daylight control with a cut-off of 30.
    If Not actData.isCorridororCirculation Then
      daylightControl = DaylightControlType.Manual
      areaCutOff = 30
    End If

    ' The maximum gain is this base times illuminance/100. At 500, an office storage zone gives
    ' 3.75 × 5 = 18.75 and other zones give 5.2 × 5 = 26.
    If myZone.IsOfficeStorageSpace Then lightGain = 3.75 Else lightGain = 5.2

    ' Target, high-lux and minimum illuminance all equal the zone's illuminance and the minimum
    ' output is 100 percent. Display gain passes through unscaled, unlike in the notional classes.
    Dim LightingData As New TBDLightingData With
      {
      .ConstantIlluminanceControlFactor = 1,
      .MaintenanceFactor = 1,
      .TargetIlluminance = myZone.CurrentLights.GetNotionalAndReferenceZoneIlluminance,
      .HighLuxForLightingGain = myZone.CurrentLights.GetNotionalAndReferenceZoneIlluminance,
      .MinIlluminance = myZone.CurrentLights.GetNotionalAndReferenceZoneIlluminance,
      .MaxLightingGain = lightGain * (myZone.CurrentLights.GetNotionalAndReferenceZoneIlluminance / 100),
      .MinLightingGain = 0.00,
      .EfficacyLightingFunction = False,
      .SensorOnTimerClock = False,
      .DisplayLightingGain = actData.DisplayLighting,
      .PIR = APDType.ManualOnOff,
      .DaylightControl = daylightControl,
      .ParasiticPower = 0,
      .AreaCutOff = areaCutOff,
      .MinLightingPercentage = 100,
      .DisplayLightingTimerClock = False,
      .BackSpaceSensor = False
      }

    Return LightingData

  End Function

  ''' <summary>
  ''' Method to determine if two zones are comparable as far as lighing comparisons.
  ''' </summary>
  ''' <returns>True or False</returns>
  Public Shared Function ReferenceDaylightStrategyComparerForICSplitting(zone1 As IZone, zone2 As IZone) As Boolean

    ' Unlike the notional comparers, this compares illuminance only and ignores daylight
    ' availability.
    If zone1 Is Nothing Then Throw New ArgumentNullException("zone1")
    If zone2 Is Nothing Then Throw New ArgumentNullException("zone2")

    Dim LL1 = zone1.CurrentLights
    Dim LL2 = zone2.CurrentLights
    Return IIf(LL1.GetNotionalAndReferenceZoneIlluminance = LL2.GetNotionalAndReferenceZoneIlluminance, True, False)

  End Function

End Class

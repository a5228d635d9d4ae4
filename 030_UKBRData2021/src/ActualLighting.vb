''' <summary>
''' Lighting rules of the actual building.
''' </summary>
Public Class ActualLighting

  ''' <summary>
  ''' Two zones share an internal condition when their lighting strategy is the same: the checks
  ''' depend on the first zone's daylight control (manual adds minimum percentage and area cut-off,
  ''' photocells add minimum percentage, parasitic power and timer clock); with an efficacy
  ''' function the maintenance factor must match too (and, under manual control, the parasitic
  ''' power).
  ''' </summary>
  Public Shared Function ActualDaylightStrategyComparerForICSplitting(zone1 As Zone, zone2 As Zone) As Boolean
    Dim L1 = zone1.CurrentLights
    Dim L2 = zone2.CurrentLights
    If Not (L1.bEfficacyLightingFunc = L2.bEfficacyLightingFunc AndAlso L1.APD = L2.APD AndAlso L1.DaylightControl = L2.DaylightControl AndAlso
            LightingEfficacyEfficiencyLookup(zone1) = LightingEfficacyEfficiencyLookup(zone2) AndAlso
            L1.DisplayLightingATS = L2.DisplayLightingATS AndAlso L1.DisplayLightingLampEfficacy = L2.DisplayLightingLampEfficacy AndAlso
            L1.bConstantIlluminanceControl = L2.bConstantIlluminanceControl AndAlso RoomIlluminanceLookup(zone1) = RoomIlluminanceLookup(zone2)) Then Return False
    Dim efficacyMatch As Boolean = Not L2.bEfficacyLightingFunc OrElse L1.MaintenanceFactor = L2.MaintenanceFactor
    Select Case L1.DaylightControl
      Case DaylightControlType.None
        Return efficacyMatch
      Case DaylightControlType.Manual
        Return L1.MinimumPercentage = L2.MinimumPercentage AndAlso L1.AreaCutOff = L2.AreaCutOff AndAlso
               efficacyMatch AndAlso (Not L2.bEfficacyLightingFunc OrElse L1.ParasiticPower = L2.ParasiticPower)
      Case DaylightControlType.PhotocellOnOff, DaylightControlType.PhotocellDimming
        Return L1.MinimumPercentage = L2.MinimumPercentage AndAlso L1.ParasiticPower = L2.ParasiticPower AndAlso
               L1.PhotocellOnTimerClock = L2.PhotocellOnTimerClock AndAlso efficacyMatch
    End Select
    Return False
  End Function

End Class

' Produces notional-building inputs for each UK region: lighting settings, a photovoltaic panel
' and hot-water secondary circulation figures. Each region's lighting class and PV class
' implements a shared interface, so a caller picks one and calls it per zone or per plant room.
' Lighting classes fill a TBDLightingData from the zone's current lights and its activity data,
' and choose controls by notional daylight and circulation use. Their comparers say whether two
' zones share one strategy. PV classes size a panel area from the building areas and the heat pump
' percentage, and return Nothing when that area is zero. The circulation class scales volume,
' length, power and loss from the hot-water area.
Imports TPDx2021
Imports TPDx2021.tpdxEnums


#Region "NotionalLighting"
''' <summary>
''' Wales notional lighting. It uses the same branches as the Scotland and England classes and
''' differs only in the display gain divisor, display efficacy, display timer clock and parasitic
''' power.
''' </summary>
Public Class NotionalLightingWales
  Implements INotionalLighting

  ''' <summary>
  ''' Starts from fixed base values, then sets the control values in one of three branches: daylit
  ''' zone, non-daylit circulation space, or other non-daylit space. Both arguments must be
  ''' non-null, and actData is checked first.
  ''' </summary>
  Function GenerateNotionalLightingDataForZone(myZone As IZone, actData As HelperClasses.ActivityData) As TBDLightingData Implements INotionalLighting.GenerateNotionalLightingDataForZone

    If actData Is Nothing Then Throw New ArgumentNullException("actData")
    If myZone Is Nothing Then Throw New ArgumentNullException("myZone")

    ' The display gain scales the activity's display lighting by 0.15/0.8 = 0.1875, so 10 becomes
    ' 1.875. Display efficacy is 80 only when some display lighting exists, and 0 otherwise.
    Dim LightingData As New TBDLightingData With
      {
     .ConstantIlluminanceControlFactor = 1,
     .MaintenanceFactor = 0.8,
     .TargetIlluminance = myZone.CurrentLights.GetNotionalAndReferenceZoneIlluminance,
     .Efficacy = 95,
     .EfficacyLightingFunction = True,
     .SensorOnTimerClock = False,
     .DisplayLightingGain = actData.DisplayLighting * (0.15 / 0.8),
     .DisplayLightingEfficacy = IIf(actData.DisplayLighting <> 0, 80, 0),
     .DisplayLightingTimerClock = True,
     .BackSpaceSensor = False
     }

    ' Any positive notional daylight factor selects photocell dimming. A factor of zero or below
    ' falls to manual control.
    If myZone.CurrentLights.NotionalDaylightFactor > 0 Then
      ' Zones that are not roof lit keep at least 50 percent lighting output while dimming.
      ' Roof-lit zones may dim down to 0 percent.
      If myZone.TopLitSideLit <> LitType.Roof_Lit Then
        LightingData.MinIlluminance = 0
        LightingData.MinLightingPercentage = 50
      Else
        LightingData.MinIlluminance = 0
        LightingData.MinLightingPercentage = 0
      End If

      ' Daylit zones get these three controls whatever their lit type. AreaCutOff is not set in
      ' this branch.
      LightingData.PIR = APDType.ManualOn_AutoOff
      LightingData.DaylightControl = DaylightControlType.PhotocellDimming
      LightingData.ParasiticPower = 0.05

    Else
      ' Without daylight, circulation spaces get manual on/off switching with no parasitic load
      ' and no area cut-off. Other spaces get auto-off with 0.05 parasitic power and an area
      ' cut-off of 30.
      If actData.isCorridororCirculation Then
        LightingData.PIR = APDType.ManualOnOff
        LightingData.ParasiticPower = 0
        LightingData.AreaCutOff = 0
        LightingData.MinLightingPercentage = 0
        ' MinIlluminance copies TargetIlluminance, which the initializer has already set from the
        ' zone's lights, so the minimum equals the target. This line depends on coming after that
        ' initializer.
        LightingData.MinIlluminance = LightingData.TargetIlluminance
        LightingData.DaylightControl = DaylightControlType.Manual
      Else
        LightingData.PIR = APDType.ManualOn_AutoOff
        LightingData.ParasiticPower = 0.05
        LightingData.AreaCutOff = 30
        LightingData.MinLightingPercentage = 0
        LightingData.MinIlluminance = LightingData.TargetIlluminance
        LightingData.DaylightControl = DaylightControlType.Manual
      End If
    End If

    Return LightingData

  End Function


  ''' <summary>
  ''' Result starts True and each check can only set it to False. It stays True only when both zones
  ''' have the same notional/reference illuminance and the same notional daylight availability, and
  ''' the order of the two checks does not change the outcome.
  ''' </summary>
  Function NotionalDaylightStrategyComparerForICSplitting(zone1 As IZone, zone2 As IZone) As Boolean Implements INotionalLighting.NotionalDaylightStrategyComparerForICSplitting

    If zone1 Is Nothing Then Throw New ArgumentNullException("zone1")
    If zone2 Is Nothing Then Throw New ArgumentNullException("zone2")

    Dim LL1 = zone1.CurrentLights
    Dim LL2 = zone2.CurrentLights

    Dim Result As Boolean = True

    ' Illuminance is compared with exact equality, so any difference at all counts as a mismatch.
    If LL1.GetNotionalAndReferenceZoneIlluminance <> LL2.GetNotionalAndReferenceZoneIlluminance Then
      Result = False
    End If

    If LL1.IsNotionalDaylightAvailable <> LL2.IsNotionalDaylightAvailable Then
      Result = False
    End If

    Return Result


  End Function

End Class


''' <summary>
''' Scotland notional lighting. It uses the same branch logic as Wales, but with a display gain
''' divisor of 0.95, a display efficacy of 95, no display timer clock and a parasitic power of 0.1.
''' </summary>
Public Class NotionalLightingScotland
  Implements INotionalLighting

  Function GenerateNotionalLightingDataForZone(myZone As IZone, actData As HelperClasses.ActivityData) As TBDLightingData Implements INotionalLighting.GenerateNotionalLightingDataForZone

    If actData Is Nothing Then Throw New ArgumentNullException("actData")
    If myZone Is Nothing Then Throw New ArgumentNullException("myZone")

    ' Display gain is DisplayLighting × 0.15/0.95, about 0.158, so 10 gives roughly 1.58. Display
    ' efficacy is 95 only when display lighting is non-zero.
    Dim LightingData As New TBDLightingData With
      {
    .ConstantIlluminanceControlFactor = 1,
    .MaintenanceFactor = 0.8,
    .TargetIlluminance = myZone.CurrentLights.GetNotionalAndReferenceZoneIlluminance,
    .Efficacy = 95,
    .EfficacyLightingFunction = True,
    .SensorOnTimerClock = False,
    .DisplayLightingGain = actData.DisplayLighting * (0.15 / 0.95),
    .DisplayLightingEfficacy = IIf(actData.DisplayLighting <> 0, 95, 0),
    .DisplayLightingTimerClock = False,
    .BackSpaceSensor = False
    }

    ' Daylit branch: photocell dimming with 0.1 parasitic power. The 50 percent output floor
    ' applies unless the zone is roof lit.
    If myZone.CurrentLights.NotionalDaylightFactor > 0 Then
      If myZone.TopLitSideLit <> LitType.Roof_Lit Then
        LightingData.MinIlluminance = 0
        LightingData.MinLightingPercentage = 50
      Else
        LightingData.MinIlluminance = 0
        LightingData.MinLightingPercentage = 0
      End If

      LightingData.PIR = APDType.ManualOn_AutoOff
      LightingData.DaylightControl = DaylightControlType.PhotocellDimming
      LightingData.ParasiticPower = 0.1

    Else
      ' Non-daylit branch: circulation spaces get manual on/off switching with zero parasitic
      ' power and zero cut-off. Other spaces get auto-off, 0.1 parasitic power and a cut-off of
      ' 30. Both hold MinIlluminance at the target set above.
      If actData.isCorridororCirculation Then
        LightingData.PIR = APDType.ManualOnOff
        LightingData.ParasiticPower = 0
        LightingData.AreaCutOff = 0
        LightingData.MinLightingPercentage = 0
        LightingData.MinIlluminance = LightingData.TargetIlluminance
        LightingData.DaylightControl = DaylightControlType.Manual
      Else
        LightingData.PIR = APDType.ManualOn_AutoOff
        LightingData.ParasiticPower = 0.1
        LightingData.AreaCutOff = 30
        LightingData.MinLightingPercentage = 0
        LightingData.MinIlluminance = LightingData.TargetIlluminance
        LightingData.DaylightControl = DaylightControlType.Manual
      End If
    End If

    Return LightingData

  End Function

  ''' <summary>
  ''' Applies the same two-part equality test as the Wales comparer: illuminance and daylight
  ''' availability must both match.
  ''' </summary>
  Function NotionalDaylightStrategyComparerForICSplitting(zone1 As IZone, zone2 As IZone) As Boolean Implements INotionalLighting.NotionalDaylightStrategyComparerForICSplitting

    If zone1 Is Nothing Then Throw New ArgumentNullException("zone1")
    If zone2 Is Nothing Then Throw New ArgumentNullException("zone2")

    Dim LL1 = zone1.CurrentLights
    Dim LL2 = zone2.CurrentLights

    Dim Result As Boolean = True

    If LL1.GetNotionalAndReferenceZoneIlluminance <> LL2.GetNotionalAndReferenceZoneIlluminance Then
      Result = False
    End If

    If LL1.IsNotionalDaylightAvailable <> LL2.IsNotionalDaylightAvailable Then
      Result = False
    End If

    Return Result

  End Function

End Class

''' <summary>
''' England notional lighting. Its values and branches match the Scotland class line for line, so a
''' change to one region's figures has to be made separately in each class.
''' </summary>
Public Class NotionalLightingEngland
  Implements INotionalLighting

  Function GenerateNotionalLightingDataForZone(myZone As IZone, actData As HelperClasses.ActivityData) As TBDLightingData Implements INotionalLighting.GenerateNotionalLightingDataForZone

    If actData Is Nothing Then Throw New ArgumentNullException("actData")
    If myZone Is Nothing Then Throw New ArgumentNullException("myZone")

    Dim LightingData As New TBDLightingData With
      {
    .ConstantIlluminanceControlFactor = 1,
    .MaintenanceFactor = 0.8,
    .TargetIlluminance = myZone.CurrentLights.GetNotionalAndReferenceZoneIlluminance,
    .Efficacy = 95,
    .EfficacyLightingFunction = True,
    .SensorOnTimerClock = False,
    .DisplayLightingGain = actData.DisplayLighting * (0.15 / 0.95),
    .DisplayLightingEfficacy = IIf(actData.DisplayLighting <> 0, 95, 0),
    .DisplayLightingTimerClock = False,
    .BackSpaceSensor = False
    }

    ' A positive notional daylight factor gives photocell dimming and 0.1 parasitic power. The
    ' minimum output is 50 percent unless the zone is roof lit, and 0 percent when it is.
    If myZone.CurrentLights.NotionalDaylightFactor > 0 Then
      If myZone.TopLitSideLit <> LitType.Roof_Lit Then
        LightingData.MinIlluminance = 0
        LightingData.MinLightingPercentage = 50
      Else
        LightingData.MinIlluminance = 0
        LightingData.MinLightingPercentage = 0
      End If

      LightingData.PIR = APDType.ManualOn_AutoOff
      LightingData.DaylightControl = DaylightControlType.PhotocellDimming
      LightingData.ParasiticPower = 0.1

    Else
      ' Without daylight, the circulation test chooses between two setups. One is manual on/off
      ' with no parasitic load or cut-off. The other is auto-off with 0.1 parasitic power and a
      ' cut-off of 30.
      If actData.isCorridororCirculation Then
        LightingData.PIR = APDType.ManualOnOff
        LightingData.ParasiticPower = 0
        LightingData.AreaCutOff = 0
        LightingData.MinLightingPercentage = 0
        LightingData.MinIlluminance = LightingData.TargetIlluminance
        LightingData.DaylightControl = DaylightControlType.Manual
      Else
        LightingData.PIR = APDType.ManualOn_AutoOff
        LightingData.ParasiticPower = 0.1
        LightingData.AreaCutOff = 30
        LightingData.MinLightingPercentage = 0
        LightingData.MinIlluminance = LightingData.TargetIlluminance
        LightingData.DaylightControl = DaylightControlType.Manual
      End If
    End If

    Return LightingData

  End Function

  ''' <summary>
  ''' Returns True only if illuminance and notional daylight availability both match between the two
  ''' zones.
  ''' </summary>
  Function NotionalDaylightStrategyComparerForICSplitting(zone1 As IZone, zone2 As IZone) As Boolean Implements INotionalLighting.NotionalDaylightStrategyComparerForICSplitting

    If zone1 Is Nothing Then Throw New ArgumentNullException("zone1")
    If zone2 Is Nothing Then Throw New ArgumentNullException("zone2")

    Dim LL1 = zone1.CurrentLights
    Dim LL2 = zone2.CurrentLights

    Dim Result As Boolean = True

    If LL1.GetNotionalAndReferenceZoneIlluminance <> LL2.GetNotionalAndReferenceZoneIlluminance Then
      Result = False
    End If

    If LL1.IsNotionalDaylightAvailable <> LL2.IsNotionalDaylightAvailable Then
      Result = False
    End If

    Return Result

  End Function

End Class
#End Region

#Region "NotionalSecondaryCirculation"
''' <summary>
''' Notional secondary circulation with fixed tank values: insulation thickness 50 and no timer
''' switch. Each sizing function applies one formula for England, Scotland and Wales and throws
''' NotImplementedException for any other country.
''' </summary>
Public Class NotionalSecondaryCirculation
  Implements INotionalSecondaryCirculation

  ''' <summary>
  ''' Only read, never assigned in this class, so TankLoss works from the same thickness on every
  ''' call.
  ''' </summary>
  Private _TankInsulationThickness As Double = 50
  Private _HasTimerSwitch As Boolean = False


  Public ReadOnly Property TankInsulationThickness As Double Implements INotionalSecondaryCirculation.TankInsulationThickness
    Get
      Return _TankInsulationThickness
    End Get
  End Property

  Public ReadOnly Property HasTimerSwitch As Boolean Implements INotionalSecondaryCirculation.HasTimerSwitch
    Get
      Return _HasTimerSwitch
    End Get
  End Property

  ''' <summary>
  ''' Tank volume is 0.8 per unit of hot-water area, so an area of 100 gives 80. A zero or negative
  ''' area throws, whereas the loop-length check accepts zero.
  ''' </summary>
  Public Function TankVolume(HWSArea As Double, Country As UKBRData2021.CountryType) As Double Implements INotionalSecondaryCirculation.TankVolume
    If HWSArea <= 0 Then Throw New ArgumentException(String.Format("{0} must be bigger than zero.", NameOf(HWSArea)))
    Select Case Country
      Case CountryType.England, CountryType.Scotland, CountryType.Wales
        Return 0.8 * HWSArea
      Case Else
        Throw New NotImplementedException
    End Select

  End Function

  ''' <summary>
  ''' Loop length grows with the square root of the area: 4 × √100 = 40. An area of zero gives 0.
  ''' </summary>
  Public Function SecondaryCircLoopLength(HWSArea As Double, Country As UKBRData2021.CountryType) As Double Implements INotionalSecondaryCirculation.SecondaryCircLoopLength

    If HWSArea < 0 Then Throw New ArgumentException(String.Format("{0} cannot be negative.", NameOf(HWSArea)))

    Select Case Country
      Case CountryType.England, CountryType.Scotland, CountryType.Wales
        Return 4 * Math.Sqrt(HWSArea)
      Case Else
        Throw New NotImplementedException
    End Select

  End Function

  ''' <summary>
  ''' Pump power is a fixed 42 plus 0.25 per unit of loop length, all divided by 500. A loop of 40
  ''' gives (10 + 42) / 500 = 0.104, and a zero loop still gives 0.084.
  ''' </summary>
  Public Function SecondaryCircPumpPower(loopLength As Double, Country As UKBRData2021.CountryType) As Double Implements INotionalSecondaryCirculation.SecondaryCircPumpPower

    If loopLength < 0 Then Throw New ArgumentException(String.Format("{0} cannot be negative.", NameOf(loopLength)))

    Select Case Country
      Case CountryType.England, CountryType.Scotland, CountryType.Wales
        Return ((0.25 * loopLength + 42) / 500)
      Case Else
        Throw New NotImplementedException
    End Select

  End Function

  ''' <summary>
  ''' Loss is linear at 8 per unit of loop length, so a loop of 40 gives 320.
  ''' </summary>
  Public Function SecondaryCircLoss(loopLength As Double, Country As UKBRData2021.CountryType) As Double Implements INotionalSecondaryCirculation.SecondaryCircLoss

    If loopLength < 0 Then Throw New ArgumentException(String.Format("{0} cannot be negative.", NameOf(loopLength)))

    Select Case Country
      Case CountryType.England, CountryType.Scotland, CountryType.Wales
        Return loopLength * 8
      Case Else
        Throw New NotImplementedException
    End Select

  End Function

  ''' <summary>
  ''' Takes no arguments because both the insulation type and the thickness are fixed in this class.
  ''' The loss value itself comes from BRUKLTankLossesCalculator.
  ''' </summary>
  Public Function TankLoss() As Double Implements INotionalSecondaryCirculation.TankLoss
    ' Factory-fitted insulation of the fixed 50 thickness.
    Return BRUKLTankLossesCalculator.CalculateTankLoss(TankInsulation.FactoryFittedInsulation, TankInsulationThickness)

  End Function

End Class
#End Region

#Region "NotionalPV"

''' <summary>
''' Wales notional PV: a panel with a fixed specification whose area is the smaller of half the roof
''' area and a tenth of the total floor area.
''' </summary>
Public Class NotionalPVWales
  Implements INotionalPV

  ''' <summary>
  ''' Tilt and orientation values copied into each generated panel.
  ''' </summary>
  Private Const _panelInclination As Double = 30
  Private Const _panelOrientation As Double = 180
  Private Const _panelCalcType As tpdxEnums.PanelCalcType = tpdxEnums.PanelCalcType.EfficiencyMethod
  Private Const _panelName As String = "Notional PV Panel"
  Private Const _panelMulti As Integer = 1


  ''' <summary>
  ''' Validates the inputs, sizes the area, and returns Nothing instead of a panel when the area is
  ''' zero, so callers must handle a missing panel. plant and areas must be non-null and
  ''' actualHeatPumpProp must lie within 0–100. fuelSource is passed through without a check.
  ''' </summary>
  Public Function GenerateNotionalPVPanel(plant As Plantroom, areas As IAreaCalculator, actualHeatPumpProp As Double, fuelSource As TPDx2021.IFuelSource) As PVPanel Implements INotionalPV.GenerateNotionalPVPanel
    If areas Is Nothing Then Throw New ArgumentNullException("areas")
    If plant Is Nothing Then Throw New ArgumentNullException("plant")
    If actualHeatPumpProp < 0 OrElse actualHeatPumpProp > 100 Then Throw New ArgumentException("Heat Pump Proportion should be a % between 0 and 100.")

    Dim panelArea As Double = CalculatePVArea(areas, actualHeatPumpProp)
    If panelArea = 0 Then Return Nothing


    ' All other panel properties are fixed: efficiency method with module efficiency, output of
    ' 200 at STC, derating 0.82, small overshading, unventilated, reflectance 0.1 and multiplicity
    ' 1.
    Dim PV As New PVPanel(plant) With
            {
            .Inclination = _panelInclination,
            .Orientation = _panelOrientation,
            .PanelCalcType = tpdxEnums.PanelCalcType.EfficiencyMethod,
            .Type = tpdxEnums.RenewableType.PV,
            .Multiplicity = 1,
            .Name = _panelName,
            .SurfaceArea = panelArea,
            .FuelSource = fuelSource,
            .OverShading = PVOverShading.Small,
            .VentStrategy = PVVentStrategy.UnVent,
            .DeratingFactor = 0.82,
            .OutputAtSTC = 200,
            .EfficiencyMethod = tpdxEnums.PanelEfficiencyMethod.ModuleEfficiency,
            .SolarReflectance = 0.1
            }

    Return PV

  End Function
  ''' <summary>
  ''' Repeats the caller's argument checks and also rejects a total floor area of zero.
  ''' </summary>
  Private Function CalculatePVArea(areas As IAreaCalculator, heatPumpProportion As Double _
                                  ) As Double

    If areas Is Nothing Then Throw New ArgumentNullException(NameOf(areas))
    If heatPumpProportion < 0 OrElse heatPumpProportion > 100 Then Throw New ArgumentException("Heat Pump Proportion should be a % between 0 and 100.")

    If areas.TotalFloorArea = 0 Then Throw New ArgumentException("Total Floor Area cannot be zero.")

    ' Otherwise we need to size it.

    Dim area1 As Double = 0.5 * areas.RoofArea
    Dim area2 As Double = 0.1 * areas.TotalFloorArea

    ' Example: a roof of 200 and a floor of 1000 give min(100, 100) = 100. A roof of 400 gives
    ' min(200, 100) = 100.
    Dim area As Double = Math.Min(area1, area2)

    ' A zero roof area would make the minimum 0. Falling back to the floor term instead gives 100
    ' for a floor of 1000 with no roof.
    If area1 = 0 Then area = area2

    Return area

  End Function

End Class

''' <summary>
''' Scotland notional PV: the same fixed panel as Wales, but sized from foundation and conditioned
''' area and reduced by the heat pump percentage.
''' </summary>
Public Class NotionalPVScotland
  Implements INotionalPV

  Private Const _panelInclination As Double = 30
  Private Const _panelOrientation As Double = 180
  Private Const _panelCalcType As tpdxEnums.PanelCalcType = tpdxEnums.PanelCalcType.EfficiencyMethod
  Private Const _panelName As String = "Notional PV Panel"
  Private Const _panelMulti As Integer = 1


  Public Function GenerateNotionalPVPanel(plant As Plantroom, areas As IAreaCalculator, actualHeatPumpProp As Double, fuelSource As TPDx2021.IFuelSource) As PVPanel Implements INotionalPV.GenerateNotionalPVPanel
    If areas Is Nothing Then Throw New ArgumentNullException("areas")
    If plant Is Nothing Then Throw New ArgumentNullException("plant")
    If actualHeatPumpProp < 0 OrElse actualHeatPumpProp > 100 Then Throw New ArgumentException("Heat Pump Proportion should be a % between 0 and 100.")

    ' A heat pump proportion of 100 percent makes the area 0, so no panel is returned.
    Dim panelArea As Double = CalculatePVArea(areas, actualHeatPumpProp)
    If panelArea = 0 Then Return Nothing

    Dim PV As New PVPanel(plant) With
            {
            .Inclination = _panelInclination,
            .Orientation = _panelOrientation,
            .PanelCalcType = tpdxEnums.PanelCalcType.EfficiencyMethod,
            .Type = tpdxEnums.RenewableType.PV,
            .Multiplicity = 1,
            .Name = _panelName,
            .SurfaceArea = panelArea,
            .FuelSource = fuelSource,
            .OverShading = PVOverShading.Small,
            .VentStrategy = PVVentStrategy.UnVent,
            .DeratingFactor = 0.82,
            .OutputAtSTC = 200,
            .EfficiencyMethod = tpdxEnums.PanelEfficiencyMethod.ModuleEfficiency,
            .SolarReflectance = 0.1
            }

    Return PV

  End Function

  Private Function CalculatePVArea(areas As IAreaCalculator, heatPumpProportion As Double _
                                  ) As Double

    If areas Is Nothing Then Throw New ArgumentNullException(NameOf(areas))
    If heatPumpProportion < 0 OrElse heatPumpProportion > 100 Then Throw New ArgumentException("Heat Pump Proportion should be a % between 0 and 100.")

    If areas.TotalFloorArea = 0 Then Throw New ArgumentException("Total Floor Area cannot be zero.")

    ' Otherwise we need to size it.

    Dim area1 As Double = 0.3 * areas.FoundationArea
    Dim area2 As Double = 0.15 * areas.ConditionedArea

    ' Example: a foundation of 1000 and a conditioned area of 2000 give min(300, 300) = 300. With
    ' a 25 percent heat pump proportion that becomes 300 × 0.75 = 225.
    Return Math.Min(area1, area2) * (1 - (heatPumpProportion / 100))

  End Function

End Class

''' <summary>
''' England notional PV: the same fixed panel, sized from the foundation area weighted by the
''' side-lit and top-lit shares of floor area.
''' </summary>
Public Class NotionalPVEngland
  Implements INotionalPV

  Private Const _panelInclination As Double = 30
  Private Const _panelOrientation As Double = 180
  Private Const _panelCalcType As tpdxEnums.PanelCalcType = tpdxEnums.PanelCalcType.EfficiencyMethod
  Private Const _panelName As String = "Notional PV Panel"
  Private Const _panelMulti As Integer = 1


  Public Function GenerateNotionalPVPanel(plant As Plantroom, areas As IAreaCalculator, actualHeatPumpProp As Double, fuelSource As TPDx2021.IFuelSource) As PVPanel Implements INotionalPV.GenerateNotionalPVPanel
    If areas Is Nothing Then Throw New ArgumentNullException("areas")
    If plant Is Nothing Then Throw New ArgumentNullException("plant")
    If actualHeatPumpProp < 0 OrElse actualHeatPumpProp > 100 Then Throw New ArgumentException("Heat Pump Proportion should be a % between 0 and 100.")

    ' Returns Nothing when the sized area is 0, for example with a 100 percent heat pump
    ' proportion or with no side-lit or top-lit area.
    Dim panelArea As Double = CalculatePVArea(areas, actualHeatPumpProp)
    If panelArea = 0 Then Return Nothing

    Dim PV As New PVPanel(plant) With
            {
            .Inclination = _panelInclination,
            .Orientation = _panelOrientation,
            .PanelCalcType = tpdxEnums.PanelCalcType.EfficiencyMethod,
            .Type = tpdxEnums.RenewableType.PV,
            .Multiplicity = 1,
            .Name = _panelName,
            .SurfaceArea = panelArea,
            .FuelSource = fuelSource,
            .OverShading = PVOverShading.Small,
            .VentStrategy = PVVentStrategy.UnVent,
            .DeratingFactor = 0.82,
            .OutputAtSTC = 200,
            .EfficiencyMethod = tpdxEnums.PanelEfficiencyMethod.ModuleEfficiency,
            .SolarReflectance = 0.1
            }

    Return PV

  End Function
  Private Function CalculatePVArea(areas As IAreaCalculator, heatPumpProportion As Double _
                                  ) As Double

    If areas Is Nothing Then Throw New ArgumentNullException(NameOf(areas))
    If heatPumpProportion < 0 OrElse heatPumpProportion > 100 Then Throw New ArgumentException("Heat Pump Proportion should be a % between 0 and 100.")

    ' Guards the two divisions that follow. The area is FoundationArea × (0.2 × side-lit share +
    ' 0.4 × top-lit share) × (1 − proportion/100). Example: foundation 500, floor 1000, side-lit
    ' 800 and top-lit 200 give 500 × (0.16 + 0.08) = 120, and a 50 percent heat pump proportion
    ' halves that to 60.
    If areas.TotalFloorArea = 0 Then Throw New ArgumentException("Total Floor Area cannot be zero.")

    ' Otherwise we need to size it.

    Return (areas.FoundationArea * 0.2 * areas.SideLitNoLitArea / areas.TotalFloorArea + areas.FoundationArea * 0.4 * areas.TopLitArea / areas.TotalFloorArea) * (1 - (heatPumpProportion / 100))

  End Function

End Class
#End Region

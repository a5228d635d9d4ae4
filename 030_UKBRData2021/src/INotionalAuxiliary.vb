' Contract for the notional building's auxiliary energy inputs: pump power density by pump type,
' plus fan power densities and specific fan powers for heated/cooled, VRF, non-heated/cooled and
' extract ventilation. Most of these take fresh air rate and a HEPA-filter flag.
Imports TPDx2021

Public Interface INotionalAuxiliary
    Function GetNotionalPumpPowerDensity(ByVal pumpPowerType As enumPumpPower) As Double
    Function GetNotionalFanPowerDensityHeatCoolVentSystems(ByVal freshAirRate As Double, ByVal scr As Double, ByVal hasHEPAFilter As Boolean) As Double
    Function GetNotionalFanPowerDensityVRFHeatCoolVentSystems(ByVal freshAirRate As Double, ByVal scr As Double, ByVal hasHEPAFilter As Boolean) As Double
    Function GetNotionalExtractFanSFP(ByVal extractFanType As tpdxEnums.ExtractFanType) As Double
    Function GetNotionalExtractFanFanPowerDensity(ByVal extractType As tpdxEnums.ExtractFanType, ByVal flowRate As Double) As Double
    ReadOnly Property NotionalTerminalSFP() As Double
    ''' <summary>
    ''' Returns Object rather than Double, as does the next member, so callers must convert the
    ''' result themselves.
    ''' </summary>
    Function NotionalHeatCoolVentSystemCentralSFP(ByVal hasHEPAFilter As Boolean) As Object
    Function NotionalNoHeatCoolVentSystemCentralSFP(ByVal hasHEPAFilter As Boolean) As Object
    Function GetNotionalFanPowerDensityNoHeatCoolVentSystem(ByVal freshAirRate As Double, ByVal hasHEPAFilter As Boolean) As Double

End Interface

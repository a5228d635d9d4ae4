' Holds plant settings in groups: heating, DHW and cooling distribution, boiler, solar hot water,
' DHW tank, secondary circulation and heat pump. Each group has a Boolean *Set flag that starts
' False. The class has no logic, and the flags are its only initialised members. Every other value
' keeps its type default (False, 0 or Nothing) until assigned.
Imports compBoiler
Imports tpdxEnums

Public Class PropertyTransferStorePlant

    ' Heating Group
    Public Property HeatingGroupSet As Boolean = False
    ''' <summary>
    ''' Nothing in this class links the group values to HeatingGroupSet, so reading them without
    ''' checking the flag returns the last assigned value or the default.
    ''' </summary>
    Public Property HeatingGroupUseDistributionHeatLossProfile As Boolean
    Public Property HeatingGroupDistributionLoss As Double
    Public Property HeatingGroupDistributionEfficiency As Double

    ' DHW Group
    Public Property DHWGroupSet As Boolean = False
    Public Property DHWGroupUseDistributionHeatLossProfile As Boolean
    Public Property DHWGroupDistributionLoss As Double
    Public Property DHWGroupDistributionEfficiency As Double

    ' Cool Group
    Public Property CoolGroupSet As Boolean = False
    Public Property CoolGroupUseDistributionHeatGainProfile As Boolean
    Public Property CoolGroupDistributionGain As Double
    Public Property CoolGroupDistributionEfficiency As Double

    ' Boiler
    Public Property BoilerSet As Boolean = False
    Public Property BoilerSupplyTempReset As Boolean
    Public Property BoilerControlStrategy As BoilerControlStrategy
    ''' <summary>
    ''' Both profile properties are object references with no initialiser, so they are Nothing until
    ''' set, and a reader must check them before use.
    ''' </summary>
    Public Property BoilerProfiles As compBoiler.BoilerProfilesObject
    Public Property BoilerCustomProfiles As compBoiler.BoilerProfilesObject
    Public Property BoilerNewDistrictHeating As Boolean

    ' Solar Hot Water
    Public Property SHWSet As Boolean = False
    Public Property SHWCapacity As Double
    Public Property SHWMaxEfficiency As Double
    Public Property SHWFirstOrder As Double
    Public Property SHWSecondOrder As Double
    Public Property SHWDesignPressureDrop As Double
    Public Property SHWMultiplicity As Double
    Public Property SHWDesignFlowRatePerM2 As Double
    ''' <summary>
    ''' This is a plain Integer, not an enum, so any value is accepted here; the same applies to
    ''' TankHeatLossMethod and HPType.
    ''' </summary>
    Public Property SHWPanelCalcType As Integer
    Public Property SHWOrientation As Double
    Public Property SHWInclination As Double
    Public Property SHWSurfaceArea As Double
    Public Property SHWSolarReflectance As Double

    ' DHWTank
    Public Property TankSet As Boolean = False
    Public Property TankHeatLossMethod As Integer
    Public Property TankHeight As Double
    Public Property TankInsulationConductivity As Double
    Public Property TankInsulationThickness As Double
    Public Property TankVolume As Double
    Public Property TankDesignHeatLoss As Double

    ' Secondary Circulation
    Public Property SecondarySet As Boolean = False
    Public Property SecondaryTimerSwitch As Boolean
    Public Property SecondaryPumpPower As Double

    ' Heat Pump
    Public Property HPSet As Boolean = False
    Public Property HPCoolingDuty As Double
    Public Property HPCoolingEIR As Double
    Public Property HPCoolingPower As Double
    Public Property HPCoolingSizeFraction As Double
    Public Property HPHeatingDuty As Double
    Public Property HPHeatingEIR As Double
    Public Property HPHeatingPower As Double
    Public Property HPHeatingSizeFraction As Double
    Public Property HPHCDutyRatio As Double
    Public Property HPStandbyPower As Double
    Public Property HPType As Integer

End Class

' Contract creating the notional PV panel in a plant room from areas and heat-pump share.
Imports TPDx2021

Public Interface INotionalPV
    Function GenerateNotionalPVPanel(ByVal plant As Plantroom, ByVal areas As IAreaCalculator, ByVal actualHeatPumpProp As Double, ByVal fuelSource As IFuelSource) As PVPanel

End Interface

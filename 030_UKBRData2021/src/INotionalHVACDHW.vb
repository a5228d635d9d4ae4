' Contract deciding the notional hot water supply. From the actual fuel, a heat-pump flag and a
' high-demand flag it picks the fuel source, the seasonal efficiency and whether storage with
' secondary circulation is used. The two Generate methods then build the circuit in a plant room,
' either a boiler without a tank or one with a tank. The tank version also takes the area served.
Imports TPDx2021

Public Interface INotionalHVACDHW
    Function NotionalDHWFuelSource(ByVal actualFuelSource As tpdxEnums.FuelType, ByVal isHeatPump As Boolean, ByVal highDemandActivity As Boolean, ByVal isNewDH As Boolean) As tpdxEnums.FuelType
    Function NotionalDHWSCOP(ByVal actualFuelSource As tpdxEnums.FuelType, ByVal isHeatPump As Boolean, ByVal highDemandActivity As Boolean) As Double
    Function NotionalDHWHasStorageAndSecondaryCirculation(ByVal actualFuelSource As tpdxEnums.FuelType, ByVal isHeatPump As Boolean, ByVal highDemandActivity As Boolean) As Boolean
    Function GenerateNotionalDHWNoStorageCircuit(ByRef notionalPlantroom As TPDx2021.Plantroom, ByVal myElecFuelSource As TPDx2021.IFuelSource, ByVal myPlantDesc As NotionalPlantDescription, ByRef myDHWGp As TPDx2021.DHWGroup) As TPDx2021.dcircBoilerNoTank
    Function GenerateNotionalDHWStorageCircuit(ByRef notionalPlantroom As TPDx2021.Plantroom, ByVal myElecFuelSource As TPDx2021.IFuelSource, ByVal myPlantDesc As NotionalPlantDescription, ByRef myDHWGp As TPDx2021.DHWGroup, ByVal dhwServedArea As Double) As TPDx2021.dcircBoilerTank

End Interface

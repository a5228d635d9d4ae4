' A contract for deriving a notional space-heating setup from actual inputs. It chooses a fuel
' source, gives a seasonal efficiency figure, and builds a single-boiler heating circuit.
Imports TPDx2021

Public Interface INotionalHVACSpaceHeating
    Function NotionalSpaceHeatingFuelSource(ByVal actualFuelSource As tpdxEnums.FuelType, ByVal isHeatPump As Boolean, ByVal isNewDH As Boolean) As tpdxEnums.FuelType
    ''' <summary>
    ''' Takes hasHeatedOnlyTopLitAct where the fuel source lookup takes isNewDH.
    ''' </summary>
    Function NotionalSpaceHeatingSCOP(ByVal actualFuelSource As tpdxEnums.FuelType, ByVal isHeatPump As Boolean, ByVal hasHeatedOnlyTopLitAct As Boolean) As Double
    ''' <summary>
    ''' The plantroom and heat group are passed ByRef, so an implementation may replace the caller's
    ''' objects rather than only modify them.
    ''' </summary>
    Function GenerateNotionalSpaceHeatingCircuit(ByRef notionalPlantroom As TPDx2021.Plantroom, ByVal myElecFuelSource As TPDx2021.IFuelSource, ByVal myPlantDesc As NotionalPlantDescription, ByRef myHeatGp As TPDx2021.HeatGroup) As TPDx2021.hcircOneBoiler

End Interface

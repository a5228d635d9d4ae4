' Gives the Wales notional building's space-heating fuel and SCOP and builds its single-boiler
' heating circuit. The fuel and SCOP depend only on whether the actual fuel is district heating,
' and give the same answer whatever isHeatPump, isNewDH or hasHeatedOnlyTopLitAct are.
Imports TPDx2021
Imports TPDx2021.tpdxEnums

Public Class NotionalHVACSpaceHeatingWales
    Implements INotionalHVACSpaceHeating

    Public Function GenerateNotionalSpaceHeatingCircuit(ByRef notionalPlantroom As Plantroom, myElecFuelSource As IFuelSource, myPlantDesc As NotionalPlantDescription,
                                                        ByRef myHeatGp As HeatGroup) As hcircOneBoiler Implements INotionalHVACSpaceHeating.GenerateNotionalSpaceHeatingCircuit
        ' Null arguments are rejected before the circuit is created. The new circuit and myHeatGp
        ' are then linked both ways, and the default boiler profile is cleared before the
        ' generator runs.
        If myHeatGp Is Nothing Then
            Throw New ArgumentNullException(NameOf(myHeatGp))
        End If

        If myPlantDesc Is Nothing Then
            Throw New ArgumentNullException(NameOf(myPlantDesc))
        End If

        If notionalPlantroom Is Nothing Then
            Throw New ArgumentNullException(NameOf(notionalPlantroom))
        End If

        Dim myHeatingCircuit As New hcircOneBoiler(notionalPlantroom)
        myHeatingCircuit.Pump.FuelSource = myElecFuelSource
        myHeatingCircuit.HeatGroup = myHeatGp
        myHeatGp.Circuit = myHeatingCircuit
        myHeatingCircuit.Boiler.BoilerProfiles.Clear()
        'get rid of the default 0% minimum part load
        NotionalBoilerGenerator.GenerateNotionalBoilerProfile(notionalPlantroom, myPlantDesc, myHeatingCircuit)

        Return myHeatingCircuit
    End Function

    ''' <summary>
    ''' Every non-district fuel, grid-supplied electricity included, maps to grid-supplied electricity. Any
    ''' district heating maps to NewDistrictHeating.
    ''' </summary>
    Public Function NotionalSpaceHeatingFuelSource(actualFuelSource As FuelType, isHeatPump As Boolean, isNewDH As Boolean) As FuelType Implements INotionalHVACSpaceHeating.NotionalSpaceHeatingFuelSource
        ' The grid-displaced check comes first. After it, no fuel raises NotImplementedException,
        ' so any new FuelType falls into the electricity branch unless FuelIsDistrictHeating
        ' accepts it.
        If actualFuelSource = FuelType.GridDisplacedElectricity Then
            Throw New ArgumentException("The actual building cannot use Grid Displaced Electricity as a fuel source for heating.")
        End If

        If FuelIsDistrictHeating(actualFuelSource) Then
            Return FuelType.DH21_NotionalNew
        Else
            Return FuelType.GridSuppliedElectricity
        End If

    End Function

    Public Function NotionalSpaceHeatingSCOP(actualFuelSource As FuelType, isHeatPump As Boolean, hasHeatedOnlyTopLitAct As Boolean) As Double Implements INotionalHVACSpaceHeating.NotionalSpaceHeatingSCOP
        ' After the same grid-displaced check, district heating gives 100 and every other fuel
        ' gives 86.
        If actualFuelSource = FuelType.GridDisplacedElectricity Then
            Throw New ArgumentException("The actual building cannot use Grid Displaced Electricity as a fuel source for heating.")
        End If

        If FuelIsDistrictHeating(actualFuelSource) Then
            Return 100
        Else
            Return 86
        End If
    End Function
End Class

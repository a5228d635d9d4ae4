' Gives the Scotland notional building's space-heating fuel and SCOP from the actual building's
' fuel and heat-pump status, and builds the single-boiler heating circuit in the same way as the
' England class. Outside district heating, every accepted fuel becomes grid-supplied electricity,
' with or without a heat pump. Most SCOP values come in pairs chosen by hasHeatedOnlyTopLitAct
' rather than by the fuel. Grid-displaced electricity raises ArgumentException on every path, and
' the Select-based helpers raise NotImplementedException for unlisted fuels.
Imports TPDx2021
Imports TPDx2021.tpdxEnums

Public Class NotionalHVACSpaceHeatingScotland
    Implements INotionalHVACSpaceHeating

    Public Function GenerateNotionalSpaceHeatingCircuit(ByRef notionalPlantroom As Plantroom, myElecFuelSource As IFuelSource, myPlantDesc As NotionalPlantDescription,
                                                        ByRef myHeatGp As HeatGroup) As hcircOneBoiler Implements INotionalHVACSpaceHeating.GenerateNotionalSpaceHeatingCircuit

        ' Nulls are rejected before the circuit exists, leaving myHeatGp unchanged. The pump's
        ' fuel source is not checked.
        If myHeatGp Is Nothing Then
            Throw New ArgumentNullException(NameOf(myHeatGp))
        End If

        If myPlantDesc Is Nothing Then
            Throw New ArgumentNullException(NameOf(myPlantDesc))
        End If

        If notionalPlantroom Is Nothing Then
            Throw New ArgumentNullException(NameOf(notionalPlantroom))
        End If

        ' The circuit and group are linked both ways, and the default boiler profile is cleared
        ' before the generator call below.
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
    ''' District heating keeps the actual fuel whatever isNewDH is set to, since only the fuel is
    ''' handed to either helper.
    ''' </summary>
    Public Function NotionalSpaceHeatingFuelSource(actualFuelSource As FuelType, isHeatPump As Boolean, isNewDH As Boolean) As FuelType Implements INotionalHVACSpaceHeating.NotionalSpaceHeatingFuelSource
        If isHeatPump Then
            NotionalSpaceHeatingFuelSource = NotionalSpaceHeatingFuelSourceIfHeatPump(actualFuelSource)
        Else
            NotionalSpaceHeatingFuelSource = NotionalSpaceHeatingFuelSourceIfNotAHeatPump(actualFuelSource)
        End If
    End Function

    ''' <summary>
    ''' Unlike the England class, hasHeatedOnlyTopLitAct is passed on both paths.
    ''' </summary>
    Public Function NotionalSpaceHeatingSCOP(actualFuelSource As FuelType, isHeatPump As Boolean, hasHeatedOnlyTopLitAct As Boolean) As Double Implements INotionalHVACSpaceHeating.NotionalSpaceHeatingSCOP
        If isHeatPump Then
            Return NotionalSpaceHeatingSCOPIfHeatPump(actualFuelSource, hasHeatedOnlyTopLitAct)
        Else
            Return NotionalSpaceHeatingSCOPIfNotHeatPump(actualFuelSource, hasHeatedOnlyTopLitAct)
        End If
    End Function

    ''' <summary>
    ''' District heating is not rejected here and maps to grid-supplied electricity.
    ''' </summary>
    Private Function NotionalSpaceHeatingFuelSourceIfHeatPump(actualFuelSource As FuelType) As FuelType
        If actualFuelSource = FuelType.GridDisplacedElectricity Then
            Throw New ArgumentException("The actual building cannot use Grid Displaced Electricity as a fuel source for heating.")
        End If

        Return FuelType.GridSuppliedElectricity
    End Function

    ''' <summary>
    ''' Without a heat pump, district heating keeps its fuel, and every other accepted fuel, gas and
    ''' oil included, becomes grid-supplied electricity.
    ''' </summary>
    Private Function NotionalSpaceHeatingFuelSourceIfNotAHeatPump(actualFuelSource As FuelType) As FuelType
        If FuelIsDistrictHeating(actualFuelSource) Then
            Return actualFuelSource
        Else
            Select Case actualFuelSource
                Case FuelType.NaturalGas, FuelType.LPG, FuelType.FuelOil,
                     FuelType.CHP_Gas_Engine, FuelType.CHP_Gas_Steam, FuelType.CHP_Gas_Turbine,
                     FuelType.CHP_Biomass_Engine, FuelType.PumpedWaterHeating, FuelType.Biomethane
                    Return FuelType.GridSuppliedElectricity
                Case FuelType.GridSuppliedElectricity
                    Return FuelType.GridSuppliedElectricity
                Case FuelType.GridDisplacedElectricity
                    Throw New ArgumentException("The actual building cannot use Grid Displaced Electricity as a fuel source for heating.")
                Case Else
                    Throw New NotImplementedException()
            End Select
        End If
    End Function

    ''' <summary>
    ''' District heating is refused. Combustion, CHP and pumped-water fuels give 92 when
    ''' hasHeatedOnlyTopLitAct is True and 93 otherwise. Grid electricity gives 300 regardless of
    ''' the flag.
    ''' </summary>
    Private Function NotionalSpaceHeatingSCOPIfHeatPump(actualFuelSource As FuelType, hasHeatedOnlyTopLitAct As Boolean) As Double
        If FuelIsDistrictHeating(actualFuelSource) Then
            Throw New ArgumentException("If the Actual building uses district heating then so should the Notional building.")
        End If

        Select Case actualFuelSource
            Case FuelType.NaturalGas, FuelType.LPG, FuelType.FuelOil,
                 FuelType.CHP_Gas_Engine, FuelType.CHP_Gas_Steam, FuelType.CHP_Gas_Turbine,
                 FuelType.CHP_Biomass_Engine, FuelType.PumpedWaterHeating, FuelType.Biomethane
                Return If(hasHeatedOnlyTopLitAct, 92, 93)
            Case FuelType.GridSuppliedElectricity
                Return 300
            Case FuelType.GridDisplacedElectricity
                Throw New ArgumentException("The actual building cannot use Grid Displaced Electricity as a fuel source for heating.")
            Case Else
                Throw New NotImplementedException()
        End Select
    End Function

    ''' <summary>
    ''' District heating gives 100. Every other accepted fuel, grid electricity included, gives the
    ''' same pair (92 with hasHeatedOnlyTopLitAct, 93 without), so here the fuel only decides
    ''' whether an exception is raised.
    ''' </summary>
    Private Function NotionalSpaceHeatingSCOPIfNotHeatPump(actualFuelSource As FuelType, hasHeatedOnlyTopLitAct As Boolean) As Double
        If FuelIsDistrictHeating(actualFuelSource) Then
            Return 100
        Else
            Select Case actualFuelSource
                Case FuelType.NaturalGas,
                     FuelType.LPG,
                     FuelType.FuelOil,
                     FuelType.GridSuppliedElectricity,
                     FuelType.CHP_Gas_Engine,
                     FuelType.CHP_Gas_Steam,
                     FuelType.CHP_Gas_Turbine,
                     FuelType.CHP_Biomass_Engine,
                     FuelType.PumpedWaterHeating,
                     FuelType.Biomethane
                    Return If(hasHeatedOnlyTopLitAct, 92, 93)
                Case FuelType.GridDisplacedElectricity
                    Throw New ArgumentException("The actual building cannot use Grid Displaced Electricity as a fuel source for heating.")
                Case Else
                    Throw New NotImplementedException()
            End Select
        End If
    End Function
End Class

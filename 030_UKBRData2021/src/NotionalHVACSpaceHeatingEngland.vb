' Maps an actual building's space-heating fuel and heat-pump status to the notional building's
' fuel and SCOP for England, and builds the single-boiler notional heating circuit. Both query
' methods split on isHeatPump into private helpers; all of them except the heat-pump fuel mapping
' test district heating first and then switch over the remaining fuels. Grid-displaced electricity
' raises ArgumentException, and unlisted fuels raise NotImplementedException. The circuit builder
' keeps no state between calls and links the new circuit with the heat group in both directions.
Imports TPDx2021
Imports TPDx2021.tpdxEnums

Public Class NotionalHVACSpaceHeatingEngland
    Implements INotionalHVACSpaceHeating

    ''' <summary>
    ''' For England
    '''   - Generate a notional boiler
    '''   - Assume the notional boiler has no thermal store
    ''' </summary>
    ''' <exception cref="ArgumentNullException"></exception>
    Public Function GenerateNotionalSpaceHeatingCircuit(ByRef notionalPlantroom As Plantroom, myElecFuelSource As IFuelSource, myPlantDesc As NotionalPlantDescription,
                                                        ByRef myHeatGp As HeatGroup) As hcircOneBoiler Implements INotionalHVACSpaceHeating.GenerateNotionalSpaceHeatingCircuit
        ' All three reference arguments are checked before anything is created, so a null leaves
        ' myHeatGp untouched. myElecFuelSource is not checked.
        If myHeatGp Is Nothing Then
            Throw New ArgumentNullException(NameOf(myHeatGp))
        End If

        If myPlantDesc Is Nothing Then
            Throw New ArgumentNullException(NameOf(myPlantDesc))
        End If

        If notionalPlantroom Is Nothing Then
            Throw New ArgumentNullException(NameOf(notionalPlantroom))
        End If

        ' The circuit and group are linked both ways, replacing any circuit the group held before.
        Dim myHeatingCircuit As New hcircOneBoiler(notionalPlantroom)
        myHeatingCircuit.Pump.FuelSource = myElecFuelSource
        myHeatingCircuit.HeatGroup = myHeatGp
        myHeatGp.Circuit = myHeatingCircuit
        ' The clear happens before the generator call below, so the default entry is gone by the
        ' time the notional profile is set up.
        myHeatingCircuit.Boiler.BoilerProfiles.Clear()
        'get rid of the default 0% minimum part load
        NotionalBoilerGenerator.GenerateNotionalBoilerProfile(notionalPlantroom, myPlantDesc, myHeatingCircuit)

        Return myHeatingCircuit
    End Function

    ''' <summary>
    ''' The result is assigned to the function name, which Visual Basic returns when the function
    ''' ends. isNewDH reaches only the non-heat-pump path.
    ''' </summary>
    Public Function NotionalSpaceHeatingFuelSource(actualFuelSource As FuelType, isHeatPump As Boolean, isNewDH As Boolean) As FuelType Implements INotionalHVACSpaceHeating.NotionalSpaceHeatingFuelSource
        If isHeatPump Then
            NotionalSpaceHeatingFuelSource = NotionalSpaceHeatingFuelSourceIfHeatPump(actualFuelSource)
        Else
            NotionalSpaceHeatingFuelSource = NotionalSpaceHeatingFuelSourceIfNotAHeatPump(actualFuelSource, isNewDH)
        End If
    End Function

    ''' <summary>
    ''' Notional building’s heating system efficiency depends on the actual building’s system
    ''' </summary>
    Public Function NotionalSpaceHeatingSCOP(actualFuelSource As FuelType, isHeatPump As Boolean, hasHeatedOnlyTopLitAct As Boolean) As Double Implements INotionalHVACSpaceHeating.NotionalSpaceHeatingSCOP
        ' hasHeatedOnlyTopLitAct reaches only the non-heat-pump path, and there it changes the
        ' value for fuel oil alone.
        If isHeatPump Then
            Return NotionalSpaceHeatingSCOPIfHeatPump(actualFuelSource)
        Else
            Return NotionalSpaceHeatingSCOPIfNotHeatPump(actualFuelSource, hasHeatedOnlyTopLitAct)
        End If
    End Function

    ''' <summary>
    ''' Every accepted fuel, district heating included, becomes grid-supplied electricity.
    ''' </summary>
    Private Function NotionalSpaceHeatingFuelSourceIfHeatPump(actualFuelSource As FuelType) As FuelType
        If actualFuelSource = FuelType.GridDisplacedElectricity Then
            Throw New ArgumentException("The actual building cannot use Grid Displaced Electricity as a fuel source for heating.")
        End If

        Return FuelType.GridSuppliedElectricity
    End Function

    ''' <summary>
    ''' District heating is kept unless isNewDH is set. Unlike DHW, the electric and CHP group
    ''' always maps to grid-supplied electricity, because there is no demand flag here.
    ''' </summary>
    Private Function NotionalSpaceHeatingFuelSourceIfNotAHeatPump(actualFuelSource As FuelType, isNewDH As Boolean) As FuelType
        If FuelIsDistrictHeating(actualFuelSource) Then
            If isNewDH Then
                Return FuelType.DH21_NotionalNew
            Else
                Return actualFuelSource
            End If
        Else
            Select Case actualFuelSource
                Case FuelType.NaturalGas
                    Return FuelType.NaturalGas
                Case FuelType.LPG
                    Return FuelType.LPG
                Case FuelType.CHP_Gas_Engine,
                     FuelType.CHP_Gas_Turbine,
                     FuelType.CHP_Gas_Steam,
                     FuelType.CHP_Biomass_Engine,
                     FuelType.PumpedWaterHeating
                    Return FuelType.GridSuppliedElectricity
                Case FuelType.FuelOil
                    Return FuelType.FuelOil
                Case FuelType.Biomethane
                    Return FuelType.Biomethane
                Case FuelType.GridSuppliedElectricity
                    Return FuelType.GridSuppliedElectricity
                Case FuelType.GridDisplacedElectricity
                    Throw New ArgumentException("The actual building cannot use Grid Displaced Electricity as a fuel source for heating.")
                ' Any fuel that is neither listed nor district heating raises
                ' NotImplementedException.
                Case Else
                    Throw New NotImplementedException()
            End Select
        End If
    End Function

    ''' <summary>
    ''' District heating is refused here, although the heat-pump fuel mapping turns it into grid
    ''' electricity. Callers must therefore not pair isHeatPump with a district-heating fuel when
    ''' asking for the SCOP. Combustion, CHP and pumped-water fuels give 126, and grid electricity
    ''' gives 264.
    ''' </summary>
    Private Function NotionalSpaceHeatingSCOPIfHeatPump(actualFuelSource As FuelType) As Double
        If FuelIsDistrictHeating(actualFuelSource) Then
            Throw New ArgumentException("If the Actual building uses district heating then so should the Notional building.")
        End If
        Select Case actualFuelSource
            Case FuelType.CHP_Gas_Engine,
                 FuelType.CHP_Gas_Steam,
                 FuelType.CHP_Gas_Turbine,
                 FuelType.CHP_Biomass_Engine,
                 FuelType.PumpedWaterHeating,
                 FuelType.NaturalGas,
                 FuelType.LPG,
                 FuelType.FuelOil,
                 FuelType.Biomethane
                Return 126
            Case FuelType.GridSuppliedElectricity
                Return 264
            Case FuelType.GridDisplacedElectricity
                Throw New ArgumentException("The actual building cannot use Grid Displaced Electricity as a fuel source for heating.")
            Case Else
                Throw New NotImplementedException()
        End Select
    End Function

    ''' <summary>
    ''' District heating gives 100, the CHP group 86, the gas-type fuels 63 and grid electricity
    ''' 134. Fuel oil alone reads hasHeatedOnlyTopLitAct: True gives 86, the same as the CHP group,
    ''' and False gives 81.9.
    ''' </summary>
    Private Function NotionalSpaceHeatingSCOPIfNotHeatPump(actualFuelSource As FuelType, hasHeatedOnlyTopLitAct As Boolean) As Double
        If FuelIsDistrictHeating(actualFuelSource) Then
            Return 100
        Else
            Select Case actualFuelSource
                Case FuelType.CHP_Gas_Engine,
                     FuelType.CHP_Gas_Steam,
                     FuelType.CHP_Gas_Turbine,
                     FuelType.CHP_Biomass_Engine,
                     FuelType.PumpedWaterHeating
                    Return 86
                Case FuelType.FuelOil
                    Return If(hasHeatedOnlyTopLitAct, 86, 81.9)
                Case FuelType.NaturalGas,
                     FuelType.LPG,
                     FuelType.Biomethane
                    Return 63
                Case FuelType.GridSuppliedElectricity
                    Return 134
                Case FuelType.GridDisplacedElectricity
                    Throw New ArgumentException("The actual building cannot use Grid Displaced Electricity as a fuel source for heating.")
                Case Else
                    Throw New NotImplementedException()
            End Select
        End If
    End Function
End Class

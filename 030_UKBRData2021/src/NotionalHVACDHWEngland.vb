' Maps an actual building's domestic hot water fuel and heat-pump status to the notional
' building's DHW fuel, its SCOP, and whether it gets a tank with secondary circulation, and builds
' the matching notional DHW circuit. Each public query splits on isHeatPump and hands off to a
' private helper. Except on the heat-pump fuel path, these helpers test district heating first and
' then switch on the remaining fuels. Grid-displaced electricity raises ArgumentException, and
' fuels outside the Select lists raise NotImplementedException. The two Generate methods build
' either a tankless circuit or one with a sized tank and secondary circulation. Both link the
' circuit with the DHW group and rebuild its boiler profile through NotionalBoilerGenerator.
Imports TPDx2021
Imports TPDx2021.tpdxEnums

Public Class NotionalHVACDHWEngland
    Implements INotionalHVACDHW

    ''' <summary>
    ''' Sizing source for the storage circuit. It is created once in the constructor and only read
    ''' afterwards, so every call sizes against the same object.
    ''' </summary>
    Private ReadOnly _secondaryCirculation As NotionalSecondaryCirculation

    Public Sub New()
        _secondaryCirculation = New NotionalSecondaryCirculation()
    End Sub

    ''' <summary>
    ''' With a heat pump every fuel becomes grid-supplied electricity. Without one, most fuels keep
    ''' their type, and the electric and CHP cases become grid-supplied electricity.
    ''' </summary>
    Public Function NotionalDHWFuelSource(actualFuelSource As FuelType, isHeatPump As Boolean, highDemandActivity As Boolean, isNewDH As Boolean) As FuelType Implements INotionalHVACDHW.NotionalDHWFuelSource
        Dim fuelSource As FuelType

        If isHeatPump Then
            fuelSource = NotionalDHWFuelSourceIfHeatPump(actualFuelSource)
        Else
            fuelSource = NotionalDHWFuelSourceIfNotAHeatPump(actualFuelSource, highDemandActivity, isNewDH)
        End If

        Return fuelSource
    End Function

    ''' <summary>
    ''' With a heat pump, a district-heating fuel raises ArgumentException here, even though
    ''' NotionalDHWFuelSource maps that pairing to grid-supplied electricity. Callers must therefore
    ''' not ask for the SCOP with isHeatPump True and a district-heating fuel.
    ''' </summary>
    Public Function NotionalDHWSCOP(actualFuelSource As FuelType, isHeatPump As Boolean, highDemandActivity As Boolean) As Double Implements INotionalHVACDHW.NotionalDHWSCOP
        Dim SCOP As Double

        If isHeatPump Then
            SCOP = NotionalDHWSCOPIfHeatPump(actualFuelSource)
        Else
            SCOP = NotionalDHWSCOPIfNotAHeatPump(actualFuelSource, highDemandActivity)
        End If

        Return SCOP
    End Function

    ''' <summary>
    ''' With a heat pump, once grid-displaced electricity is refused, only highDemandActivity
    ''' decides the answer. True gives storage and secondary circulation; False gives none, whatever
    ''' the fuel.
    ''' </summary>
    Public Function NotionalDHWHasStorageAndSecondaryCirculation(actualFuelSource As FuelType, isHeatPump As Boolean, highDemandActivity As Boolean) As Boolean Implements INotionalHVACDHW.NotionalDHWHasStorageAndSecondaryCirculation
        If isHeatPump Then
            If actualFuelSource = FuelType.GridDisplacedElectricity Then
                Throw New ArgumentException("The actual building cannot use Grid Displaced Electricity as a fuel source for heating.")
            End If

            Return IIf(highDemandActivity, True, False)
        Else
            Return NotionalDHWHasStorageAndSecondaryCirculationEnglandIfNotHeatPump(actualFuelSource, highDemandActivity)
        End If
    End Function

    ''' <summary>
    ''' Builds the tankless variant: a single boiler whose pump draws on myElecFuelSource, linked
    ''' both ways with myDHWGp, so the group points at the circuit and the circuit at the group.
    ''' </summary>
    Public Function GenerateNotionalDHWNoStorageCircuit(ByRef notionalPlantroom As Plantroom, myElecFuelSource As IFuelSource, myPlantDesc As NotionalPlantDescription, ByRef myDHWGp As DHWGroup) As dcircBoilerNoTank Implements INotionalHVACDHW.GenerateNotionalDHWNoStorageCircuit
        Dim myDHWCircuit As New dcircBoilerNoTank(notionalPlantroom)
        ' set up as a generic boiler
        myDHWCircuit.Pump.FuelSource = myElecFuelSource
        myDHWCircuit.DHWGroup = myDHWGp
        myDHWGp.Circuit = myDHWCircuit

        myDHWCircuit.Boiler.BoilerProfiles.Clear() 'get rid of the default 0% minimum part load
        ' The clear is done before GenerateNotionalBoilerProfile runs, so the default entry is
        ' already gone when the notional profile is set up.
        NotionalBoilerGenerator.GenerateNotionalBoilerProfile(notionalPlantroom, myPlantDesc, myDHWCircuit)

        Return myDHWCircuit
    End Function

    ''' <summary>
    ''' Builds the storage variant. Tank volume must be set first, because the height and the
    ''' insulation-sizing heat loss below are both computed from it. The loop length is worked out
    ''' once and feeds both the distribution loss and the group pump power.
    ''' </summary>
    Public Function GenerateNotionalDHWStorageCircuit(ByRef notionalPlantroom As Plantroom, myElecFuelSource As IFuelSource, myPlantDesc As NotionalPlantDescription, ByRef myDHWGp As DHWGroup, dhwServedArea As Double) As dcircBoilerTank Implements INotionalHVACDHW.GenerateNotionalDHWStorageCircuit
        Dim myDHWCircuit As New dcircBoilerTank(notionalPlantroom, myDHWGp)
        myDHWCircuit.BoilerPump.FuelSource = myElecFuelSource
        myDHWCircuit.GroupPump.FuelSource = myElecFuelSource

        myDHWCircuit.Tank.Volume = _secondaryCirculation.TankVolume(dhwServedArea, CountryType.England)
        ' Height is three times the radius, so the volume is 3π r³. A Volume of 1000 gives
        ' 3 × (1 / (3π))^(1/3) ≈ 1.42, and eight times the volume doubles the height.
        myDHWCircuit.Tank.Height = 3 * ((myDHWCircuit.Tank.Volume * 0.001) / (3 * System.Math.PI)) ^ (1 / 3)
        myDHWCircuit.Tank.InsulationThickness = _secondaryCirculation.TankInsulationThickness
        myDHWCircuit.Tank.InsulationSizeType = TankInsulationSizeType.PositiveValueForMinimumHeatLoss
        ' TankLoss is multiplied by Volume and 1000, then divided by 24. For example, a TankLoss
        ' of 1 with a Volume of 0.5 gives 500 / 24 ≈ 20.8.
        myDHWCircuit.Tank.HeatLossForInsulationSizing = _secondaryCirculation.TankLoss * myDHWCircuit.Tank.Volume * 1000 / 24
        ' Every sizing call here passes CountryType.England, so the tank volume, loop length,
        ' distribution loss and pump power all come from the England branch of
        ' NotionalSecondaryCirculation.
        Dim secondaryCircLoopLength As Double = _secondaryCirculation.SecondaryCircLoopLength(dhwServedArea, CountryType.England)
        myDHWCircuit.DHWGroup.UseDistributionHeatLossProfile = True
        myDHWCircuit.DHWGroup.DistributionHeatLoss = _secondaryCirculation.SecondaryCircLoss(secondaryCircLoopLength, CountryType.England)
        myDHWCircuit.SecondaryCirculationTimerSwitch = False ' Secondary circulation may be on permanently
        myDHWCircuit.BRUKLGroupPumpPeakPower = _secondaryCirculation.SecondaryCircPumpPower(secondaryCircLoopLength, CountryType.England)

        ' Points the group at the new circuit, replacing any circuit it held before.
        myDHWGp.Circuit = myDHWCircuit

        myDHWCircuit.Boiler.BoilerProfiles.Clear() 'get rid of the default 0% minimum part load
        NotionalBoilerGenerator.GenerateNotionalBoilerProfile(notionalPlantroom, myPlantDesc, myDHWCircuit)

        Return myDHWCircuit

    End Function

    ''' <summary>
    ''' Every accepted fuel, district heating included, becomes grid-supplied electricity.
    ''' </summary>
    Private Function NotionalDHWFuelSourceIfHeatPump(actualFuelSource As FuelType) As FuelType
        ' This is the only refusal on the heat-pump path. Every other value, including fuels the
        ' non-heat-pump helpers would reject as not implemented, falls through to grid-supplied
        ' electricity.
        If actualFuelSource = FuelType.GridDisplacedElectricity Then
            Throw New ArgumentException("The actual building cannot use Grid Displaced Electricity as a fuel source for DHW.")
        End If

        Return FuelType.GridSuppliedElectricity
    End Function

    ''' <summary>
    ''' District heating is tested before the Select, so those fuels never reach Case Else. isNewDH
    ''' only swaps them for DH21_NotionalNew, and highDemandActivity does not change the fuel on any
    ''' branch.
    ''' </summary>
    Private Function NotionalDHWFuelSourceIfNotAHeatPump(actualFuelSource As FuelType, highDemandActivity As Boolean, isNewDH As Boolean) As FuelType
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
                ' CHP and pumped water heating are not carried over to the notional building; it
                ' takes grid-supplied electricity instead, whatever the demand flag.
                Case FuelType.CHP_Gas_Engine,
                     FuelType.CHP_Gas_Turbine,
                     FuelType.CHP_Gas_Steam,
                     FuelType.CHP_Biomass_Engine,
                     FuelType.PumpedWaterHeating
                    Return FuelType.GridSuppliedElectricity
                Case FuelType.FuelOil
                    Return FuelType.FuelOil
                Case FuelType.Biomethane
                    ' Assumed biomethane gas and mains gas are using the same piping system.
                    ' According to Table 39 of BDB 2021 ADE Spec Volume 2 Part 1, Biomethane CO2 emission factor equals to that of mains gas. 
                    ' The Note in Table 39 highlights “Values are assumed to be the same as for natural gas”.
                    Return FuelType.Biomethane
                Case FuelType.GridSuppliedElectricity
                    Return FuelType.GridSuppliedElectricity
                Case FuelType.GridDisplacedElectricity
                    Throw New ArgumentException("The actual building cannot use Grid Displaced Electricity as a fuel source for DHW.")
                ' Any fuel that is neither listed nor district heating raises
                ' NotImplementedException. A new FuelType therefore needs a case here and in the
                ' matching SCOP and storage helpers.
                Case Else
                    Throw New NotImplementedException()
            End Select
        End If
    End Function

    ''' <summary>
    ''' Only two values come back: 140 for every listed combustion, CHP or pumped-water fuel, and
    ''' 286 for grid-supplied electricity. District heating is refused before the Select is reached.
    ''' </summary>
    Private Function NotionalDHWSCOPIfHeatPump(actualFuelSource As FuelType) As Double
        If FuelIsDistrictHeating(actualFuelSource) Then
            Throw New ArgumentException("Notional building should be using district heating if district heating is used in Actual")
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
                Return 140
            Case FuelType.GridSuppliedElectricity
                Return 286
            Case FuelType.GridDisplacedElectricity
                Throw New ArgumentException("The actual building cannot use Grid Displaced Electricity as a fuel source for DHW.")
            Case Else
                Throw New NotImplementedException()
        End Select
    End Function

    ''' <summary>
    ''' District heating gives 100 regardless of demand. Only the CHP and pumped-water group reads
    ''' highDemandActivity, giving 93 when True and 100 when False. Oil gives 91, the gas-type fuels
    ''' 70, and grid electricity 100.
    ''' </summary>
    Private Function NotionalDHWSCOPIfNotAHeatPump(actualFuelSource As FuelType, highDemandActivity As Boolean) As Double
        If FuelIsDistrictHeating(actualFuelSource) Then
            Return 100
        Else
            Select Case actualFuelSource
                Case FuelType.CHP_Gas_Engine,
                     FuelType.CHP_Gas_Turbine,
                     FuelType.CHP_Gas_Steam,
                     FuelType.CHP_Biomass_Engine,
                     FuelType.PumpedWaterHeating
                    Return IIf(highDemandActivity, 93, 100)
                Case FuelType.FuelOil
                    Return 91
                Case FuelType.NaturalGas,
                     FuelType.LPG,
                     FuelType.Biomethane
                    Return 70
                Case FuelType.GridSuppliedElectricity
                    Return 100
                Case FuelType.GridDisplacedElectricity
                    Throw New ArgumentException("The actual building cannot use Grid Displaced Electricity as a fuel source for DHW.")
                Case Else
                    Throw New NotImplementedException()
            End Select
        End If
    End Function

    ''' <summary>
    ''' Without a heat pump, the gas-type fuels and oil always get storage and grid electricity
    ''' never does. District heating and the CHP group follow highDemandActivity.
    ''' </summary>
    Private Function NotionalDHWHasStorageAndSecondaryCirculationEnglandIfNotHeatPump(actualFuelSource As FuelType, highDemandActivity As Boolean) As Boolean
        If FuelIsDistrictHeating(actualFuelSource) Then
            Return IIf(highDemandActivity, True, False)
        Else
            Select Case actualFuelSource
                Case FuelType.CHP_Gas_Engine,
                     FuelType.CHP_Gas_Turbine,
                     FuelType.CHP_Gas_Steam,
                     FuelType.CHP_Biomass_Engine,
                     FuelType.PumpedWaterHeating
                    Return IIf(highDemandActivity, True, False)
                Case FuelType.NaturalGas,
                     FuelType.LPG,
                     FuelType.Biomethane,
                     FuelType.FuelOil
                    Return True
                Case FuelType.GridSuppliedElectricity
                    Return False
                Case FuelType.GridDisplacedElectricity
                    Throw New ArgumentException("The actual building cannot use Grid Displaced Electricity as a fuel source for heating.")
                Case Else
                    Throw New NotImplementedException()
            End Select
        End If
    End Function
End Class

Imports TPDx2021

''' <summary>
''' Notional DHW rules for Scotland. Only high demand activity changes the fuel, SCOP or storage.
''' Every other building gets electricity at 100 with no storage.
''' </summary>
Public Class NotionalHVACDHWScotland
    Implements INotionalHVACDHW

    Private ReadOnly _secondaryCirculation As NotionalSecondaryCirculation

    Public Sub New()
        _secondaryCirculation = New NotionalSecondaryCirculation()
    End Sub


    ''' <summary>
    ''' Converts the actual fuel source to the notional fuel source.
    ''' </summary>
    ''' <param name="actualFuelSource">Actual FuelSource</param>
    ''' <param name="isHeatPump">Pass True if the case is a heat pump</param>
    ''' <param name="highDemandActivity">Pass True if the building has a high demand activity</param>
    ''' <param name="isNewDH">True if this is a New District Heating system.  Not used in England.</param>
    ''' <returns>Notional fuel source</returns>
    Public Function NotionalDHWFuelSource(actualFuelSource As tpdxEnums.FuelType, isHeatPump As Boolean, highDemandActivity As Boolean, isNewDH As Boolean) As  tpdxEnums.FuelType Implements INotionalHVACDHW.NotionalDHWFuelSource
        ' Grid displaced electricity is rejected before any branching, so no notional fuel is ever
        ' derived from it.
        If actualFuelSource = tpdxEnums.FuelType.GridDisplacedElectricity Then
            Throw New ArgumentException("The actual building cannot use Grid Displaced Electricity as a fuel source for DHW.")
        End If
        Dim result As tpdxEnums.FuelType
        If highDemandActivity Then
            result = NotionalDHWFuelSourceIfHighDemand(actualFuelSource, isHeatPump)
        Else
            result = tpdxEnums.FuelType.GridSuppliedElectricity
        End If

        Return result
    End Function

    ''' <summary>
    ''' Returns the notional SCOP for the DHW
    ''' </summary>
    ''' <param name="actualFuelSource">Actual FuelSource</param>
    ''' <param name="isHeatPump">Pass True if the case is a heat pump</param>
    ''' <param name="highDemandActivity">Pass True if the building has a high demand activity</param>
    ''' <returns>Notional SCOP.</returns>
    Public Function NotionalDHWSCOP(actualFuelSource As tpdxEnums.FuelType, isHeatPump As Boolean, highDemandActivity As Boolean) As Double Implements INotionalHVACDHW.NotionalDHWSCOP
        If actualFuelSource = tpdxEnums.FuelType.GridDisplacedElectricity Then
            Throw New ArgumentException("The actual building cannot use Grid Displaced Electricity as a fuel source for DHW.")
        End If
        Dim result As Double
        If highDemandActivity Then
            result = NotionalDHWSCOPIfHighDemand(actualFuelSource, isHeatPump)
        Else
            ' Pairs with the electricity fuel that NotionalDHWFuelSource returns when demand is
            ' not high.
            result = 100
        End If
        Return result
    End Function

    ''' <summary>
    ''' Indicate if the DHW building has storage and secondary circulation
    ''' </summary>
    ''' <param name="actualFuelSource">Actual FuelSource</param>
    ''' <param name="isHeatPump">Pass True if the case is a heat pump</param>
    ''' <param name="highDemandActivity">Pass True if the building has a high demand activity</param>
    ''' <returns>Boolean</returns>
    Public Function NotionalDHWHasStorageAndSecondaryCirculation(actualFuelSource As tpdxEnums.FuelType, isHeatPump As Boolean, highDemandActivity As Boolean) As Boolean Implements INotionalHVACDHW.NotionalDHWHasStorageAndSecondaryCirculation
        If actualFuelSource = tpdxEnums.FuelType.GridDisplacedElectricity Then
            Throw New ArgumentException("The actual building cannot use Grid Displaced Electricity as a fuel source for heating.")
        End If
        ' Storage and secondary circulation follow high demand alone. The fuel and the heat pump
        ' flag do not change the answer once grid displaced is ruled out.
        Return highDemandActivity

    End Function

    ''' <summary>
    ''' Creates notional building DHW circuit with no storage of the specified type.
    ''' </summary>
    ''' <param name="notionalPlantroom">Notional plantroom.</param>
    ''' <param name="myElecFuelSource">Notional electricity fuel source.</param>
    ''' <param name="myPlantDesc">Pre-output notional plant description.</param>
    ''' <param name="myDHWGp">Notional DHW group.</param>
    ''' <returns>New notional DHW boiler circuit.</returns>
    Public Function GenerateNotionalDHWNoStorageCircuit(ByRef notionalPlantroom As Plantroom, myElecFuelSource As IFuelSource, myPlantDesc As NotionalPlantDescription, ByRef myDHWGp As DHWGroup) As dcircBoilerNoTank Implements INotionalHVACDHW.GenerateNotionalDHWNoStorageCircuit
        ' The pump runs on the electricity source. The group and circuit are linked both ways
        ' before the boiler profile is built from this circuit.
        Dim myDCirc As New dcircBoilerNoTank(notionalPlantroom)
        myDCirc.Pump.FuelSource = myElecFuelSource
        myDCirc.DHWGroup = myDHWGp
        myDHWGp.Circuit = myDCirc

        ' --remove any existing boiler and add one with a notional efficiency profile
        myDCirc.Boiler.BoilerProfiles.Clear()
        NotionalBoilerGenerator.GenerateNotionalBoilerProfile(notionalPlantroom, myPlantDesc, myDCirc)

        Return myDCirc
    End Function

    ''' <summary>
    ''' Creates secondary circulation circuit of the specified type.
    ''' </summary>
    ''' <param name="notionalPlantroom">Notional plantroom.</param>
    ''' <param name="myElecFuelSource">Notional electricity fuel source.</param>
    ''' <param name="myPlantDesc">Pre-output notional plant description.</param>
    ''' <param name="myDHWGp">Notional DHW group.</param>
    ''' <returns>New notional circuit.</returns>
    Public Function GenerateNotionalDHWStorageCircuit(ByRef notionalPlantroom As Plantroom, myElecFuelSource As IFuelSource, myPlantDesc As NotionalPlantDescription, ByRef myDHWGp As DHWGroup, dhwServedArea As Double) As dcircBoilerTank Implements INotionalHVACDHW.GenerateNotionalDHWStorageCircuit
        Dim myDCirc As New dcircBoilerTank(notionalPlantroom, myDHWGp)
        myDCirc.BoilerPump.FuelSource = myElecFuelSource
        myDCirc.GroupPump.FuelSource = myElecFuelSource

        ' --flat tank
        ' ...volume calculated from notional tank calculator
        myDCirc.Tank.Volume = _secondaryCirculation.TankVolume(dhwServedArea, CountryType.Scotland)

        ' --assume ratio height to radius 3:1
        myDCirc.Tank.Height = 3 * (((myDCirc.Tank.Volume * 0.001) / 9.42477796076938) ^ (1 / 3))
        myDCirc.Tank.InsulationThickness = _secondaryCirculation.TankInsulationThickness
        myDCirc.Tank.InsulationSizeType = tpdxEnums.TankInsulationSizeType.PositiveValueForMinimumHeatLoss

        ' --..3.43W/m2 as per BS EN 5449-3 Annex B.  BS EN 5449-3 requires losses to be expressed in kWh/day.
        myDCirc.Tank.HeatLossForInsulationSizing = _secondaryCirculation.TankLoss() * myDCirc.Tank.Volume * 1000 / 24


        ' 4.4.14 a., b., d., f
        ' --determine circuit loop length
        Dim circuitLength = _secondaryCirculation.SecondaryCircLoopLength(dhwServedArea, CountryType.Scotland)

        ' BRUKL.dcirc.12 =Y  BRUKL.dcirc.16 =Y
        ' --override use of default distribution heat loss so that distbn loss entered
        '  and used for dcircBoilerTank.dcircPHW.GroupLosses
        myDCirc.DHWGroup.UseDistributionHeatLossProfile = True
        ' The loss depends on circuitLength, so the loop length must be worked out first from the
        ' same served area.
        myDCirc.DHWGroup.DistributionHeatLoss = _secondaryCirculation.SecondaryCircLoss(circuitLength, CountryType.Scotland)
        myDCirc.SecondaryCirculationTimerSwitch = False
        myDCirc.BRUKLGroupPumpPeakPower = _secondaryCirculation.SecondaryCircPumpPower(circuitLength, CountryType.Scotland)


        ' --the circuit is installed in the DHW group
        myDHWGp.Circuit = myDCirc


        ' --remove any existing boiler and add one with a notional efficiency profile
        myDCirc.Boiler.BoilerProfiles.Clear()
        NotionalBoilerGenerator.GenerateNotionalBoilerProfile(notionalPlantroom, myPlantDesc, myDCirc)

        Return myDCirc
    End Function

    '****
    ' Private methods
    '****

    ''' <summary>
    ''' Converts the actual fuel source to the notional fuel source.
    ''' </summary>
    ''' <param name="actualFuelSource">Actual HVAC fuel source.</param>
    ''' <returns>Notional fuel source.</returns>
    Private Function  NotionalDHWFuelSourceIfHighDemand(actualFuelSource As tpdxEnums.FuelType, isHeatPump As Boolean) As tpdxEnums.FuelType
        If actualFuelSource = tpdxEnums.FuelType.GridDisplacedElectricity Then
            Throw New ArgumentException("The actual building cannot use Grid Displaced Electricity as a fuel source for DHW.")
        End If

        Dim result As tpdxEnums.FuelType
        ' There are three outcomes, lettered to match NotionalDHWSCOPIfHighDemand. An electric
        ' heat pump stays electric, district heating keeps its own fuel type, and anything else
        ' becomes heating oil.
        If actualFuelSource = tpdxEnums.FuelType.GridSuppliedElectricity AndAlso isHeatPump Then
            ' Case [a]
            result = tpdxEnums.FuelType.GridSuppliedElectricity
        Else
            ' Heat pumps on a fuel other than electricity fall through to here too. They end up on
            ' heating oil unless their fuel counts as district heating.
            If tpdxEnums.FuelIsDistrictHeating(actualFuelSource) Then
                ' Case [c]
                result = actualFuelSource
            Else
                ' Case [b]
                result = tpdxEnums.FuelType.FuelOil
            End If
        End If

        ' Return the result.
        Return result

    End Function

    ''' <summary>
    ''' Returns the notional SCOP for the high demand activity space heating
    ''' </summary>
    ''' <param name="actualFuelSource">Actual HVAC fuel source.</param>
    ''' <param name="isHeatPump">True if space heating is a heat pump</param>
    ''' <returns>Notional space heating SCOP.</returns>
    Private Function NotionalDHWSCOPIfHighDemand(actualFuelSource As tpdxEnums.FuelType, isHeatPump As Boolean) As Double
        If actualFuelSource = tpdxEnums.FuelType.GridDisplacedElectricity Then
            Throw New ArgumentException("The actual building cannot use Grid Displaced Electricity as a fuel source for DHW.")
        End If
        Dim result As Double
        ' Each SCOP pairs with the fuel chosen for the same case: 270 for an electric heat pump,
        ' 100 for district heating, 93 for heating oil.
        If actualFuelSource = tpdxEnums.FuelType.GridSuppliedElectricity AndAlso isHeatPump Then
            ' Case [a]
            result = 270
        Else
            If tpdxEnums.FuelIsDistrictHeating(actualFuelSource) Then
                ' Case [c]
                result = 100
            Else
                ' Case [b]
                result = 93
            End If
        End If

        ' Return result.
        Return result
    End Function
End Class

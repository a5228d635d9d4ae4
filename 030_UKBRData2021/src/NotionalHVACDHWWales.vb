Imports TPDx2021

''' <summary>
''' Notional DHW rules for Wales. Unlike Scotland, the heat pump flag and the actual fuel both drive
''' the fuel, SCOP and storage choice.
''' </summary>
Public Class NotionalHVACDHWWales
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
    Public Function NotionalDHWFuelSource(actualFuelSource As tpdxEnums.FuelType, isHeatPump As Boolean, highDemandActivity As Boolean, isNewDH As Boolean) As tpdxEnums.FuelType Implements INotionalHVACDHW.NotionalDHWFuelSource
        Dim result As tpdxEnums.FuelType
        ' Grid displaced electricity is rejected inside each helper rather than here.
        If isHeatPump Then
            result = NotionalDHWFuelSourceIfHeatPump(actualFuelSource, highDemandActivity)
        Else
            result = NotionalDHWFuelSourceIfNotAHeatPump(actualFuelSource, highDemandActivity, isNewDH)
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
        ' The SCOP returned must pair with the fuel that NotionalDHWFuelSource picks for the same
        ' inputs: 93 with heating oil, 100 with electricity or district heating.
        Dim result As Double
        If isHeatPump Then
            result = NotionalDHWSCOPIfHeatPump(actualFuelSource, highDemandActivity)
        Else
            result = NotionalDHWSCOPIfNotAHeatPump(actualFuelSource, highDemandActivity)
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
        Dim result As Boolean
        If isHeatPump Then
            ' IIf returns an Object here. Once converted, it always equals highDemandActivity.
            result = IIf(highDemandActivity, True, False)
        Else
            result = NotionalDHWHasStorageAndSecondaryCirculationWalesIfNotHeatPump(actualFuelSource, highDemandActivity)
        End If

        Return result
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
        myDCirc.Tank.Volume = _secondaryCirculation.TankVolume(dhwServedArea, CountryType.Wales)
        ' --assume ratio height to radius 3:1
        myDCirc.Tank.Height = 3 * (((myDCirc.Tank.Volume * 0.001) / 9.42477796076938) ^ (1 / 3))
        myDCirc.Tank.InsulationThickness = _secondaryCirculation.TankInsulationThickness
        myDCirc.Tank.InsulationSizeType = tpdxEnums.TankInsulationSizeType.PositiveValueForMinimumHeatLoss

        ' --..3.43W/m2 as per BS EN 5449-3 Annex B.  BS EN 5449-3 requires losses to be expressed in kWh/day.
        myDCirc.Tank.HeatLossForInsulationSizing = _secondaryCirculation.TankLoss() * myDCirc.Tank.Volume * 1000 / 24


        ' The loop length feeds both the distribution loss and the pump power below. It is
        ' computed once from the served area.
        Dim circuitLength = _secondaryCirculation.SecondaryCircLoopLength(dhwServedArea, CountryType.Wales)

        ' Set this flag so the group uses the entered DistributionHeatLoss instead of its default
        ' loss.
        myDCirc.DHWGroup.UseDistributionHeatLossProfile = True
        myDCirc.DHWGroup.DistributionHeatLoss = _secondaryCirculation.SecondaryCircLoss(circuitLength, CountryType.Wales)
        myDCirc.SecondaryCirculationTimerSwitch = False
        myDCirc.BRUKLGroupPumpPeakPower = _secondaryCirculation.SecondaryCircPumpPower(circuitLength, CountryType.Wales)
        ' --the circuit is installed in the DHW group
        myDHWGp.Circuit = myDCirc


        ' --remove any existing boiler and add one with a notional efficiency profile
        myDCirc.Boiler.BoilerProfiles.Clear()
        NotionalBoilerGenerator.GenerateNotionalBoilerProfile(notionalPlantroom, myPlantDesc, myDCirc)

        Return myDCirc
    End Function


    '***
    ' Private methods
    '***

    ''' <summary>
    ''' Converts the actual fuel source to the notional fuel source.
    ''' </summary>
    ''' <param name="actualFuelSource">Actual HVAC fuel source.</param>
    ''' <param name="highDemandActivity">True if this is a buiding with a high demand activity</param>
    ''' <returns>Notional fuel source.</returns>
    Private Function NotionalDHWFuelSourceIfHeatPump(actualFuelSource As tpdxEnums.FuelType, highDemandActivity As Boolean) As tpdxEnums.FuelType
        If actualFuelSource = tpdxEnums.FuelType.GridDisplacedElectricity Then
            Throw New ArgumentException("The actual building cannot use Grid Displaced Electricity as a fuel source for DHW.")
        End If

        Dim result As tpdxEnums.FuelType
        ' Case [Ahs] 
        If highDemandActivity Then
            result = tpdxEnums.FuelType.FuelOil
        Else
            result = tpdxEnums.FuelType.GridSuppliedElectricity
        End If

        Return result
    End Function

    ''' <summary>
    ''' Converts the actual fuel source to the notional fuel source.
    ''' </summary>
    ''' <param name="actualFuelSource">Actual HVAC fuel source.</param>
    ''' <param name="highDemandActivity">True if this is a buiding with a high demand activity</param>
    ''' <returns>Notional fuel source.</returns>
    Private Function NotionalDHWFuelSourceIfNotAHeatPump(actualFuelSource As tpdxEnums.FuelType, highDemandActivity As Boolean, isNewDH As Boolean) As tpdxEnums.FuelType
        Dim result As tpdxEnums.FuelType
        ' Any district heating fuel is mapped to DistrictHeating, so the specific district type is
        ' not carried into the notional building.
        If tpdxEnums.FuelIsDistrictHeating(actualFuelSource) Then
            ' Case (b). Retained for waste heat sources and also DH sources defined as NOT new NCM default.
            result = tpdxEnums.FuelType.DistrictHeating
        Else
            ' Fuels not listed below throw NotImplementedException. A new fuel type has to be
            ' added here, in the SCOP list and in the storage list together.
            Select Case actualFuelSource
                Case tpdxEnums.FuelType.NaturalGas,
                    tpdxEnums.FuelType.Coal,
                    tpdxEnums.FuelType.Biomass,
                    tpdxEnums.FuelType.LPG

                    ' Case [c]
                    result = tpdxEnums.FuelType.FuelOil

                Case tpdxEnums.FuelType.GridSuppliedElectricity
                    ' Case ([d]
                    result = tpdxEnums.FuelType.GridSuppliedElectricity

                ' These fuels follow demand: heating oil when high, electricity otherwise. The
                ' SCOP and storage lists treat the same group the same way.
                Case tpdxEnums.FuelType.Hps,
                    tpdxEnums.FuelType.HpsUnknown,
                    tpdxEnums.FuelType.FuelOil,
                    tpdxEnums.FuelType.DistrictChp,
                    tpdxEnums.FuelType.DistrictGeo,
                    tpdxEnums.FuelType.DistrictWaste

                    If highDemandActivity Then
                        'Case (g)
                        result = tpdxEnums.FuelType.FuelOil
                    Else
                        ' Case ([h]
                        result = tpdxEnums.FuelType.GridSuppliedElectricity
                    End If

                Case tpdxEnums.FuelType.GridDisplacedElectricity
                    Throw New ArgumentException("The actual building cannot use Grid Displaced Electricity as a fuel source for DHW.")

                Case Else
                    Throw New NotImplementedException
            End Select
        End If

        ' Return the result.
        Return result

    End Function

    ''' <summary>
    ''' Calculates the notional HVAC DHW SCOP if the case is a heat pump.
    ''' </summary>
    ''' <param name="actualFuelSource">Actual fuel source.</param>
    ''' <returns>Notional SCOP.</returns>
    Private Function NotionalDHWSCOPIfHeatPump(actualFuelSource As tpdxEnums.FuelType, highDemandActivity As Boolean) As Double
        Dim result As Double

        If actualFuelSource = tpdxEnums.FuelType.GridDisplacedElectricity Then
            Throw New ArgumentException("The actual building cannot use Grid Displaced Electricity as a fuel source for DHW.")
        End If

        ' 93 pairs with the heating oil fuel chosen for high demand heat pumps, and 100 with the
        ' electricity fuel otherwise.
        If highDemandActivity Then
            ' Case (a)
            ' --dec 2016 change to see ncmcomp PVM Wales England crtical change nov '10 16 Nov 2010.doc
            ' --Water (dhw PHW) if and only if high dem activity set to j (was a)
            result = 93
        Else
            result = 100

        End If

        Return result
    End Function

    ''' <summary>
    ''' Calculates the notional HVAC SCOP if the case isn't a heat pump.
    ''' </summary>
    ''' <param name="actualFuelSource">Actual fuel source.</param>
    ''' <returns>Notional SCOP.</returns>
    Private Function NotionalDHWSCOPIfNotAHeatPump(actualFuelSource As tpdxEnums.FuelType, highDemandActivity As Boolean) As Double
        Dim result As Double

        If tpdxEnums.FuelIsDistrictHeating(actualFuelSource) Then
            ' Case (b)
            result = 100
        Else
            ' The values mirror the fuel chosen for each case in
            ' NotionalDHWFuelSourceIfNotAHeatPump. Change both together.
            Select Case actualFuelSource
                Case tpdxEnums.FuelType.NaturalGas,
                    tpdxEnums.FuelType.Coal,
                    tpdxEnums.FuelType.Biomass,
                    tpdxEnums.FuelType.LPG

                    ' Case [c]
                    result = 93

                Case tpdxEnums.FuelType.GridSuppliedElectricity
                    ' Case ([d]
                    result = 100
                Case tpdxEnums.FuelType.Hps,
                    tpdxEnums.FuelType.HpsUnknown,
                    tpdxEnums.FuelType.FuelOil,
                    tpdxEnums.FuelType.DistrictChp,
                    tpdxEnums.FuelType.DistrictGeo,
                    tpdxEnums.FuelType.DistrictWaste

                    If highDemandActivity Then
                        'Case (g)
                        ' --dec 2016 change to see ncmcomp PVM Wales England crtical change nov '10 16 Nov 2010.doc
                        ' --Water (dhw PHW) if and only if high dem activity set to j (was g)
                        result = 93
                    Else
                        ' Case ([h]
                        result = 100
                    End If

                Case tpdxEnums.FuelType.GridDisplacedElectricity
                    Throw New ArgumentException("The actual building cannot use Grid Displaced Electricity as a fuel source for DHW.")

                Case Else
                    Throw New NotImplementedException
            End Select
        End If

        ' Return the result.
        Return result
    End Function

    ''' <summary>
    ''' Storage rule when the case is not a heat pump. Gas, coal, wood and LPG always get storage,
    ''' even without high demand. Electricity never does, even with high demand. The remaining
    ''' listed fuels follow high demand.
    ''' </summary>
    Private Function NotionalDHWHasStorageAndSecondaryCirculationWalesIfNotHeatPump(actualFuelSource As tpdxEnums.FuelType, highDemandActivity As Boolean) As Boolean

        Dim result As Boolean
        If tpdxEnums.FuelIsDistrictHeating(actualFuelSource) Then
            ' Case (b). Retained for waste heat sources and also DH sources defined as NOT new NCM default.
            result = IIf(highDemandActivity, True, False)
        Else
            Select Case actualFuelSource
                Case tpdxEnums.FuelType.NaturalGas,
                    tpdxEnums.FuelType.Coal,
                    tpdxEnums.FuelType.Biomass,
                    tpdxEnums.FuelType.LPG

                    ' Case [c]
                    result = True

                Case tpdxEnums.FuelType.GridSuppliedElectricity
                    ' Case ([d]
                    result = False
                Case tpdxEnums.FuelType.Hps,
                    tpdxEnums.FuelType.HpsUnknown,
                    tpdxEnums.FuelType.FuelOil,
                    tpdxEnums.FuelType.DistrictChp,
                    tpdxEnums.FuelType.DistrictGeo,
                    tpdxEnums.FuelType.DistrictWaste

                    result = highDemandActivity

                Case tpdxEnums.FuelType.GridDisplacedElectricity
                    Throw New ArgumentException("The actual building cannot use Grid Displaced Electricity as a fuel source for DHW.")

                Case Else
                    Throw New NotImplementedException
            End Select
        End If

        ' Return the result.
        Return result
    End Function

End Class

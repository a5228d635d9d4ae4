' Checks the notional-building factory for each supported country: the space-heating fuel and SCOP
' chosen from the actual fuel, and the refusal of grid-displaced electricity and of Northern
' Ireland. It also checks PV sizing from a fixed set of areas, the air-side system chosen from the
' actual system's type, coverage of the NCM lookup tables, and the shape and insulation sizing of
' the DHW storage tank. The private Areas class supplies constant figures, so the PV surface areas
' are fixed numbers.
Imports TPDx2021
Imports UKBRData2021

Public Class NotionalBuildingTests
    <Fact>
    Public Sub EachCountryTakesItsOwnNotionalHeating()
        ' Each country gets its own notional building; only its HVACSpaceHeating part is used in
        ' this test.
        Dim england = NotionalFactory.CreateNotionalBuilding(CountryType.England).HVACSpaceHeating
        Dim scotland = NotionalFactory.CreateNotionalBuilding(CountryType.Scotland).HVACSpaceHeating
        Dim wales = NotionalFactory.CreateNotionalBuilding(CountryType.Wales).HVACSpaceHeating
        Dim gas = tpdxEnums.FuelType.NaturalGas

        ' a gas-fired actual building keeps gas in England, goes electric in Scotland and Wales
        Assert.Equal(gas, england.NotionalSpaceHeatingFuelSource(gas, False, False))
        ' The SCOP is an integer; England's gas keeps 63 with both flags clear.
        Assert.Equal(63, england.NotionalSpaceHeatingSCOP(gas, False, False))
        Assert.Equal(tpdxEnums.FuelType.GridSuppliedElectricity, scotland.NotionalSpaceHeatingFuelSource(gas, False, False))
        ' Scotland's SCOP is read with the second flag set; the other countries are read with both
        ' flags clear.
        Assert.Equal(93, scotland.NotionalSpaceHeatingSCOP(gas, True, False))
        Assert.Equal(tpdxEnums.FuelType.GridSuppliedElectricity, wales.NotionalSpaceHeatingFuelSource(gas, False, False))
        Assert.Equal(86, wales.NotionalSpaceHeatingSCOP(gas, False, False))

        ' district heating stays district heating (new network in England when asked, and in Wales)
        Dim dh = tpdxEnums.FuelType.DH21_Blr_Gas
        ' The third flag set is what gives England the new-network district heating.
        Assert.Equal(tpdxEnums.FuelType.DH21_NotionalNew, england.NotionalSpaceHeatingFuelSource(dh, False, True))
        Assert.Equal(dh, scotland.NotionalSpaceHeatingFuelSource(dh, False, False))
        Assert.Equal(tpdxEnums.FuelType.DH21_NotionalNew, wales.NotionalSpaceHeatingFuelSource(dh, False, False))
        ' District heating in England is given a SCOP of 100.
        Assert.Equal(100, england.NotionalSpaceHeatingSCOP(dh, False, False))
    End Sub

    <Fact>
    Public Sub GridDisplacedHeatingAndIrelandAreRefused()
        ' Grid-displaced electricity is refused as an actual fuel in every supported country with
        ' an ArgumentException.
        For Each c In {CountryType.England, CountryType.Scotland, CountryType.Wales}
            Dim heating = NotionalFactory.CreateNotionalBuilding(c).HVACSpaceHeating
            Assert.Throws(Of ArgumentException)(Function() heating.NotionalSpaceHeatingFuelSource(tpdxEnums.FuelType.GridDisplacedElectricity, False, False))
        Next
        ' Northern Ireland fails when the notional building is created, not when it is first used.
        Assert.Throws(Of NotImplementedException)(Function() NotionalFactory.CreateNotionalBuilding(CountryType.NorthernIreland))
    End Sub

    ''' <summary>Areas of a small building as the area calculator would report them.</summary>
    Private Class Areas
        Implements IAreaCalculator
        ''' <summary>
        ''' Left unset: the array is Nothing, the shell-and-core area 0 and the foundation method
        ''' the enum's default.
        ''' </summary>
        Public ReadOnly Property ActivityAreaArray As Double() Implements IAreaCalculator.ActivityAreaArray
        Public ReadOnly Property ShellAndCoreFloorArea As Double Implements IAreaCalculator.ShellAndCoreFloorArea
        ''' <summary>
        ''' Side-lit 750 plus top-lit 250 makes up the 1000 of total floor area.
        ''' </summary>
        Public ReadOnly Property SideLitNoLitArea As Double = 750 Implements IAreaCalculator.SideLitNoLitArea
        Public ReadOnly Property TopLitArea As Double = 250 Implements IAreaCalculator.TopLitArea
        Public ReadOnly Property TotalFloorArea As Double = 1000 Implements IAreaCalculator.TotalFloorArea
        Public ReadOnly Property FoundationArea As Double = 500 Implements IAreaCalculator.FoundationArea
        Public ReadOnly Property FoundationAreaCalculationMethod As FoundationAreaMethod Implements IAreaCalculator.FoundationAreaCalculationMethod
        Public ReadOnly Property NumberOfStoreys As Integer = 2 Implements IAreaCalculator.NumberOfStoreys
        Public ReadOnly Property ConditionedArea As Double = 800 Implements IAreaCalculator.ConditionedArea
        Public ReadOnly Property RoofArea As Double = 400 Implements IAreaCalculator.RoofArea
    End Class

    <Fact>
    Public Sub EachCountrySizesItsOwnNotionalPV()
        Dim plant = New Model().Plantroom
        ' Builds the notional PV panel for a country and a heat-pump figure, sharing one plant
        ' room; the last argument is Nothing.
        Dim pv = Function(c As CountryType, heatPump As Double) NotionalFactory.CreateNotionalBuilding(c).PV.GenerateNotionalPVPanel(plant, New Areas(), heatPump, Nothing)

        ' With the same areas and a heat-pump figure of 25, the three countries give three
        ' different panel areas, compared to 6 decimal places.
        Assert.Equal(93.75, pv(CountryType.England, 25).SurfaceArea, 6)
        Assert.Equal(90, pv(CountryType.Scotland, 25).SurfaceArea, 6)
        Assert.Equal(100, pv(CountryType.Wales, 25).SurfaceArea, 6)
        ' Wales is checked at a heat-pump figure of 0 only for its calculation method.
        Assert.Equal(tpdxEnums.PanelCalcType.EfficiencyMethod, pv(CountryType.Wales, 0).PanelCalcType)
        ' an all heat-pump building gets no notional PV in England and Scotland
        Assert.Null(pv(CountryType.England, 100))
        Assert.Null(pv(CountryType.Scotland, 100))
    End Sub
    <Fact>
    Public Sub NotionalAirSideSystemFollowsTheActualSystemsType()
        Dim notional = New Model()
        Dim airSide = NotionalFactory.CreateNotionalBuilding(CountryType.England).HVACAirSide
        ' Only the Type of each throwaway actual system is passed; the notional model receives the
        ' generated system.
        Assert.IsType(Of sysOccupiedUnheated)(airSide.GenerateNotionalAirSideSystem(New sysOccupiedUnheated(New Model()).Type, notional, False, 1))
        ' An actual VAV system becomes a fancoil system in the notional building.
        Assert.IsType(Of sysFancoil)(airSide.GenerateNotionalAirSideSystem(New sysVAV(New Model()).Type, notional, False, 1))
        Assert.Equal("Notional", airSide.GenerateNotionalAirSideSystem(New sysNatVent(New Model()).Type, notional, False, 2).Name)
    End Sub
    <Fact>
    Public Sub NCMTablesHoldARowForEveryKnownActivity()
        ' Ids from 1000 to 1320 with no activity are skipped; every known activity needs a
        ' heating-hours row and a DHW demand that is not high.
        For id = 1000 To 1320
            If Project.ActivityLookupv2021(id) Is Nothing Then Continue For
            Assert.True(Project.Sys_Heat_T_HoursLookupv2021(id) IsNot Nothing, CStr(id))
            Assert.False(Project.HWS_DemandLookupv2021(id).IsHighDHWDemand())
        Next
        ' The loop dereferences this lookup for every known activity, so 1011 cannot have an
        ' activity entry.
        Assert.Null(Project.HWS_DemandLookupv2021(1011))
    End Sub
    <Fact>
    Public Sub NotionalStorageTankIsThreeTimesAsTallAsItsRadius()
        For Each c In {CountryType.England, CountryType.Scotland, CountryType.Wales}
            Dim plant = New Model().Plantroom
            Dim group As New DHWGroup(plant)
            ' Built on a fresh plant room and DHW group per country, with 1000 as the last
            ' argument.
            Dim circuit = NotionalFactory.CreateNotionalBuilding(c).HVACDHW.GenerateNotionalDHWStorageCircuit(plant, Nothing, New NotionalPlantDescription(), group, 1000)
            Dim h = circuit.Tank.Height
            ' Volume scaled by 0.001 must equal π·r²·h with r = h/3; for example, h = 3 gives r =
            ' 1, about 9.4248, so Volume ≈ 9424.8.
            Assert.Equal(circuit.Tank.Volume * 0.001, Math.PI * (h / 3) ^ 2 * h, 6)
        Next
    End Sub
    <Fact>
    Public Sub NotionalStorageTankIsSizedToItsHeatLossInEveryCountry()
        For Each c In {CountryType.England, CountryType.Scotland, CountryType.Wales}
            Dim plant = New Model().Plantroom
            Dim group As New DHWGroup(plant)
            Dim circuit = NotionalFactory.CreateNotionalBuilding(c).HVACDHW.GenerateNotionalDHWStorageCircuit(plant, Nothing, New NotionalPlantDescription(), group, 1000)
            ' Every country sizes the tank's insulation by the minimum-heat-loss setting, not by a
            ' fixed thickness.
            Assert.Equal(tpdxEnums.TankInsulationSizeType.PositiveValueForMinimumHeatLoss, circuit.Tank.InsulationSizeType)
        Next
    End Sub
End Class

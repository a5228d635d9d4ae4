Imports TPDx2021
Imports UKBRData2021

Public Class NotionalBuildingTests
    <Fact>
    Public Sub EachCountryTakesItsOwnNotionalHeating()
        Dim england = NotionalFactory.CreateNotionalBuilding(CountryType.England).HVACSpaceHeating
        Dim scotland = NotionalFactory.CreateNotionalBuilding(CountryType.Scotland).HVACSpaceHeating
        Dim wales = NotionalFactory.CreateNotionalBuilding(CountryType.Wales).HVACSpaceHeating
        Dim gas = tpdxEnums.FuelType.NaturalGas

        ' a gas-fired actual building keeps gas in England, goes electric in Scotland and Wales
        Assert.Equal(gas, england.NotionalSpaceHeatingFuelSource(gas, False, False))
        Assert.Equal(63, england.NotionalSpaceHeatingSCOP(gas, False, False))
        Assert.Equal(tpdxEnums.FuelType.Electricity, scotland.NotionalSpaceHeatingFuelSource(gas, False, False))
        Assert.Equal(93, scotland.NotionalSpaceHeatingSCOP(gas, True, False))
        Assert.Equal(tpdxEnums.FuelType.Electricity, wales.NotionalSpaceHeatingFuelSource(gas, False, False))
        Assert.Equal(86, wales.NotionalSpaceHeatingSCOP(gas, False, False))

        ' district heating stays district heating (new network in England when asked, and in Wales)
        Dim dh = tpdxEnums.FuelType.DH21_Blr_Gas
        Assert.Equal(tpdxEnums.FuelType.DH21_NotionalNew, england.NotionalSpaceHeatingFuelSource(dh, False, True))
        Assert.Equal(dh, scotland.NotionalSpaceHeatingFuelSource(dh, False, False))
        Assert.Equal(tpdxEnums.FuelType.DH21_NotionalNew, wales.NotionalSpaceHeatingFuelSource(dh, False, False))
        Assert.Equal(100, england.NotionalSpaceHeatingSCOP(dh, False, False))
    End Sub

    <Fact>
    Public Sub GridDisplacedHeatingAndIrelandAreRefused()
        For Each c In {CountryType.England, CountryType.Scotland, CountryType.Wales}
            Dim heating = NotionalFactory.CreateNotionalBuilding(c).HVACSpaceHeating
            Assert.Throws(Of ArgumentException)(Function() heating.NotionalSpaceHeatingFuelSource(tpdxEnums.FuelType.GridDisplacedElectricity, False, False))
        Next
        Assert.Throws(Of NotImplementedException)(Function() NotionalFactory.CreateNotionalBuilding(CountryType.NorthernIreland))
    End Sub
End Class

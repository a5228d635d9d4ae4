Imports AlveVex
Imports EDSL.Controls.Wizard

''' <summary>The rules, branches and error paths the jobs rest on.</summary>
Public Class RuleTests

    Private Shared Function S(key As String) As String
        Return modMisc.FmtStr(key)
    End Function

    <Fact>
    Public Sub CalcAshraeSFP_FanPowerByFamilyAndOption()
        ' CAV, option 1 (HP per cfm), NPO2013 table: 5000 L/s → 11.65 hp at 91 %, SFP 1.911
        Dim cav As New clsBaselineSystem("CAV", 3, 1, 0, 5, 0, 0) With {.DAF = 5000}
        modMain.CalcAshraeSFP(cav)
        Assert.Equal({"11.65", "91", "1.911"}, {cav.HP, cav.Eff, Math.Round(CDbl(cav.SFP), 3).ToString()})
        ' CAV, option 2 adds the pressure-drop allowance: PDA 0.5 → 11.24 hp
        Dim cavDp As New clsBaselineSystem("CAV+DP", 3, 2, 0.5, 5, 0, 0) With {.DAF = 5000}
        modMain.CalcAshraeSFP(cavDp)
        Assert.Equal("11.24", cavDp.HP)
        ' systems 1/2: fixed SFP, no HP or efficiency
        Dim ptac As New clsBaselineSystem("PTAC", 1, 0, 0, 0, 0, 0) With {.DAF = 2000}
        modMain.CalcAshraeSFP(ptac)
        Assert.Equal({S("LBL_NA"), S("LBL_NA"), "0.635664"}, {ptac.HP, ptac.Eff, Math.Round(CDbl(ptac.SFP), 6).ToString()})
        ' an entered efficiency is kept and used: 11.654 hp at 80 %
        Dim entered As New clsBaselineSystem("Entered", 3, 1, 0, modEnums.FanEffMethod.EnterValue2016, 0, 80) With {.DAF = 5000}
        modMain.CalcAshraeSFP(entered)
        Assert.Equal("80", entered.Eff)
        Assert.Equal(11.654 * 746 / (0.8 * 5000), CDbl(entered.SFP), 3)
        ' no baseline type: everything N/A
        Dim none As New clsBaselineSystem("None", 0, 1, 0, 5, 0, 0) With {.DAF = 5000}
        modMain.CalcAshraeSFP(none)
        Assert.Equal(S("LBL_NA"), none.SFP)
    End Sub

    <Fact>
    Public Sub GetFanEfficiency_BandEdgesAreStrict()
        Assert.Equal(89.5, modMain.GetFanEfficiency(10, modEnums.FanEffMethod.NPO2013))
        Assert.Equal(91.0, modMain.GetFanEfficiency(10.01, modEnums.FanEffMethod.NPO2013))
        Assert.Equal(96.2, modMain.GetFanEfficiency(150.5, modEnums.FanEffMethod.NPO2010B))
        Assert.Equal(95.8, modMain.GetFanEfficiency(450.5, modEnums.FanEffMethod.NPO2010C))
    End Sub

    Private Shared Function Exch(regs As Integer, zone As Integer, daf As Double, far As Double, flags As modEnums.NPOExchFlags, Optional method As modEnums.ExchangerMethod = modEnums.ExchangerMethod.CheckRegs) As clsExchangerInfo
        Dim e As New clsExchangerInfo With {.RegsVersion = regs, .DAF = daf, .FAR = far, .NPOFlags = flags, .Method = method}
        e.ClimateZone = zone
        modMain.CheckEnableBaselineHR(e)
        Return e
    End Function

    <Fact>
    Public Sub CheckEnableBaselineHR_FollowsTheRegsVersionRules()
        Dim coolHeat = modEnums.NPOExchFlags.eHasCooling Or modEnums.NPOExchFlags.eHeatingTo60F
        ' 2007: 5085 cfm with FAR/DAF 0.71 → on; FAR/DAF 0.5 → off
        Assert.True(Exch(2007, 41, 2400, 1700, coolHeat).EnableBaselineExchanger)
        Assert.False(Exch(2007, 41, 2400, 1200, coolHeat).EnableBaselineExchanger)
        ' 2013 zone 4A table: ratio 0.5 at 5085 cfm → on; a laboratory is excluded
        Assert.True(Exch(2013, 41, 2400, 1200, coolHeat).EnableBaselineExchanger)
        Assert.False(Exch(2013, 41, 2400, 1200, coolHeat Or modEnums.NPOExchFlags.eIsLab).EnableBaselineExchanger)
        ' 2016 zone 4C: only without cooling (and heated to 60F)
        Assert.False(Exch(2016, 43, 2400, 1200, coolHeat).EnableBaselineExchanger)
        Assert.True(Exch(2016, 43, 2400, 1200, modEnums.NPOExchFlags.eHeatingTo60F).EnableBaselineExchanger)
        ' 2022: a lab over 15000 cfm is excluded
        Assert.False(Exch(2022, 43, 7500, 1200, modEnums.NPOExchFlags.eHeatingTo60F Or modEnums.NPOExchFlags.eIsLab).EnableBaselineExchanger)
        ' overrides win over the rules; no climate zone leaves the flag alone
        Assert.True(Exch(2016, 11, 100, 0, 0, modEnums.ExchangerMethod.OverrideOn).EnableBaselineExchanger)
        Assert.False(Exch(2007, 41, 2400, 1700, coolHeat, modEnums.ExchangerMethod.OverrideOff).EnableBaselineExchanger)
        Assert.False(Exch(2007, 0, 2400, 1700, coolHeat).EnableBaselineExchanger)
    End Sub

    Private Shared Function Plant(type As modEnums.PlantEquip, regs As Integer, fuel As modEnums.PlantHeatingType, heatW As Double, coolW As Double, Optional ashp As modEnums.PlantASHPType = 0, Optional large As Boolean = False) As clsPlantEquipment
        Dim p As New clsPlantEquipment With {.PlantType = type, .RegsVersion = regs, .Fuel = fuel, .HeatingCapacity = heatW, .CoolingCapacity = coolW, .ASHPType = ashp, .LargeArea = large}
        p.CalcPlantEff()
        Return p
    End Function

    <Fact>
    Public Sub CalcPlantEff_BoilersChillersAndRooftopUnits()
        ' boiler 150 kW (511,821 Btu/h), 2016: 75 %; a large area splits it over two boilers of 255,910 Btu/h: 80 %
        Assert.Equal({"75", "1"}, {Plant(modEnums.PlantEquip.Boiler, 2016, modEnums.PlantHeatingType.Gas, 150000, -1).HeatingEfficiencyDisplay, Plant(modEnums.PlantEquip.Boiler, 2016, modEnums.PlantHeatingType.Gas, 150000, -1).IdenticalUnitsDisplay})
        Dim large = Plant(modEnums.PlantEquip.Boiler, 2016, modEnums.PlantHeatingType.Gas, 150000, -1, large:=True)
        Assert.Equal({"80", "2"}, {large.HeatingEfficiencyDisplay, large.IdenticalUnitsDisplay})
        ' an electric boiler has no minimum
        Assert.Equal(S("LBL_InvalidHeatingType"), Plant(modEnums.PlantEquip.Boiler, 2016, modEnums.PlantHeatingType.ElectricOrNone, 150000, -1).HeatingEfficiencyDisplay)
        ' chiller of 2000 tons, 2007: three identical units, 610 %
        Dim chiller = Plant(modEnums.PlantEquip.WaterSourceChiller, 2007, 0, -1, 2000 * 12000 / 3.41214115648838)
        Assert.Equal({"3", "610"}, {chiller.IdenticalUnitsDisplay, chiller.CoolingEfficiencyDisplay})
        ' rooftop AC of 100,000 Btu/h, 2007: electric heating needs EER 11.2, other fuels 11.0; no fuel: nothing
        Dim w = 100000 / 3.41214115648838
        Dim electric = Plant(modEnums.PlantEquip.ASHP, 2007, modEnums.PlantHeatingType.ElectricOrNone, -1, w, modEnums.PlantASHPType.RooftopAC)
        Assert.Equal(1120 / 3.41214115648838, electric.CoolingEfficiency, 3)
        Assert.Equal(1100 / 3.41214115648838, Plant(modEnums.PlantEquip.ASHP, 2007, modEnums.PlantHeatingType.Gas, -1, w, modEnums.PlantASHPType.RooftopAC).CoolingEfficiency, 3)
        Assert.Equal(S("LBL_NA"), Plant(modEnums.PlantEquip.ASHP, 2007, modEnums.PlantHeatingType.NoneSelected, -1, w, modEnums.PlantASHPType.RooftopAC).CoolingEfficiencyDisplay)
        ' the generated script reads the same fuel number the same way
        Assert.Contains("EER = 11.2", modLua.RoofTopACLuaStringCooling(electric))
    End Sub

    <Fact>
    Public Sub PlantData_IntegersAgreeWithDataStoreAnd009_AndApplySkipsUnratedFuels()
        Dim pr As TPD.PlantRoom = Nothing
        Dim doc = NewDoc(pr)
        AddPlant(pr)
        Dim boiler = CType(pr.GetComponent(1), TPD.MultiBoiler)
        Dim ashp = CType(pr.GetComponent(3), TPD.AirSourceHeatPump)
        Dim store = doc.EnergyCentre.DataStore
        store.SetInt("AshraeRegsVersion" & boiler.GUID, 2013)
        store.SetInt("AshraeHeatingType" & boiler.GUID, 3)          ' electric: no boiler minimum
        store.SetInt("AshraeRegsVersion" & ashp.GUID, 2013)
        store.SetInt("AshraeASHPType" & ashp.GUID, 4)               ' rooftop heat pump, no fuel chosen

        Dim grabber As New clsDataGrabber
        grabber.SetPointer(doc)
        grabber.ImportAll()
        ' 009 reads PlantType as 1 boiler, 2 water-source chiller, 3 ASHP; fuel and ASHP type as stored
        Assert.Equal({1, 2, 3}, grabber.PlantEquipment.Select(Function(p) p.PlantType).ToArray())
        Assert.Equal({3, 0, 0}, grabber.PlantEquipment.Select(Function(p) p.Fuel).ToArray())
        Assert.Equal({0, 0, 4}, grabber.PlantEquipment.Select(Function(p) p.ASHPType).ToArray())
        Assert.Equal({2013, 1, 2013}, grabber.PlantEquipment.Select(Function(p) p.RegsVersion).ToArray())

        ' nothing to apply: the electric boiler, the chiller without a version and the ASHP without fuel are left alone
        Assert.False(modMain.ApplyPlantChangesToTPD())
        Assert.Empty(Lua(boiler.GetBoilerEfficiency(1)))
        Assert.Empty(Lua(ashp.CoolingPower))
        grabber.PlantEquipment(0).Fuel = modEnums.PlantHeatingType.Oil
        Assert.True(modMain.ApplyPlantChangesToTPD())
        Assert.Contains("return 84", Lua(boiler.GetBoilerEfficiency(1)).Single())
        grabber.ClearAll()
    End Sub

    <Fact>
    Public Sub AirsideFinish_RefusesVavWithoutKnownExtractFan_AndWritesNothing()
        Dim pr As TPD.PlantRoom = Nothing
        Dim doc = NewDoc(pr)
        Dim sys = AddVavSystem(pr, "AHU-1", withExtractDuct:=False)
        Dim messages As New List(Of String)
        Dim stillOpen As Boolean

        Dim app As New AlveVexApp
        app.SetPointer(doc)
        RunTool(Of FormAirSide)(AddressOf app.RunAshraeFansTool,
            Sub(form)
                Dim row = form.PanelFans.datagridSys.Rows(0)
                row.Cells(2).Value = S("LBL_BLsys5")
                row.Cells(3).Value = S("LBL_Option1")
                row.Cells(4).Value = S("LBL_NPO2013Table10p82")
                Dim wizard = form.Controls.OfType(Of WizardForm)().Single()
                wizard.PerformFinish()           ' asks whether to save the settings anyway: answered No
                stillOpen = form.Visible
                wizard.PerformCancel()
            End Sub, messages)

        Assert.True(stillOpen)
        Assert.Single(messages)
        Assert.Empty(Lua(CType(sys.GetComponent(3), TPD.Fan).OverallEfficiency))
        Assert.Equal("", doc.EnergyCentre.DataStore.GetString("AshraeSystemType" & sys.GUID))
    End Sub
End Class

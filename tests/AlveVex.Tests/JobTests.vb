' Drives the plug-in end to end through AlveVexApp. Each test builds a TPD document with the
' Helpers builders and points the app at it. It then either runs a tool window under RunTool,
' filling grid cells and pressing the wizard or complete buttons from the timer callback, or calls
' UpdateAllLua with no window at all. Most results are read from a saved and reopened copy, so
' they must have reached the file and not only memory. Settings are checked through the data
' store, whose keys join a setting name with a component's GUID, and through a fresh
' clsDataGrabber import.
Imports AlveVex
Imports EDSL.Controls.Wizard

''' <summary>Each job once, from the plug-in's start (AlveVexApp) on a TPD made here, read back after save and reopen.</summary>
Public Class JobTests

    ''' <summary>
    ''' Grid choices and expected captions are given by key through modMisc.FmtStr rather than as
    ''' literal text, so the assertions follow whatever text that lookup returns.
    ''' </summary>
    Private Shared Function S(key As String) As String
        Return modMisc.FmtStr(key)
    End Function

    <Fact>
    Public Sub AirsideJob_FillsGridsAndWritesFanAndExchangerLuaAndChoices()
        Dim pr As TPD.PlantRoom = Nothing
        Dim doc = NewDoc(pr)
        Dim sys = AddVavSystem(pr, "AHU-1")
        Dim messages As New List(Of String)
        Dim seen As String = Nothing

        Dim app As New AlveVexApp
        app.SetPointer(doc)
        ' RunTool blocks until RunAshraeFansTool returns. The lambda runs on a timer tick once the
        ' FormAirSide is visible, and any other window that appears is answered No or OK and its
        ' caption added to messages.
        RunTool(Of FormAirSide)(AddressOf app.RunAshraeFansTool,
            Sub(form)
                ' fans page: the system is listed with its fans and flow; the user picks type, HP option and efficiency table
                Dim row = form.PanelFans.datagridSys.Rows(0)
                ' Cells 0, 1 and 6 are read before any choice is made: the system name, 2
                ' (matching the system's supply and extract fans) and 2400, the supply fan's
                ' design flow rate.
                seen = row.Cells(0).Value & "|" & row.Cells(1).Value & "|" & row.Cells(6).Value
                row.Cells(2).Value = S("LBL_BLsys5")
                row.Cells(3).Value = S("LBL_Option1")
                row.Cells(4).Value = S("LBL_NPO2013Table10p82")
                ' Cells 7 and 8 are read only after type, HP option and table are set. Here they
                ' give 7.63 hp and 89.5, the efficiency GetFanEfficiency gives up to 10 hp under
                ' NPO2013 (10.01 already gives 91).
                seen &= "|" & row.Cells(7).Value & "|" & row.Cells(8).Value
                Dim wizard = form.Controls.OfType(Of WizardForm)().Single()
                ' The exchanger grid is edited only after PerformNext, as a user would reach it.
                wizard.PerformNext()
                ' exchangers page: method, regs version, cooling and heating, then the climate zone for all
                Dim exRow = form.PanelExchangers.dataGridExch.Rows(0)
                exRow.Cells(1).Value = S("LBL_CheckAgainstRegulations")
                exRow.Cells(2).Value = "90.1:2013"
                exRow.Cells(5).Value = True
                exRow.Cells(6).Value = True
                form.PanelExchangers.comboClimate.SelectedItem = "4A"
                ' Cell 15 shows LBL_Enable. A 1200 minimum fresh air over 2400 flow is a ratio of
                ' 0.5, which under 2013 in zone 4A with cooling and heating enables the baseline
                ' exchanger, as in CheckEnableBaselineHR_FollowsTheRegsVersionRules.
                seen &= "|" & exRow.Cells(15).Value
                wizard.PerformFinish()
            End Sub, messages)

        Assert.Equal("AHU-1|2|2400|7.63|89.5|" & S("LBL_Enable"), seen)
        Assert.Equal({S("LBL_NPOAirsideEfficiencyTool")}, messages.ToArray())   ' the success message only

        Dim again = Reopen(doc)
        Dim sys2 = again.EnergyCentre.GetPlantRoom(1).GetSystem(1)
        Dim supply = CType(sys2.GetComponent(3), TPD.Fan)
        Dim extract = CType(sys2.GetComponent(6), TPD.Fan)
        ' sfpPa comes to about 2371.03 (2.11888 is the converter's l/s to cfm factor). The supply
        ' fan gets 4/7 of it, about 1354.87, and the extract fan gets 3/7, about 1016.15.
        Dim sfpPa = 746000 * 2.11888 * 0.0015
        Assert.Equal(sfpPa * 4 / 7, supply.Pressure, 6)
        Assert.Equal(sfpPa * 3 / 7, extract.Pressure, 6)
        For Each fan In {supply, extract}
            Assert.Equal(1.0, fan.OverallEfficiency.Value)
            Assert.Contains("function GetValue", Lua(fan.OverallEfficiency).Single())
        Next
        ' Each damper takes two thirds of its fan's share, less 5 on the supply side and plus 5 on
        ' the extract side: about 898.25 and 682.44. The optimiser takes a third of one seventh,
        ' about 112.91.
        Assert.Equal(sfpPa * 4 / 7 * 2 / 3 - 5, CType(CType(sys2.GetComponent(4), TPD.ComponentGroup).GetComponent(1), TPD.Damper).DesignPressureDrop, 6)
        Assert.Equal(sfpPa * 3 / 7 * 2 / 3 + 5, CType(sys2.GetComponent(5), TPD.Damper).DesignPressureDrop, 6)
        Assert.Equal(sfpPa / 7 / 3, CType(sys2.GetComponent(1), TPD.Optimiser).DesignPressureDrop, 6)
        Dim exch = CType(sys2.GetComponent(2), TPD.Exchanger)
        ' The sensible efficiency becomes 0.5 with a Lua modifier naming the regs version and
        ' zone, and the latent efficiency gets the identical script.
        Assert.Equal(0.5, exch.SensibleEfficiency.Value)
        Assert.Contains("Baseline Heat Exchanger efficiency 90.1:2013, climate zone 4A", Lua(exch.SensibleEfficiency).Single())
        Assert.Equal(Lua(exch.SensibleEfficiency), Lua(exch.LatentEfficiency))

        ' the choices are in the data store and come back on the next import
        Dim store = again.EnergyCentre.DataStore
        ' Keys are built from the first document's sys.GUID, so this also checks that GUIDs
        ' survive save and reopen. 41 is zone 4A, 2 the check-against-regulations method and 48
        ' the cooling-plus-heating flags, as the RuleTests cases and the UpdateAllLua setup use
        ' them.
        Assert.Equal({5, 1, 5, 2013, 41, 2, 48}, {"AshraeSystemType", "AshraeFanHPOption", "AshraeFanEfficiencyMethod", "AshraeExchRegsVersion", "AshraeExchClimateZone", "AshraeExchMethod", "AshraeExchFlags"}.Select(Function(k) store.GetInt(k & sys.GUID)).ToArray())
        Dim grabber As New clsDataGrabber
        grabber.SetPointer(again)
        ' ImportAll on a new grabber reads the saved integers back as BLType 5, both exchanger
        ' flags and zone 4A.
        grabber.ImportAll()
        Assert.Equal(5, grabber.Systems(0).BLType)
        Assert.True(grabber.Exchangers(0).HasCooling AndAlso grabber.Exchangers(0).HeatingTo60F)
        Assert.Equal("4A", modEnums.EnumToStringClimateZone(grabber.Exchangers(0).ClimateZone))
    End Sub

    <Fact>
    Public Sub PlantJob_WritesPlantLuaAndChoices()
        Dim pr As TPD.PlantRoom = Nothing
        Dim doc = NewDoc(pr)
        AddPlant(pr)
        Dim messages As New List(Of String)
        Dim seen As String = Nothing

        Dim app As New AlveVexApp
        app.SetPointer(doc)
        RunTool(Of formPlant)(AddressOf app.RunNPOPlantEfficiencyTool,
            Sub(form)
                Dim rows = form.dataGridPlant.Rows
                ' Rows follow the plant room's component order: boiler, chiller, heat pump, as the
                ' expected names show.
                seen = String.Join(",", rows.Cast(Of DataGridViewRow)().Select(Function(r) r.Cells(1).Value))
                For Each r As DataGridViewRow In rows
                    r.Cells(3).Value = "90.1:2013"
                Next
                ' Only the boiler and the heat pump get a fuel; the chiller row is left without
                ' one, and the heat pump is set to PTHP with electric heating.
                rows(0).Cells(4).Value = S("LBL_Gas")
                rows(2).Cells(4).Value = S("LBL_ElectricOrNone")
                rows(2).Cells(7).Value = S("LBL_PTHP")
                seen &= "|" & rows(0).Cells(10).Value & "|" & rows(1).Cells(9).Value
                ' Controls.Find with True searches nested controls, so the button is found
                ' wherever it sits on the form.
                form.Controls.Find("btnComplete", True).OfType(Of Button)().Single().PerformClick()
            End Sub, messages)

        ' boiler 682,428 Btu/h on gas, 2013: 80 %; chiller 142 tons: one unit
        Assert.Equal(S("LBL_Boiler") & "," & S("LBL_WaterCooledChiller") & "," & S("LBL_ASHP") & "|80|1", seen)
        Assert.Equal({S("LBL_NPOPlantEfficiencyTool")}, messages.ToArray())

        Dim again = Reopen(doc)
        Dim pr2 = again.EnergyCentre.GetPlantRoom(1)
        Dim boiler = CType(pr2.GetComponent(1), TPD.MultiBoiler)
        ' The boiler's efficiency value and its share both read 100, while the Lua modifier names
        ' the baseline and the regs version.
        Assert.Equal(100.0, boiler.GetBoilerEfficiency(1).Value)
        Assert.Equal(100.0, boiler.GetBoilerPercentage(1))
        Assert.Contains("Baseline Boiler efficiency 90.1:2013", Lua(boiler.GetBoilerEfficiency(1)).Single())
        Dim chiller = CType(pr2.GetComponent(2), TPD.WaterSourceChiller)
        Assert.Equal(1.0, chiller.Efficiency.Value)
        Assert.Single(Lua(chiller.Efficiency))
        Dim ashp = CType(pr2.GetComponent(3), TPD.AirSourceHeatPump)
        Assert.Single(Lua(ashp.CoolingPower))
        Assert.Single(Lua(ashp.HeatingPower))
        Dim store = again.EnergyCentre.DataStore
        ' The stored codes mirror the row choices: 2013 for each regs version, heating type 1 for
        ' gas and 3 for electric-or-none, and ASHP type 2 for PTHP. For the chiller only the regs
        ' version is checked.
        Assert.Equal({2013, 1, 2013, 2013, 3, 2}, {store.GetInt("AshraeRegsVersion" & boiler.GUID), store.GetInt("AshraeHeatingType" & boiler.GUID),
                                                 store.GetInt("AshraeRegsVersion" & chiller.GUID),
                                                 store.GetInt("AshraeRegsVersion" & ashp.GUID), store.GetInt("AshraeHeatingType" & ashp.GUID), store.GetInt("AshraeASHPType" & ashp.GUID)})
    End Sub

    <Fact>
    Public Sub UpdateAllLua_AppliesSavedChoicesWithoutForms()
        Dim pr As TPD.PlantRoom = Nothing
        Dim doc = NewDoc(pr)
        Dim sys = AddVavSystem(pr, "AHU-1")
        AddVavSystem(pr, "AHU-2 (never set up)")
        AddPlant(pr)
        ' The settings go straight into the data store under the keys the two tools save, so no
        ' form is involved. AHU-2 and the chiller get none.
        Dim store = doc.EnergyCentre.DataStore
        ' saved by an earlier run of the tools: VAV sys 5, HP option 1, NPO2013; exchanger check regs 2013, zone 4A, cooling + heating
        store.SetInt("AshraeSystemType" & sys.GUID, 5)
        store.SetInt("AshraeFanHPOption" & sys.GUID, 1)
        store.SetInt("AshraeFanEfficiencyMethod" & sys.GUID, 5)
        store.SetInt("AshraeExchRegsVersion" & sys.GUID, 2013)
        store.SetInt("AshraeExchClimateZone" & sys.GUID, 41)
        store.SetInt("AshraeExchMethod" & sys.GUID, 2)
        store.SetInt("AshraeExchFlags" & sys.GUID, 48)
        Dim boiler = CType(pr.GetComponent(1), TPD.MultiBoiler)
        ' 2016 differs from the 2013 used elsewhere, so the boiler script written here can be told
        ' apart by its text.
        store.SetInt("AshraeRegsVersion" & boiler.GUID, 2016)
        store.SetInt("AshraeHeatingType" & boiler.GUID, 2)
        Dim path = doc.FilePath
        Assert.True(doc.Save())

        ' as 034 does it: open, point, update, save
        Dim work As TPD.TPDDoc = New TPD.TPDDocClass
        ' A separate TPDDoc opened from the file means UpdateAllLua sees only what was saved, not
        ' anything still held by doc.
        Assert.True(work.Open(path))
        Dim app As New AlveVexApp
        app.SetPointer(work)
        app.UpdateAllLua()
        Dim again = Reopen(work)

        Dim sys2 = again.EnergyCentre.GetPlantRoom(1).GetSystem(1)
        Assert.Single(Lua(CType(sys2.GetComponent(3), TPD.Fan).OverallEfficiency))
        Assert.Single(Lua(CType(sys2.GetComponent(2), TPD.Exchanger).SensibleEfficiency))
        Dim other = again.EnergyCentre.GetPlantRoom(1).GetSystem(2)
        ' The second system has no stored choices, so its fan is left without Lua.
        Assert.Empty(Lua(CType(other.GetComponent(3), TPD.Fan).OverallEfficiency))
        Dim boiler2 = CType(again.EnergyCentre.GetPlantRoom(1).GetComponent(1), TPD.MultiBoiler)
        Assert.Contains("Baseline Boiler efficiency 90.1:2016", Lua(boiler2.GetBoilerEfficiency(1)).Single())
        ' the chiller has no regs version saved: left as it was
        Assert.Equal(4.5, CType(again.EnergyCentre.GetPlantRoom(1).GetComponent(2), TPD.WaterSourceChiller).Efficiency.Value)
        ' UpdateAllLua also records LastRunLuaVersion in the data store, and the value survives
        ' the save.
        Assert.Equal("9.5.7", again.EnergyCentre.DataStore.GetString("LastRunLuaVersion"))
    End Sub

    <Fact>
    Public Sub UpdateAllLua_WritesFanHorsepowerFactorWithAPointUnderACommaCulture()
        Dim pr As TPD.PlantRoom = Nothing
        Dim doc = NewDoc(pr)
        Dim sys = AddVavSystem(pr, "AHU-1")
        Dim store = doc.EnergyCentre.DataStore
        store.SetInt("AshraeSystemType" & sys.GUID, 5)
        store.SetInt("AshraeFanHPOption" & sys.GUID, 1)
        store.SetInt("AshraeFanEfficiencyMethod" & sys.GUID, 5)
        ' The thread culture is swapped to de-DE, whose decimal separator is a comma. It is
        ' restored in Finally so the other tests, which run one at a time, see the original
        ' culture.
        Dim culture = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Try
            Dim app As New AlveVexApp
            app.SetPointer(doc)
            app.UpdateAllLua()
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = culture
        End Try
        ' a comma here would read in Lua as a second value, leaving the factor its integer part
        Assert.Matches("local horsepower = fan\.DesignFlowRate\.Value \* [0-9]+\.[0-9]+\r?\n", Lua(CType(sys.GetComponent(3), TPD.Fan).OverallEfficiency).Single())
    End Sub
End Class

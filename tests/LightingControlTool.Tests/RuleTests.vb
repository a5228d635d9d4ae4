' Tests the tool's rules: mnemonics from the control type and method texts, the function string a
' row builds, derived gain values, display unit conversion, import of an old efficacy string,
' validation on Apply, and removal of blank array entries. The tests run one at a time because
' they share the noConvert flag and a registry key. Setting noConvert to True keeps values in
' their stored units.
Imports LightingControlTool

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class RuleTests
    Private ReadOnly path As String = IO.Path.Combine(IO.Path.GetTempPath(), "lct_" & Guid.NewGuid().ToString("N") & ".tbd")

    <Fact>
    Public Sub GetMnemonic_MatchesControlTypeAndMethodByTheirTexts()
        ' The mnemonic depends on both texts: Manual control gives mlclg with the gain method and
        ' mlcle with an efficacy method, whatever year or region the efficacy method names.
        Assert.Equal("aaaaa", GetMnemonic("No control", "Efficiency method"))
        Assert.Equal("nlcle", GetMnemonic("No control", "Efficacy NCM Wales 2014"))
        Assert.Equal("mlclg", GetMnemonic("Manual control", "Gain method"))
        Assert.Equal("mlcle", GetMnemonic("Manual control", "Efficacy NCM 2021"))
        Assert.Equal("plclg", GetMnemonic("Photocell control", "Efficiency method"))
        Assert.Equal("plcle", GetMnemonic("Photocell control", "Efficacy NCM England 2013"))
        ' The bare 2013 name is rejected, while the England 2013 and Wales 2014 names are accepted
        ' above.
        Assert.False(isValidCalcMethod("Efficacy NCM 2013"))
    End Sub

    <Fact>
    Public Sub GenerateFunctionString_PhotocellEfficacyKeepsFieldOrderTimerAndMethodCode()
        noConvert = True
        Dim ic As New clsLCTIC With {.ControlType = "Photocell control", .CalculationMethod = "Efficacy NCM England 2013",
            .PIRFactor = "0.9", .Efficacy = "70", .MinPercentageGain = "20", .TargetIlluminance = "400", .MinIlluminance = "50",
            .ParasiticPower = "0.1", .TimerClock = True, .DisplayLightingGain = "2", .MaintenanceFactor = "0.8"}
        ic.UpdateMnemonic()
        ic.GenerateFunctionString()
        ' After the mnemonic and a 0, the properties follow in the order they are set above, with
        ' TimerClock True written as 1, and a last 1 for the England 2013 method.
        Assert.Equal("plcle,0,0.9,70,20,400,50,0.1,1,2,0.8,1", ic.LFuncString)
    End Sub

    <Fact>
    Public Sub GainMethod_MinPercentageFollowsGainsAndIsClampedTo100()
        noConvert = True
        Dim ic As New clsLCTIC With {.TargetIlluminance = "500", .MinGain = "15", .MaxGain = "10"}
        ' The expected values match 15 / 10 = 150 %, clamped to 100, and 10 × 100 / 500 = 2.
        Assert.Equal("100", ic.MinPercentageGain)
        Assert.Equal("2", ic.Efficiency)
    End Sub

    <Fact>
    Public Sub DisplayValues_AreConvertedToTheGeneralUnitsSystem()
        Dim key = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\CYDAFEN\TasManager\Units")
        key.SetValue("System", 1)
        Try
            noConvert = False
            Dim ic As New clsLCTIC With {.MaxGain = "1", .TargetIlluminance = "10"}
            ' With System set to 1, the Value getters scale by 10.764 (1 gives 10.764, 10 gives
            ' 107.64), while the property itself keeps the stored 1.
            Assert.Equal(10.764, CDbl(ic.MaxGainValue()), 2)
            Assert.Equal(107.64, CDbl(ic.TargetIlluminanceValue()), 1)
            Assert.Equal(1.0, CDbl(ic.MaxGain), 4)
        Finally
            Microsoft.Win32.Registry.CurrentUser.DeleteSubKey("Software\CYDAFEN\TasManager\Units")
            noConvert = True
        End Try
    End Sub

    <Fact>
    Public Sub Import_OldEfficacyStringWithoutMethodCodeDefaultsToNCM2010()
        Dim doc = MakeTbd(path)
        Dim p = doc.Building.GetICByName("Corridor").GetInternalGain().GetProfile(9)
        p.type = TBD.ProfileTypes.DailyChangeToKeepValue
        p.function = "nlcle,0,0.8,60,400,2"
        Dim row As String = Nothing
        ' Reads the Corridor row's control type, method, column 8 and target illuminance. A string
        ' without the trailing method code imports as Efficacy NCM 2010.
        RunPlugin(doc, Sub(f) row = String.Join("|", f.dgvMain(1, 1).Value, f.dgvMain(2, 1).Value, f.dgvMain(8, 1).Value, f.dgvMain(4, 1).Value))
        Assert.Equal("No control|Efficacy NCM 2010|1|400", row)
    End Sub

    <Fact>
    Public Sub Apply_RefusesMinimumIlluminanceAboveTargetAndLeavesTheTbd()
        Dim doc = MakeTbd(path)
        Dim msgs = RunPlugin(doc, Sub(f)
                                      f.dgvMain(3, 0).Value = "600"
                                      f.dgvMain(1, 1).Value = "Manual control"
                                      f.btnApply.PerformClick()
                                  End Sub)
        Assert.Equal({"Office: the minimum illuminance exceeds the target illuminance."}, msgs.ToArray())
        ' The Corridor row's valid edit is not written either, so its profile keeps the Hourly
        ' type.
        Assert.Equal(TBD.ProfileTypes.Hourly, doc.Building.GetICByName("Corridor").GetInternalGain().GetProfile(9).type)
    End Sub

    <Fact>
    Public Sub RemoveBlankEntries_DropsConsecutiveBlanks()
        Dim a() As String = {"a", "", "", "b", ""}
        RemoveBlankEntriesFromArray(a)
        ' The array is changed in place and shrinks to the non-blank entries, keeping their order.
        Assert.Equal({"a", "b"}, a)
    End Sub
End Class

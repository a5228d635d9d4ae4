' Drives the seasonal efficiency job end to end. Each test builds a TPD model with a plant room,
' refrigerant groups piped to outdoor heat pumps and constant hourly result series, then saves and
' closes it. It then runs Form1's non-public CalcEfficiency while a timer answers the job's
' windows. The CSV written next to the model is read back, and labelled values are parsed from it,
' one block per refrigerant group. Every series holds one value for 8760 hours, so each expected
' kWh figure is a wattage times 8.76. The tests check how indoor-unit and outdoor-unit power is
' split between heating and cooling.
Imports System.Reflection
Imports PartLSeasonalEfficiencyCalculator

Public Class CalcEfficiencyTests

    ''' <summary>
    ''' These are 8760 equal hourly values. A constant of W watts sums to W × 8760 Wh, which is W ×
    ''' 8.76 kWh in the assertions.
    ''' </summary>
    Private Shared Function Hours(v As Single) As Single()
        Return Enumerable.Repeat(v, 8760).ToArray()
    End Function

    ''' <summary>
    ''' doc comes back ByRef so the test can add components to the plant room and then save and
    ''' close that same document before the job opens the file.
    ''' </summary>
    Private Shared Function NewTpd(dir As String, ByRef doc As TPD.TPDDoc) As TPD.PlantRoom
        doc = New TPD.TPDDocClass
        doc.Create(Path.Combine(dir, "model.tpd"))
        Return doc.EnergyCentre.AddPlantRoom("Plant Room")
    End Function

    ''' <summary>Runs Form1.CalcEfficiency on the file; accepts its save dialog (the proposed CSV path) and
    ''' closes any other window (a message), whose title is returned in messages.</summary>
    Private Shared Function RunJob(tpdPath As String, messages As List(Of String)) As String()
        Dim csv = Path.Combine(Path.GetDirectoryName(tpdPath), "Heat SSEEF Cool SSEER.csv")
        Using form As New Form1
            ' The WinForms timer ticks on the UI thread. Its ticks are handled while the job's
            ' modal windows run their message loops, so windows opened during the synchronous
            ' Invoke still get answered.
            Dim timer As New Timer With {.Interval = 200}
            AddHandler timer.Tick,
                Sub()
                    ' A copy is iterated because closing a form changes Application.OpenForms.
                    For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                        If f Is form Then Continue For
                        ' Only the save dialog is accepted, which keeps its proposed path. Any
                        ' other window counts as a message: it is recorded and closed, so an empty
                        ' list means the job showed none.
                        If f.Text.StartsWith("Save Heat") AndAlso f.AcceptButton IsNot Nothing Then
                            f.AcceptButton.PerformClick()
                        Else
                            messages.Add(f.Text)
                            f.Close()
                        End If
                    Next
                End Sub
            timer.Start()
            ' CalcEfficiency is a non-public instance method, called with the full model path and
            ' its file name. It returns before the timer is stopped.
            GetType(Form1).GetMethod("CalcEfficiency", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(form, {tpdPath, Path.GetFileName(tpdPath)})
            timer.Stop()
        End Using
        ' With no CSV the array is empty, and any later Value call then fails on found(block).
        Return If(File.Exists(csv), File.ReadAllLines(csv), New String() {})
    End Function

    ''' <summary>
    ''' Takes the lines starting with the label and a comma, picks the block-th one when a label
    ''' repeats for each group, and parses its second field with the invariant culture. For example,
    ''' "Heat SSEEF, 3.3077" gives 3.3077.
    ''' </summary>
    Private Shared Function Value(lines As String(), label As String, Optional block As Integer = 0) As Double
        Dim found = lines.Where(Function(l) l.StartsWith(label & ",")).ToList()
        Return Double.Parse(found(block).Split(","c)(1).Trim(), Globalization.CultureInfo.InvariantCulture)
    End Function

    <Fact>
    Public Sub Job_WritesHeatSseefAndCoolSseerOfARefrigerantGroup()
        Dim dir = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "partl-" & Guid.NewGuid().ToString("N"))).FullName
        Dim doc As TPD.TPDDoc = Nothing
        Dim pr = NewTpd(dir, doc)
        Dim sys = pr.AddSystem("VRF")
        Dim zone = sys.AddComponent(New TPD.SystemZone With {.Name = "Office"})
        Dim unit = zone.AddZoneComponent(New TPD.DXCoilUnit With {.Name = "Indoor unit"})
        ' heating 3000 W, cooling 800 + latent 200 W, electricity 400 W: 300 W to heating, 100 W to cooling
        unit.SetResultsData(1, Hours(3000)) : unit.SetResultsData(2, Hours(800)) : unit.SetResultsData(3, Hours(200)) : unit.SetResultsData(4, Hours(400))
        Dim grp = pr.AddComponent(New TPD.RefrigerantGroup With {.Name = "Group 1"})
        grp.AddComponent(unit)
        Dim hp = pr.AddComponent(New TPD.AirSourceHeatPump With {.Name = "Outdoor unit", .ManufacturerName = "Maker", .ProductName = "VRF 10"})
        ' The pipe links the refrigerant group to this outdoor unit. That link decides which heat
        ' pump the group's units are summed with.
        pr.AddPipe(grp, 1, hp, 1)
        ' heating 4000 W, cooling 1000 W, electricity 1250 W: 1000 W to heating, 250 W to cooling
        hp.SetResultsData(1, Hours(4000)) : hp.SetResultsData(2, Hours(1000)) : hp.SetResultsData(3, Hours(1250))
        doc.Save() : doc.Close()

        Dim messages As New List(Of String)
        Dim lines = RunJob(Path.Combine(dir, "model.tpd"), messages)

        Assert.Empty(messages)
        Assert.Contains("Heat Pump Name, Outdoor unit", lines)
        Assert.Contains("Heat Pump Type, Air Source Heat Pump", lines)
        ' The outdoor unit's 4000 W of heating plus the indoor unit's 300 W electricity share
        ' gives 4300 W, and 4300 × 8.76 = 37668 kWh.
        Assert.Equal(4300 * 8.76, Value(lines, "Heating Demand (kWh)"), 0)
        ' Consumption takes electricity only: the outdoor unit's 1000 W heating share plus the
        ' indoor unit's 300 W.
        Assert.Equal(1300 * 8.76, Value(lines, "Heating Consumption (kWh)"), 0)
        ' Heating demand over consumption is 4300 / 1300 ≈ 3.3077, checked to four places.
        Assert.Equal(4300 / 1300, Value(lines, "Heat SSEEF"), 4)
        ' Cooling demand is 1000 W outdoor plus the indoor 100 W share, over 250 + 100 W of
        ' electricity, so 1100 / 350 ≈ 3.1429.
        Assert.Equal(1100 / 350, Value(lines, "Cool SSEER"), 4)
    End Sub

    <Fact>
    Public Sub DXCoil_WithoutOutputDuct_TakesTheFanOnItsInputDuct()
        Dim dir = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "partl-" & Guid.NewGuid().ToString("N"))).FullName
        Dim doc As TPD.TPDDoc = Nothing
        Dim pr = NewTpd(dir, doc)
        Dim sys = pr.AddSystem("AHU")
        Dim fan = sys.AddComponent(New TPD.Fan With {.Name = "Supply fan"})
        Dim coil = sys.AddComponent(New TPD.DXCoil With {.Name = "DX coil"})
        ' The duct runs from the fan into the coil's input. The coil has no output duct, so the
        ' fan is found upstream of it.
        sys.AddDuct(fan, 1, coil, 1)
        coil.SetResultsData(9, Hours(1000))
        fan.SetResultsData(9, Hours(100))
        Dim grp = pr.AddComponent(New TPD.RefrigerantGroup With {.Name = "Group 1"})
        grp.AddComponent(coil)
        Dim hp = pr.AddComponent(New TPD.AirSourceHeatPump With {.Name = "Outdoor unit"})
        pr.AddPipe(grp, 1, hp, 1)
        ' The heat pump has no cooling series, so all of its 300 W of electricity counts as
        ' heating.
        hp.SetResultsData(1, Hours(900)) : hp.SetResultsData(3, Hours(300))
        doc.Save() : doc.Close()

        Dim messages As New List(Of String)
        Dim lines = RunJob(Path.Combine(dir, "model.tpd"), messages)

        Assert.Empty(messages)
        ' the fan's 100 W (all heating: the coil only heats) joins the heat pump's 900 W / 300 W
        Assert.Equal(1000 * 8.76, Value(lines, "Heating Demand (kWh)"), 0)
        Assert.Equal(400 * 8.76, Value(lines, "Heating Consumption (kWh)"), 0)
    End Sub

    <Fact>
    Public Sub EachRefrigerantGroup_SumsOnlyItsOwnUnitsAndOutdoorUnit()
        Dim dir = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "partl-" & Guid.NewGuid().ToString("N"))).FullName
        Dim doc As TPD.TPDDoc = Nothing
        Dim pr = NewTpd(dir, doc)
        Dim sys = pr.AddSystem("VRF")
        Dim zone = sys.AddComponent(New TPD.SystemZone With {.Name = "Office"})
        Dim unitA = zone.AddZoneComponent(New TPD.DXCoilUnit With {.Name = "Unit A"})
        unitA.SetResultsData(2, Hours(500)) : unitA.SetResultsData(4, Hours(50))
        Dim unitB = zone.AddZoneComponent(New TPD.DXCoilUnit With {.Name = "Unit B"})
        unitB.SetResultsData(4, Hours(20))
        Dim grpA = pr.AddComponent(New TPD.RefrigerantGroup With {.Name = "Group A"})
        grpA.AddComponent(unitA)
        Dim grpB = pr.AddComponent(New TPD.RefrigerantGroup With {.Name = "Group B"})
        grpB.AddComponent(unitB)
        Dim ashp = pr.AddComponent(New TPD.AirSourceHeatPump With {.Name = "Air unit"})
        ' Only group A is piped to the air source unit and only group B to the water source unit,
        ' so no unit's power crosses groups.
        pr.AddPipe(grpA, 1, ashp, 1)
        ashp.SetResultsData(2, Hours(2000)) : ashp.SetResultsData(3, Hours(500))
        Dim wshp = pr.AddComponent(New TPD.HeatPump With {.Name = "Water unit"})
        pr.AddPipe(grpB, 1, wshp, 1)
        ' water-source series: 4 heating, 5 cooling, 6 electricity
        wshp.SetResultsData(4, Hours(1500)) : wshp.SetResultsData(5, Hours(500)) : wshp.SetResultsData(6, Hours(400))
        doc.Save() : doc.Close()

        Dim messages As New List(Of String)
        Dim lines = RunJob(Path.Combine(dir, "model.tpd"), messages)

        Assert.Empty(messages)
        ' There is one block per group, in the order shown: block 0 is group A with the air unit,
        ' and block 1 is group B with the water unit.
        Assert.Equal({"Heat Pump Name, Air unit", "Heat Pump Name, Water unit"}, lines.Where(Function(l) l.StartsWith("Heat Pump Name")).ToArray())
        ' group A: cooling only (unit A's 50 W, outdoor 2000 W / 500 W)
        Assert.Equal(2050 * 8.76, Value(lines, "Cooling Demand (kWh)", 0), 0)
        Assert.Equal(550 * 8.76, Value(lines, "Cooling Consumption (kWh)", 0), 0)
        ' group B: unit B's 20 W without load splits evenly; outdoor 400 W split 3:1
        Assert.Equal(1510 * 8.76, Value(lines, "Heating Demand (kWh)", 1), 0)
        ' The water unit's 400 W, split 3:1 by its 1500 W heating and 500 W cooling, gives 300 W;
        ' half of unit B's 20 W brings it to 310 W.
        Assert.Equal(310 * 8.76, Value(lines, "Heating Consumption (kWh)", 1), 0)
        Assert.Equal(510 * 8.76, Value(lines, "Cooling Demand (kWh)", 1), 0)
        ' Cooling electricity is the remaining 100 W plus the other half, 10 W, of unit B's 20 W.
        Assert.Equal(110 * 8.76, Value(lines, "Cooling Consumption (kWh)", 1), 0)
    End Sub
End Class

Imports EDSL.Controls.Tree
Imports TPDi

''' <summary>The manufacturer-data wizard on refrigerant groups: outdoor units dragged onto an air-source and a
''' water-source heat pump, indoor units onto the groups' DX coil unit and DX coil, Finish.</summary>
Public Class HeatPumpTests

    ''' <summary>The test plant plus two refrigerant groups: DX coil unit "DXU" (in the zone) piped to air-source
    ''' heat pump "ASHP", DX coil "DXC" (with its fan) piped to water-source heat pump "WSHP". With fanUpstream the
    ''' fan feeds the coil, which has no duct out.</summary>
    Private Function MakeRefrigerantPlant(dir As String, Optional fanUpstream As Boolean = False) As TPD.TPDDoc
        Dim doc = MakePlant(Path.Combine(dir, "plant.tpd"), MakeBuilding(Path.Combine(dir, "building.tbd")))
        Dim room = doc.EnergyCentre.GetPlantRoom(1)
        Dim sys = room.GetSystem(1)
        Dim unit = CType(sys.GetComponent(4), TPD.SystemZone).AddZoneComponent(New TPD.DXCoilUnit With {.Name = "DXU"})
        Dim coil = sys.AddComponent(New TPD.DXCoil With {.Name = "DXC"})
        Dim fan = sys.AddComponent(New TPD.Fan With {.Name = "DX fan"})
        If fanUpstream Then sys.AddDuct(fan, 1, coil, 1) Else sys.AddDuct(coil, 1, fan, 1)

        Dim airGroup = room.AddComponent(New TPD.RefrigerantGroup With {.Name = "RG air"})
        airGroup.AddComponent(unit)
        room.AddPipe(airGroup, 1, room.AddComponent(New TPD.AirSourceHeatPump With {.Name = "ASHP", .Type = TPD.tpdHeatPumpType.HeatPump}), 1)
        Dim waterGroup = room.AddComponent(New TPD.RefrigerantGroup With {.Name = "RG water"})
        waterGroup.AddComponent(coil)
        room.AddPipe(waterGroup, 1, room.AddComponent(New TPD.HeatPump With {.Name = "WSHP", .Type = TPD.tpdHeatPumpType.HeatPump}), 1)
        doc.Save()
        Return doc
    End Function

    ''' <summary>Runs the wizard from the plug-in's start, dragging the outdoor units onto the heat pumps (and,
    ''' with indoor, the indoor units onto the coils); returns the messages shown and the saved document re-read.</summary>
    Private Function RunWizard(indoor As Boolean, ByRef back As TPD.TPDDoc, Optional moreSql As String = Nothing, Optional fanUpstream As Boolean = False) As List(Of String)
        Dim dir = NewFolder()
        Dim db = MakeDatabase(Path.Combine(dir, "plant.tpdi"), "tpdi.sql")
        If moreSql IsNot Nothing Then Execute(db, moreSql)
        WriteInstallerKeys(db, "")
        Dim doc = MakeRefrigerantPlant(dir, fanUpstream)

        Dim messages As New List(Of String)
        Dim app As New TPDiApp()
        app.SetPointer(doc)
        Dim finished = False
        Dim isUnit = Function(name As String) Function(n As Object) TypeOf n Is HeatPumpCompNode AndAlso DirectCast(n, HeatPumpCompNode).Name = name
        Dim isCoil = Function(name As String) Function(n As Object) TypeOf n Is DXCoilCompNode AndAlso DirectCast(n, DXCoilCompNode).Name.StartsWith(name)
        Drive(AddressOf app.LaunchImportWizard,
              Function(msgs)
                  Dim frm = OpenForm(Of frmMain)()
                  If frm Is Nothing OrElse Not frm.wzdImport.Created Then Return False
                  If finished Then
                      frm.Close()
                      Return True
                  End If
                  Dim page = frm.wzdImport.Pages(frm.wzdImport.PageIndex)
                  If page Is frm.wzdPagePlant Then
                      Dim p = frm.PnlPlantSide
                      DragOnto(p.tvaDBOutdoorUnits, Function(n) TypeOf n Is OutdoorUnitNode AndAlso DirectCast(n, OutdoorUnitNode).OutdoorUnitName = "AO-14", p.tvaPlantComponents, isUnit("ASHP"))
                      DragOnto(p.tvaDBOutdoorUnits, Function(n) TypeOf n Is OutdoorUnitNode AndAlso DirectCast(n, OutdoorUnitNode).OutdoorUnitName = "WO-22", p.tvaPlantComponents, isUnit("WSHP"))
                  ElseIf page Is frm.wzdPageAir AndAlso indoor Then
                      Dim p = frm.PnlAirSide
                      ' The indoor-unit list shows the units paired with the selected coil's outdoor unit.
                      Dim selectCoil = Sub(name As String)
                                           p.tvaSystemComponents.ExpandAll()
                                           p.tvaSystemComponents.ClearSelection()
                                           p.tvaSystemComponents.AllNodes.First(Function(n) isCoil(name)(n.Tag)).IsSelected = True
                                       End Sub
                      selectCoil("DXU")
                      DragOnto(p.tvaDBIndoorUnits, Function(n) TypeOf n Is IndoorUnitNode AndAlso DirectCast(n, IndoorUnitNode).IndoorUnitName = "IU-28", p.tvaSystemComponents, isCoil("DXU"))
                      selectCoil("DXC")
                      DragOnto(p.tvaDBIndoorUnits, Function(n) TypeOf n Is IndoorUnitNode AndAlso DirectCast(n, IndoorUnitNode).IndoorUnitName = "IW-36", p.tvaSystemComponents, isCoil("DXC"))
                  ElseIf page Is frm.wzdFinish Then
                      frm.wzdImport.PerformFinish()
                      finished = True
                      Return False
                  End If
                  frm.wzdImport.PerformNext()
                  Return False
              End Function, messages)

        doc.Save()
        back = New TPD.TPDDoc()
        Assert.True(back.Open(Path.Combine(dir, "plant.tpd")))
        Return messages
    End Function

    Private Shared Function Unit(Of T)(doc As TPD.TPDDoc, name As String) As T
        Dim room = doc.EnergyCentre.GetPlantRoom(1)
        Return Enumerable.Range(1, room.GetComponentCount()).Select(Function(i) room.GetComponent(i)).OfType(Of T)().
            First(Function(c) CType(CObj(c), TPD.ITPDComponent).Name = name)
    End Function

    <Fact>
    Public Sub Wizard_ImportsOutdoorUnitsIntoTheHeatPumps()
        Dim back As TPD.TPDDoc = Nothing
        Dim messages = RunWizard(False, back)
        Dim summary = messages.FirstOrDefault(Function(m) m.StartsWith("Data import complete"))
        Assert.True(summary IsNot Nothing, String.Join(" | ", messages))

        Dim ashp = Unit(Of TPD.AirSourceHeatPump)(back, "ASHP")
        Assert.Equal("AO-14", ashp.ProductName)
        Assert.Equal("Acme", ashp.ManufacturerName)
        Assert.Equal(TPD.tpdHeatPumpType.HeatPump, ashp.Type)
        Assert.Equal(25.0, ashp.StandbyPower, 6)
        Assert.Equal(14000.0, ashp.CoolingCapacity.Value, 6)
        Assert.Equal(4000.0, ashp.CoolingPower.Value, 6)
        Assert.Equal(16000.0, ashp.HeatingCapacity.Value, 6)
        Assert.Equal(4200.0, ashp.HeatingPower.Value, 6)
        Assert.Equal(0, ashp.CondenserFanLoad.GetModifierCount())
        ' Cooling capacity by outdoor dry bulb (25, 35 degC) and by connected index (0, 50 %, 100 % of nominal).
        Dim byTemp = ashp.CoolingCapacity.GetModifierTable(1)
        Assert.Equal(25.0, byTemp.GetAxisValue(1, 1))
        Assert.Equal(35.0, byTemp.GetAxisValue(1, 2))
        Assert.Equal(1.05, byTemp.GetDataValue(1, 1, 1), 6)
        Assert.Equal(1.0, byTemp.GetDataValue(2, 1, 1), 6)
        Dim byIndex = ashp.CoolingCapacity.GetModifierTable(2)
        Assert.Equal(3, byIndex.GetSize(1))
        Assert.Equal(7000.0, byIndex.GetAxisValue(1, 2), 6)
        Assert.Equal(0.6, byIndex.GetDataValue(2, 1, 1), 6)
        Assert.Equal(0.9, ashp.CoolingPower.GetModifierTable(1).GetDataValue(1, 1, 1), 6)

        Dim wshp = Unit(Of TPD.HeatPump)(back, "WSHP")
        Assert.Equal("WO-22", wshp.ProductName)
        Assert.Equal(30.0, wshp.StandbyPower, 6)
        Assert.Equal(15.0, wshp.DesignPressureDrop, 6)
        Assert.Equal(22400.0, wshp.CoolingCapacity.Value, 6)
        Assert.Equal(25000.0, wshp.HeatingCapacity.Value, 6)
        ' Heating capacity by inlet water temperature (10, 20 degC).
        Dim byWater = wshp.HeatingCapacity.GetModifierTable(1)
        Assert.Equal(10.0, byWater.GetAxisValue(1, 1))
        Assert.Equal(0.9, byWater.GetDataValue(1, 1, 1), 6)
    End Sub

    ''' <summary>An HVRF air-source unit whose pump power rows hold two heating and three cooling part loads.</summary>
    <Fact>
    Public Sub Wizard_ImportsTheAirSourceHeatPumpsPumpPowerAndHeatingTables()
        Dim back As TPD.TPDDoc = Nothing
        Dim messages = RunWizard(False, back, "UPDATE OutdoorUnit SET HVRF = 'true' WHERE Name = 'AO-14';
            INSERT INTO OU_PP VALUES (1, 1, 50, 0, 0.5), (1, 1, 50, 50, 0.6), (1, 1, 50, 100, 0.7),
              (1, 1, 100, 0, 0.8), (1, 1, 100, 50, 0.9), (1, 1, 100, 100, 1.0);")
        Assert.True(messages.Any(Function(m) m.StartsWith("Data import complete")), String.Join(" | ", messages))

        Dim ashp = Unit(Of TPD.AirSourceHeatPump)(back, "ASHP")
        ' Axis 1 cooling part load (0, 50, 100), axis 2 heating part load (50, 100).
        Dim pump = ashp.AncillaryLoad.GetModifierTable(1)
        Assert.Equal({3, 2}, {pump.GetSize(1), pump.GetSize(2)})
        Assert.Equal({0.0, 50.0, 100.0, 50.0, 100.0}, {pump.GetAxisValue(1, 1), pump.GetAxisValue(1, 2), pump.GetAxisValue(1, 3), pump.GetAxisValue(2, 1), pump.GetAxisValue(2, 2)})
        Assert.Equal(0.8, pump.GetDataValue(1, 2, 1), 6)
        Assert.Equal(0.7, pump.GetDataValue(3, 1, 1), 6)
        ' Heating capacity by outdoor wet bulb (axis 1: -6, 6 degC) and dry bulb (axis 2: -5, 7 degC).
        Dim byTemp = ashp.HeatingCapacity.GetModifierTable(1)
        Assert.Equal(TPD.tpdProfileDataVariableType.tpdVariableTypeAWBCaseTemperature, byTemp.GetVariable(1))
        Assert.Equal(-6.0, byTemp.GetAxisValue(1, 1))
        Assert.Equal(TPD.tpdProfileDataVariableType.tpdVariableTypeADBCaseTemperature, byTemp.GetVariable(2))
        Assert.Equal(-5.0, byTemp.GetAxisValue(2, 1))
    End Sub

    <Fact>
    Public Sub Wizard_ImportsIndoorUnitsIntoTheDXCoils()
        Dim back As TPD.TPDDoc = Nothing
        Dim messages = RunWizard(True, back)
        Dim summary = messages.FirstOrDefault(Function(m) m.StartsWith("Data import complete"))
        Assert.True(summary IsNot Nothing, String.Join(" | ", messages))

        Dim sys = back.EnergyCentre.GetPlantRoom(1).GetSystem(1)
        Dim unit = CType(CType(sys.GetComponent(4), TPD.SystemZone).GetZoneComponent(2), TPD.DXCoilUnit)
        Assert.Equal("IU-28", unit.ProductName)
        Assert.Equal("Acme", unit.ManufacturerName)
        Assert.Equal(2800.0, unit.CoolingDuty.Value, 6)
        Assert.Equal(3200.0, unit.HeatingDuty.Value, 6)
        ' Cooling correction, CA over the nominal 2.8 kW: 2.94 kW at 25 degC outdoor = 1.05, 2.8 kW at 35 degC = 1.0.
        Dim cooling = unit.CoolingDuty.GetModifierTable(1)
        Assert.Equal(25.0, cooling.GetAxisValue(1, 1))
        Assert.Equal(1.05, cooling.GetDataValue(1, 1, 1), 6)
        Assert.Equal(1.0, cooling.GetDataValue(2, 1, 1), 6)
        ' Heating correction, SHC over the nominal 3.2 kW by outdoor wet bulb: 2.56 kW at -5 degC = 0.8, 3.2 kW at 6 degC = 1.0.
        Dim heating = unit.HeatingDuty.GetModifierTable(1)
        Assert.Equal(-5.0, heating.GetAxisValue(1, 1))
        Assert.Equal(0.8, heating.GetDataValue(1, 1, 1), 6)
        Assert.Equal(1.0, heating.GetDataValue(2, 1, 1), 6)
        ' Fan: the largest flow, 150 l/s; pressure 30 W / 150 l/s x 1000 = 200 Pa.
        Assert.Equal(150.0, unit.DesignFlowRate.Value, 6)
        Assert.Equal(200.0, unit.Pressure, 6)
        ' Bypass at 27/19 degC entering (0.01036 kg/kg) and 150 l/s (182.16 W/K): at 25 degC outdoor 2.16 kW sensible
        ' leaves 15.14 degC, 0.78 kW latent 0.00859 kg/kg, RH 80.2 %, bypass 0.198; at 35 degC 15.80 degC, 0.00864 kg/kg,
        ' RH 77.3 %, bypass 0.227; the mean is set.
        Assert.Equal(0.2124, unit.BypassFactor.Value, 4)

        Dim coil = Enumerable.Range(1, sys.GetComponentCount()).Select(Function(i) sys.GetComponent(i)).OfType(Of TPD.DXCoil)().Single()
        Assert.Equal("IW-36", coil.ProductName)
        Assert.Equal(3600.0, coil.CoolingDuty.Value, 6)
        Assert.Equal(4000.0, coil.HeatingDuty.Value, 6)
        ' 3.78 kW over 3.6 kW at 25 degC; 3.2 kW over 4.0 kW at -5 degC.
        Assert.Equal(1.05, coil.CoolingDuty.GetModifierTable(1).GetDataValue(1, 1, 1), 6)
        Assert.Equal(0.8, coil.HeatingDuty.GetModifierTable(1).GetDataValue(1, 1, 1), 6)
        ' The coil's fan: 200 l/s, 80 W / 200 l/s x 1000 = 400 Pa.
        Dim fan = Enumerable.Range(1, sys.GetComponentCount()).Select(Function(i) sys.GetComponent(i)).OfType(Of TPD.Fan)().Single(Function(f) f.Name = "DX fan")
        Assert.Equal(200.0, fan.DesignFlowRate.Value, 6)
        Assert.Equal(400.0, fan.Pressure, 6)
        ' Bypass at 200 l/s (242.88 W/K): 2.7 and 1.08 kW at 25 degC give 0.241, 2.6 and 1.0 kW at 35 degC 0.249.
        Assert.Equal(0.2450, coil.BypassFactor.Value, 4)
    End Sub

    ''' <summary>The indoor unit's cooling rows also hold a second indoor wet bulb at 25 degC outdoor only, so
    ''' the 3-D table has no point at 35 degC outdoor, 27 degC indoor dry bulb (the highest), 22 degC wet bulb.</summary>
    <Fact>
    Public Sub Wizard_ImportsAnIndoorUnitWhose3DCoolingTableHasAGapAtTheHighestIndoorDryBulb()
        Dim back As TPD.TPDDoc = Nothing
        Dim messages = RunWizard(True, back, "INSERT INTO IU_CT VALUES (9, 2, 1, 25, NULL, 27, 22, 3.08, 2.2);
            INSERT INTO OU_IU_Pair_CapacityLookUp VALUES (1, 9);")
        Assert.True(messages.Any(Function(m) m.StartsWith("Data import complete")), String.Join(" | ", messages))

        Dim sys = back.EnergyCentre.GetPlantRoom(1).GetSystem(1)
        Dim unit = CType(CType(sys.GetComponent(4), TPD.SystemZone).GetZoneComponent(2), TPD.DXCoilUnit)
        Dim cooling = unit.CoolingDuty.GetModifierTable(1)
        Assert.Equal({2, 1, 2}, {cooling.GetSize(1), cooling.GetSize(2), cooling.GetSize(3)})
        ' 3.08 kW over the nominal 2.8 kW at 25 degC outdoor, 22 degC wet bulb.
        Assert.Equal(1.1, cooling.GetDataValue(1, 1, 2), 6)
    End Sub

    <Fact>
    Public Sub Wizard_FindsTheFanUpstreamOfADXCoil()
        Dim back As TPD.TPDDoc = Nothing
        RunWizard(True, back, fanUpstream:=True)
        Dim sys = back.EnergyCentre.GetPlantRoom(1).GetSystem(1)
        Dim fan = Enumerable.Range(1, sys.GetComponentCount()).Select(Function(i) sys.GetComponent(i)).OfType(Of TPD.Fan)().Single(Function(f) f.Name = "DX fan")
        ' As when the fan is downstream of the coil: 200 l/s, 80 W / 200 l/s x 1000 = 400 Pa.
        Assert.Equal(200.0, fan.DesignFlowRate.Value, 6)
        Assert.Equal(400.0, fan.Pressure, 6)
    End Sub
End Class

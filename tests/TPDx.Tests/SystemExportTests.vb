Imports TPDx

''' <summary>A system exported into the plant document on its own.</summary>
Public Class SystemExportTests

    ''' <summary>Mechanical ventilation with recirculation: the heating coil's controller senses the duct leaving the
    ''' supply fan against a supply-temperature setpoint (the zones' lower limit plus the coil's DeltaT), so it senses
    ''' temperature.</summary>
    <Fact>
    Public Sub Export_MechVentRecirc_SupplyDuctControllerSensesTemperature()
        Dim doc As New TPD.TPDDoc()
        doc.Create(Path.Combine(NewFolder(), "plant.tpd"))
        Dim plant = doc.EnergyCentre.AddPlantRoom()
        Dim s As New sysMechVentRecirc()

        s.Export(doc, plant)

        Dim controllers = CType(GetField(plant.GetSystem(1), "Children"), Collections.IEnumerable).OfType(Of TPD.Controller)()
        Dim supply = controllers.Single(Function(c) c.Setpoint = -50 + s.HeatingCoil.DeltaT)
        Assert.Equal(TPD.tpdSensorType.tpdSensorTemp, supply.SensorType)
    End Sub

    ''' <summary>A fancoil group serving the office: the controller of the zone's terminal heating coil senses the zone's
    ''' temperature against the heating setpoint, not its moisture content.</summary>
    <Fact>
    Public Sub Export_FancoilGroup_TerminalHeatingControllerSensesZoneTemperature()
        Dim dir = NewFolder()
        Dim doc As New TPD.TPDDoc()
        doc.Create(Path.Combine(dir, "plant.tpd"))
        doc.EnergyCentre.AddTSDData(MakeResults(dir), 0)
        Dim plant = doc.EnergyCentre.AddPlantRoom()
        NewProject(Path.Combine(dir, "p.tpdx"))
        Try
            Dim office As New Zone("Office", 300, 100) With {.GUID = ZoneGuid1}
            TheProject.Zones.Add(office)
            Dim s As New sysFancoilGrp()
            TheProject.Systems.Add(s)
            s.AddZone(office)
            s.Export(doc, plant)
        Finally
            CloseProject()
        End Try

        Dim group = CType(GetField(plant.GetSystem(1), "Children"), Collections.IEnumerable).OfType(Of TPD.ComponentGroup)().Single()
        Dim heating = CType(GetField(group, "Children"), Collections.IEnumerable).OfType(Of TPD.Controller)().
            Single(Function(c) c.SensorPresetType = TPD.tpdSensorPresetType.tpdSensorPresetHeatingSetpoint)
        Assert.Equal(TPD.tpdSensorType.tpdZoneTemp, heating.SensorType)
    End Sub

    ''' <summary>A water-source chiller as added (a flat COP of 2 over the load): its efficiency goes to the plant
    ''' document as a plain load table of COPs, not multiplied by the liquid pressure drop.</summary>
    <Fact>
    Public Sub Export_WaterSourceChiller_EfficiencyIsAPlainLoadTable()
        Dim doc As New TPD.TPDDoc()
        doc.Create(Path.Combine(NewFolder(), "plant.tpd"))
        Dim plant = doc.EnergyCentre.AddPlantRoom()

        Dim wsc = CType(New compWSChiller().Export(plant, True), TPD.WaterSourceChiller)

        Dim table = CType(wsc.Efficiency.GetModifier(1), TPD.ProfileDataModifierTable)
        Assert.Equal(TPD.tpdProfileDataModifierMultiplier.tpdProfileDataModifierMultiplierNone, table.Multiplier)
    End Sub

End Class

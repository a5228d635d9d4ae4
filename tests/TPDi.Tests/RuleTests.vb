' Checks rules the wizard's pages depend on. The database page must accept only version 2 and
' report why older or newer versions are refused. The boiler page's model filter must rebuild the
' database list once the page is initialised. InitialiseModel must give chilled beams in a second
' plant room the same building zone name and upper limit as the first room's beam. Each test
' writes the installer keys, resolves the database path and sets the active document before the
' page or model reads the globals.
Imports EDSL.Controls.Tree
Imports TPDi

''' <summary>Rules the wizard's pages rest on.</summary>
Public Class RuleTests

    <Theory>
    <InlineData(2, True, "")>
    <InlineData(1, False, "Database older version cannot be loaded")>
    <InlineData(3, False, "Database newer version cannot be loaded")>
    Public Sub DatabasePage_AcceptsOnlyVersionTwo(version As Integer, accepted As Boolean, message As String)
        Dim db = MakeDatabase(Path.Combine(NewFolder(), "plant.tpdi"), "tpdi.sql")
        ' Only the version number varies between cases: 1 is reported as older, 3 as newer, and 2
        ' passes.
        Execute(db, "UPDATE Version SET VersionNo = @p0", version)
        WriteInstallerKeys(db, "")
        ' The globals pick up the database path only after the keys have been written.
        tpdiGlobals.GetDBPath()
        Dim messages As New List(Of String)
        Dim result As Boolean
        Using page As New pnlDatabasePath()
            ' The callback ends the drive at once, and the closure captures ValidatePage's result.
            Drive(Sub() result = page.ValidatePage(), Function(m) True, messages)
        End Using
        Assert.Equal(accepted, result)
        ' An accepted version must produce no message at all.
        Assert.Equal(If(message = "", New String() {}, {message}), messages)
    End Sub

    ''' <summary>Once a page is initialised its filters rebuild the database list (the flag means the same on every page).</summary>
    <Fact>
    Public Sub BoilerPage_ModelFilterRebuildsTheListAfterInitialise()
        Dim dir = NewFolder()
        Dim db = MakeDatabase(Path.Combine(dir, "plant.tpdi"), "tpdi.sql")
        ' XB-40 is added beside HB-25, which the assertion expects from the seed script.
        Execute(db, "INSERT INTO HeatPumpBoiler VALUES (2, 'XB-40', 1, 2, 1, 8)")
        Execute(db, "INSERT INTO HPB_Capacity VALUES (2, @p0, @p1, @p2)", 7, 35, 40)
        WriteInstallerKeys(db, "")
        tpdiGlobals.GetDBPath()
        tpdiGlobals.tpdActiveDoc = MakePlant(Path.Combine(dir, "plant.tpd"), MakeBuilding(Path.Combine(dir, "b.tbd")))
        tpdiGlobals.tpdiModel.InitialiseModel()

        Using host As New Form(), page As New pnlBoilers()
            host.Controls.Add(page)
            host.Show()
            page.Initialise()
            Dim units = Function() page.tvaDatabase.AllNodes.Select(Function(n) n.Tag).OfType(Of BoilerUnitNode)().Select(Function(b) b.BoilerName).ToList()
            page.tvaDatabase.ExpandAll()
            ' The list's order is not part of the rule, so the names are sorted before comparing.
            Assert.Equal({"HB-25", "XB-40"}, units().OrderBy(Function(s) s))

            ' Lower-case "xb" still keeps XB-40, so the filter ignores case. The rebuilt list is
            ' expanded again before reading.
            page.txtFilterByModel.Text = "xb"
            page.tvaDatabase.ExpandAll()
            Assert.Equal({"XB-40"}, units())
        End Using
    End Sub

    ''' <summary>A beam in a second plant room takes its zone and limits from the building, as the first room's beam does.</summary>
    <Fact>
    Public Sub Model_BeamsOfEveryPlantRoomGetTheirZoneFromTheBuilding()
        Dim dir = NewFolder()
        Dim doc = MakePlant(Path.Combine(dir, "plant.tpd"), MakeBuilding(Path.Combine(dir, "b.tbd")))
        Dim room = doc.EnergyCentre.AddPlantRoom("Plant Room 2")
        room.AddComponent(New TPD.BoilerPlant With {.Name = "Boiler 2"}).SetResultsData(1, {1.0F})
        Dim zone = room.AddSystem("AHU 2").AddComponent(New TPD.SystemZone With {.Name = "Zone 2"})
        ' ZoneGuid links this zone to the same building zone, "Office 1", that the first room's
        ' beam uses.
        zone.AddZoneLoad("Office 1", ZoneGuid)
        zone.AddZoneComponent(New TPD.ChilledBeam With {.Name = "Beam 2"})
        tpdiGlobals.tpdActiveDoc = doc
        tpdiGlobals.tpdiModel.InitialiseModel()

        ' Beams are gathered from the system sides of all component groups, so one beam from each
        ' plant room is expected.
        Dim beams = tpdiGlobals.tpdiModel.ComponentGroups.SelectMany(Function(g) g.SystemSide).OfType(Of ChilledBeamComp)().ToList()
        Assert.Equal({"Office 1", "Office 1"}, beams.Select(Function(b) b.ChilledBeamData.tpdZoneName))
        ' The upper limit of 24 comes from the building zone for both beams.
        Assert.Equal({24.0F, 24.0F}, beams.Select(Function(b) b.ChilledBeamData.tpdZoneUpperLimit))
    End Sub
End Class

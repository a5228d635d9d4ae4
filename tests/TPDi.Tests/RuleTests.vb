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
        Execute(db, "UPDATE Version SET VersionNo = @p0", version)
        WriteInstallerKeys(db, "")
        tpdiGlobals.GetDBPath()
        Dim messages As New List(Of String)
        Dim result As Boolean
        Using page As New pnlDatabasePath()
            Drive(Sub() result = page.ValidatePage(), Function(m) True, messages)
        End Using
        Assert.Equal(accepted, result)
        Assert.Equal(If(message = "", New String() {}, {message}), messages)
    End Sub

    ''' <summary>Once a page is initialised its filters rebuild the database list (the flag means the same on every page).</summary>
    <Fact>
    Public Sub BoilerPage_ModelFilterRebuildsTheListAfterInitialise()
        Dim dir = NewFolder()
        Dim db = MakeDatabase(Path.Combine(dir, "plant.tpdi"), "tpdi.sql")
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
            Assert.Equal({"HB-25", "XB-40"}, units().OrderBy(Function(s) s))

            page.txtFilterByModel.Text = "xb"
            page.tvaDatabase.ExpandAll()
            Assert.Equal({"XB-40"}, units())
        End Using
    End Sub
End Class

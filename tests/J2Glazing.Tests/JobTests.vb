' Runs each job of frmMain through its own handlers on the three-zone building from MakeTbd. Open
' calls the Load handler while a timer answers its file dialog. The tests then act through Click,
' Settings, DropZones and grid cells, and read back the storey tree, glazing rows, results tree,
' labels and myJ2Building. myJ2Building is module-level state shared by every test, and test
' parallelization is turned off for the assembly.
Imports ClosedXML.Excel
Imports J2Glazing

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>Each job of the program once, from its own handlers, on a building made with the TBD stand-in.</summary>
Public Class JobTests

    ''' <summary>
    ''' The store's window at 350 degrees joins the office's North window at 10, so the areas add to
    ''' 6 + 3 = 9 and the height kept is 2. The linked window forms Internal, 300 degrees gives
    ''' North West, and the roof light makes no row.
    ''' </summary>
    <Fact>
    Public Sub Open_PlacesZonesOnStoreysAndSumsGlazingPerStoreyAndSector()
        Dim tbd = MakeTbd(NewDir())
        Using form = Open(tbd)
            Assert.Equal(tbd, form.Label1.Text)
            Assert.Equal({"Ground Floor: Ground Office, Ground Store", "First Floor: First Office"}, Storeys(form))
            ' the store's window at 350 degrees joins the office's north window: areas summed, tallest height kept
            Assert.Equal({"Window A|Ground Floor|North|9|2", "Window A|Ground Floor|East|4|2", "Window A|Ground Floor|Internal|2|2",
                          "Window A|First Floor|South|5|2.5", "Window B|First Floor|North West|2|2"}, Rows(form))
            ' Elements(0) is the first row, Window A on Ground Floor North; its U and g must equal
            ' what its construction reports through GetUValue(7) and GetGlazingValues(9).
            Dim be = myJ2Building.Elements(0)
            Dim winA = New TBD.TBDDocument
            winA.openReadOnly(tbd)
            Dim c = winA.Building.GetBuildingElementByName("Window A").GetConstruction()
            Assert.Equal(c.GetUValue(7), be.UValueCurrent)
            Assert.Equal(c.GetGlazingValues(9), be.GValueCurrent)
            Assert.Equal("Building Result: No Climate Zone Selected", form.Label4.Text)
        End Using
    End Sub

    <Fact>
    Public Sub Window_ShowsItsButtonsInsideTheirTabs()
        Using form As New frmMain
            ' Show raises Load, which asks for a file, so it runs inside Run for the timer to
            ' answer that dialog.
            Run(form, Sub() form.Show(), MakeTbd(NewDir()))
            For Each btn In {form.btnAddStorey, form.btnRemoveStorey, form.btnExport}
                Assert.True(btn.Parent.ClientRectangle.Contains(btn.Bounds), btn.Text & " at " & btn.Bounds.ToString() & " outside " & btn.Parent.ClientRectangle.ToString())
            Next
        End Using
    End Sub

    <Fact>
    Public Sub EditStoreys_AddRenameMoveZoneAndRemove()
        Using form = Open(MakeTbd(NewDir()))
            Click(form, "btnAddStorey")
            Dim node = form.tvaStoreys.AllNodes.Last()
            ' The rename goes through the tree's inline editor: BeginEdit adds a TextBox to the
            ' tree's controls, and EndEdit(True) commits its text to the storey.
            form.nodeStoreyName.BeginEdit(node)
            form.tvaStoreys.Controls.OfType(Of TextBox)().Single().Text = "Mezzanine"
            form.nodeStoreyName.EndEdit(True)
            Assert.Equal("Mezzanine", myJ2Building.Storeys.Last().Name)

            ' Moving the store splits the North row by storey: 9 becomes 6 for the office (height
            ' 2) and 3 under Mezzanine, with the store's height 1.
            DropZones(form, "Mezzanine", "Ground Store")
            Assert.Equal({"Ground Floor: Ground Office", "First Floor: First Office", "Mezzanine: Ground Store"}, Storeys(form))
            Assert.Contains("Window A|Mezzanine|North|3|1", Rows(form))
            Assert.Contains("Window A|Ground Floor|North|6|2", Rows(form))

            ' The store goes back first so Mezzanine, the last node, is empty when it is selected
            ' and removed.
            DropZones(form, "Ground Floor", "Ground Store")
            form.tvaStoreys.ClearSelection()
            form.tvaStoreys.AllNodes.Last().IsSelected = True
            Click(form, "btnRemoveStorey")
            Assert.Equal({"Ground Floor: Ground Office, Ground Store", "First Floor: First Office"}, Storeys(form))
            Assert.Equal(2, myJ2Building.Storeys.Count)
        End Using
    End Sub

    <Fact>
    Public Sub RemoveStoreys_TheEmptyStoreyLeavesTheTreeWhenAStoreyWithZonesIsSelectedAfterIt()
        Using form = Open(MakeTbd(NewDir()))
            Click(form, "btnAddStorey")
            form.tvaStoreys.ClearSelection()
            ' The new empty storey and Ground Floor are both selected; one message is expected for
            ' the storey with zones, and only the empty storey goes.
            form.tvaStoreys.AllNodes.Last().IsSelected = True
            form.tvaStoreys.AllNodes.First().IsSelected = True
            Dim messages As New List(Of String)
            Click(form, "btnRemoveStorey", Nothing, messages)
            Assert.Single(messages)     ' storeys with zones are not deleted
            Assert.Equal({"Ground Floor: Ground Office, Ground Store", "First Floor: First Office"}, Storeys(form))
            Assert.Equal(2, myJ2Building.Storeys.Count)
        End Using
    End Sub

    <Fact>
    Public Sub EditGlazing_ShadingAndValuesChangeTheEnergyAndResults()
        Using form = Open(MakeTbd(NewDir()))
            Settings(form, "5", "A", "Class 3")
            Dim row = form.DataGridView1.Rows(0)
            Dim before = CSng(row.Cells("colAirConEnergy").Value)
            row.Cells("colShadingG").Value = 0.6F
            row.Cells("colShadingP").Value = 1.0F
            Dim be = myJ2Building.Elements(0)
            ' Row 0 is the North row with height 2, so a P of 1 gives P/H 0.5.
            Assert.Equal(0.5F, be.ShadingPoverH)         ' P 1 over height 2
            Assert.NotEqual(before, CSng(row.Cells("colAirConEnergy").Value))
            row.Cells("colGValue").Value = 0.0F
            row.Cells("colUValue").Value = 0.0F
            Assert.Equal(0.0F, CSng(row.Cells("colAirConEnergy").Value))
            ' With g and U at 0 the row's energy is 0, while the North target stays 3.036, as
            ' targets come from facade area.
            Assert.Contains("Ground Floor/North 3.036 0", Results(form))
        End Using
    End Sub

    <Fact>
    Public Sub GlazingGrid_SortsAscendingOnANewColumnAfterAnEarlierSort()
        Using form = Open(MakeTbd(NewDir()))
            Dim grid = form.DataGridView1
            grid.Sort(form.colHeight, ComponentModel.ListSortDirection.Ascending)
            grid.Sort(form.colArea, ComponentModel.ListSortDirection.Ascending)
            Assert.Equal({"2", "2", "4", "5", "9"}, grid.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells("colArea").FormattedValue)))
            Assert.Equal(SortOrder.Ascending, grid.SortOrder)
        End Using
    End Sub

    <Fact>
    Public Sub Results_ShowTargetsAndTotalsPerStoreyAndSector()
        Using form = Open(MakeTbd(NewDir()))
            Settings(form, "5", "A", "Class 3")
            Dim lines = Results(form)
            ' targets: facade area per sector times 0.092 (Class 3, option A, zone 5); totals: the elements' energy
            Dim total = Function(i As Integer) myJ2Building.Elements(i).AirConEnergy.ToString("0.###")
            ' Worked targets: Ground North 24 + 6 + 3 = 33 gives 3.036, East 4 gives 0.368,
            ' Internal 10 + 2 = 12 gives 1.104, and 49 gives 4.508. First South 25 gives 2.3,
            ' North West 2 gives 0.184, and 27 gives 2.484.
            Assert.Equal({"Ground Floor 4.508 " & (myJ2Building.Elements(0).AirConEnergy + myJ2Building.Elements(1).AirConEnergy + myJ2Building.Elements(2).AirConEnergy).ToString("0.###"),
                          "Ground Floor/North 3.036 " & total(0), "Ground Floor/East 0.368 " & total(1), "Ground Floor/Internal 1.104 " & total(2),
                          "First Floor 2.484 " & (myJ2Building.Elements(3).AirConEnergy + myJ2Building.Elements(4).AirConEnergy).ToString("0.###"),
                          "First Floor/South 2.3 " & total(3), "First Floor/North West 0.184 " & total(4)}, lines)
            Assert.Equal("Building Result: Failing Check", form.Label4.Text)
            Assert.Equal(form.Label4.Text, form.Label3.Text)
        End Using
    End Sub

    <Fact>
    Public Sub Export_WritesStoreysGlazingAndResultsSheets()
        Dim dir = NewDir()
        Using form = Open(MakeTbd(dir))
            Settings(form, "5", "A", "Class 3")
            Dim xlsx = Path.Combine(dir, "out.xlsx")
            Click(form, "btnExport", xlsx)
            Using book As New XLWorkbook(xlsx)
                Assert.Equal({"Storey Setup", "Glazing Setup", "Results"}, book.Worksheets.Select(Function(w) w.Name))
                Dim s = book.Worksheet("Storey Setup")
                Assert.Equal("5", s.Cell(2, 3).GetString())
                Assert.Equal({"Ground Floor", "Ground Office", "Ground Store", "First Floor", "First Office"},
                             {s.Cell(8, 2), s.Cell(8, 3), s.Cell(9, 3), s.Cell(11, 2), s.Cell(11, 3)}.Select(Function(c) c.GetString()))
                Dim g = book.Worksheet("Glazing Setup")
                Assert.Equal("Window A", g.Cell(3, 2).GetString())
                Assert.Equal("North", g.Cell(3, 4).GetString())
                Assert.Equal(9.0, g.Cell(3, 5).GetDouble())
                ' The sheet holds the energy as Rnd3 returns it, so the expected value passes
                ' through Rnd3 too.
                Assert.Equal(CDbl(Rnd3(myJ2Building.Elements(0).AirConEnergy)), g.Cell(3, 6).GetDouble())
                Assert.Equal("K3/G3", g.Cell(3, 12).FormulaA1)
                Dim r = book.Worksheet("Results")
                Assert.Equal("Ground Floor", r.Cell(3, 2).GetString())
                Assert.Equal("Ground Floor-North", r.Cell(4, 2).GetString())
                Assert.Equal(3.036, r.Cell(4, 3).GetDouble())
                ' Row 4 is Ground Floor-North, with its target 3.036 in C4; E4 holds 100*D4/C4 as
                ' a formula rather than a value.
                Assert.Equal("100*D4/C4", r.Cell(4, 5).FormulaA1)
            End Using
        End Using
    End Sub
End Class

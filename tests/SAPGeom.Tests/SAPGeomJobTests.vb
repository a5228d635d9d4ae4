' Runs the SAPGeom tool on the box model written by MakeBox and checks what it writes to the same
' temporary folder: the workbook box.xlsx, read with ClosedXML, and dwelling XML files when
' options in the setup file ask for them. Each run opens the TBD and hands it to SAPGeomApp
' through SetPointer. It then calls RunHidden, which works from the setup file beside the TBD, or
' RunSAPGeomTool, which shows the wizard. The wizard test deletes that file and plays a user's
' steps with timers, so the file it checks is one the wizard wrote. Expected numbers follow from
' the box's 4 x 3 x 2.5 m size and its 1 m square window.
Imports ClosedXML.Excel

Public Class SAPGeomJobTests

    <Fact>
    Public Sub RunHidden_WritesDwellingWorkbook()
        Dim dir = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), "sapgeom-" & Guid.NewGuid().ToString("N"))).FullName
        Dim path = MakeBox(dir)
        Dim doc As New TBD.TBDDocument()
        doc.open(path)
        Dim app As New SAPGeom.SAPGeomApp()
        app.SetPointer(doc)
        Assert.True(app.RunHidden(path))

        Using book As New XLWorkbook(IO.Path.Combine(dir, "box.xlsx"))
            Dim sheet = book.Worksheets.First()
            ' Named from DWELLING in the setup file, not from the zone group; the wizard test gets
            ' "Flat A" instead.
            Assert.Equal("Flat 1", sheet.Name)
            ' storey: floor area 12, volume 30
            Assert.Equal("Ground", sheet.Cell("B7").GetString())
            Assert.Equal(12.0, sheet.Cell("C7").GetDouble())
            ' 12 and 30 are the zone's floorArea and volume as set in MakeBox.
            Assert.Equal(30.0, sheet.Cell("E7").GetDouble())
            ' the four walls: 35 m2 gross with the 1 m2 window as opening
            Assert.Equal(35.0, sheet.Cell("D20").GetDouble())
            Assert.Equal(1.0, sheet.Cell("E20").GetDouble())
            ' bridges: the window's lintel, sill and jambs, then the wall/floor junctions
            Dim lengths = Enumerable.Range(31, 20).Select(Function(r) sheet.Cell(r, 6).GetString()).ToList()
            Assert.Equal({"1", "1", "1", "1", "3", "3", "4", "4"}, lengths.Take(8))
        End Using
    End Sub

    Private Shared Function NewDir() As String
        Return IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), "sapgeom-" & Guid.NewGuid().ToString("N"))).FullName
    End Function

    Private Shared Function RunHiddenOn(path As String) As Boolean
        Dim doc As New TBD.TBDDocument()
        doc.open(path)
        Dim app As New SAPGeom.SAPGeomApp()
        app.SetPointer(doc)
        Return app.RunHidden(path)
    End Function

    <Fact>
    Public Sub Wizard_BuildsSetupFileAndWritesWorkbook()
        Dim dir = NewDir()
        Dim path = MakeBox(dir)
        ' Without the setup file the tool has to build one from the wizard's choices.
        IO.File.Delete(IO.Path.Combine(dir, "box_sapgeomtool.txt"))
        Dim doc As New TBD.TBDDocument()
        doc.open(path)
        Dim zoneGuid = doc.Building.GetZone(0).GUID
        Dim app As New SAPGeom.SAPGeomApp()
        app.SetPointer(doc)

        ' One timer takes the user's steps through the pages; another answers the save dialog and
        ' the message boxes (their titles are kept).
        Dim titles As New List(Of String), failure As Exception = Nothing
        ' answer fires every 200 ms for the whole run; drive fires once after 500 ms, by when the
        ' main form is expected to be up.
        Dim answer As New Windows.Forms.Timer With {.Interval = 200}, drive As New Windows.Forms.Timer With {.Interval = 500}
        AddHandler answer.Tick,
            Sub()
                ' ToList copies the forms first because clicking a dialog's accept button closes
                ' it and changes OpenForms.
                For Each f In Windows.Forms.Application.OpenForms.Cast(Of Windows.Forms.Form)().Where(Function(x) TypeOf x IsNot SAPGeom.frmMain).ToList()
                    titles.Add(f.Text)
                    f.AcceptButton.PerformClick()
                Next
            End Sub
        AddHandler drive.Tick,
            Sub()
                ' Stopped first so the steps run only once; the tick runs on the message loop that
                ' keeps going while RunSAPGeomTool has its form open.
                drive.Stop()
                Dim form = Windows.Forms.Application.OpenForms.OfType(Of SAPGeom.frmMain)().First()
                Try
                    ' page 1: drag zone group "Flat A" into the dwellings tree: a new dwelling
                    Dim dwellings = form.PanelCreateDwellings
                    Dim group = dwellings.tvaUZones.AllNodes.First().Tag
                    ' The drop handler gets the zone group inside a Collection of its own runtime
                    ' type, built by reflection since the test does not name that type.
                    Dim dragged As IList = Activator.CreateInstance(GetType(ObjectModel.Collection(Of )).MakeGenericType(group.GetType()))
                    dragged.Add(group)
                    Dim drop As New Windows.Forms.DragEventArgs(New Windows.Forms.DataObject(dragged), 0, 0, 0, Windows.Forms.DragDropEffects.All, Windows.Forms.DragDropEffects.Copy)
                    ' Calling the private DragDrop handler directly stands in for a mouse drag.
                    GetType(SAPGeom.pnlCreateDwellings).GetMethod("tvaDwellings_DragDrop", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(dwellings, {dwellings.tvaDwellings, drop})
                    ' page 2: the element types as guessed from the TBD types
                    form.wizform.PerformNext()
                    form.wizform.PerformNext()
                    ' page 3: the dwelling's zone marked living
                    form.PanelLiving.tvaOtherAreas.SelectedNode = form.PanelLiving.tvaOtherAreas.AllNodes.First()
                    ' ToolStripButton5 moves the selected zone into the living area; the setup
                    ' file is later expected to list its GUID there.
                    form.PanelLiving.ToolStripButton5.PerformClick()
                    ' page 4: storeys guessed from the zone levels; page 5: output
                    form.wizform.PerformNext()
                    form.wizform.PerformNext()
                    ' Button1 starts the export; the answer timer accepts the save dialog, which
                    ' opens in dir, and then the completion message.
                    form.PanelGenerate.Button1.PerformClick()
                Catch ex As Exception
                    ' An exception thrown inside a tick would not reach the test, so it is kept
                    ' and asserted Nothing after the run.
                    failure = ex
                End Try
                ' Closing the main form lets RunSAPGeomTool return.
                If form.Visible Then form.Close()
            End Sub
        Dim cwd = Environment.CurrentDirectory
        Environment.CurrentDirectory = dir   ' the save dialog opens in the current directory
        answer.Start() : drive.Start()
        app.RunSAPGeomTool(path)
        answer.Stop()
        Environment.CurrentDirectory = cwd

        Assert.Null(failure)
        Assert.Equal(2, titles.Count)   ' the save dialog, then "Export complete."
        Dim setup = IO.File.ReadAllLines(IO.Path.Combine(dir, "box_sapgeomtool.txt"))
        Assert.Contains("DWELLING = Flat A", setup)
        Assert.Contains("BETYPE = Window", setup)
        ' The first two lines after the storey block's start: the guessed storey name and the
        ' box's only zone.
        Assert.Equal({"STOREY = Ground Floor", "ZONEGUID = " & zoneGuid}, setup.SkipWhile(Function(l) l <> "START_STOREY_DATA").Skip(1).Take(2))
        ' ElementAt(1) is the line right after START_LIVING_AREA_DATA.
        Assert.Equal("ZONEGUID = " & zoneGuid, setup.SkipWhile(Function(l) l <> "START_LIVING_AREA_DATA").ElementAt(1))
        Using book As New XLWorkbook(IO.Path.Combine(dir, "box.xlsx"))
            Dim sheet = book.Worksheets.First()
            ' Here the sheet takes the dwelling name from the dragged zone group.
            Assert.Equal("Flat A", sheet.Name)
            Assert.Equal("Ground Floor", sheet.Cell("B7").GetString())
            Assert.Equal(35.0, sheet.Cell("D20").GetDouble())
        End Using
    End Sub

    <Fact>
    Public Sub RunHidden_StoreyWhoseZoneIsGoneFromTheModel_StillWritesTheWorkbook()
        Dim dir = NewDir()
        Dim path = MakeBox(dir)
        Dim setup = IO.Path.Combine(dir, "box_sapgeomtool.txt")
        ' the loft's only zone has since been deleted from the model, so the loft is left with none
        IO.File.WriteAllText(setup, IO.File.ReadAllText(setup).Replace("END_STOREY_DATA", "STOREY = Loft" & Environment.NewLine & "ZONEGUID = {00000000-0000-0000-0000-000000000099}" & Environment.NewLine & "END_STOREY_DATA"), Text.Encoding.Default)

        Assert.True(RunHiddenOn(path))
        Assert.True(IO.File.Exists(IO.Path.Combine(dir, "box.xlsx")))
    End Sub

    <Fact>
    Public Sub PlanAssessorOption_WritesDwellingXml()
        Dim dir = NewDir()
        Assert.True(RunHiddenOn(MakeBox(dir, "PLAN_ASSESSOR_XML = TRUE")))

        ' With only this option the file goes straight into dir, named after the dwelling.
        Dim nes = XDocument.Load(IO.Path.Combine(dir, "Flat 1.xml")).Root
        Assert.Equal("NES", nes.Name.LocalName)
        ' Net wall area 34 is the gross 35 less the 1 m2 window.
        Assert.Equal({"34", "35"}, {nes.Element("Walls").Element("Wall").Element("Area").Value, nes.Element("Walls").Element("Wall").Element("GrossArea").Value})
        Assert.Equal("12", nes.Element("Roofs").Element("Roof").Element("Area").Value)
        ' All 12 m2 of floor counts as living area, since the box's one zone is the living zone.
        Assert.Equal({"12", "12"}, {nes.Element("Floors").Element("Floor").Element("Area").Value, nes.Element("Floors").Element("Floor").Element("LivingArea").Value})
        Assert.Single(nes.Element("Openings").Elements("Opening"))
        ' lintel, sill, two jambs, four ground-floor, four roof and four corner junctions
        Assert.Equal(16, nes.Element("Other").Elements("ThermalBridge").Count())
    End Sub

    <Fact>
    Public Sub JPADesignerOption_WritesDwellingXml()
        Dim dir = NewDir()
        ' with the Plan Assessor output too, each set of files goes into its own folder
        Assert.True(RunHiddenOn(MakeBox(dir, "JPA_DESIGNER_XML = TRUE", "PLAN_ASSESSOR_XML = TRUE")))
        ' The files for the other option go into the NHER folder; the JPA file is read from its
        ' own folder below.
        Assert.True(IO.File.Exists(IO.Path.Combine(dir, "NHER", "Flat 1.xml")))

        Dim part = XDocument.Load(IO.Path.Combine(dir, "JPA", "Flat 1.xml")).Descendants("SAP-Building-Part").Single()
        Assert.Equal("Flat 1", part.Element("Identifier").Value)
        Assert.Single(part.Descendants("SAP-Opening"))
        Dim floor = part.Descendants("SAP-Floor-Dimension").Single()
        ' Storey height 2.5 is volume 30 divided by floor area 12, the box's height.
        Assert.Equal({"12", "2.5"}, {floor.Element("Total-Floor-Area").Value, floor.Element("Storey-Height").Value})
        Assert.Equal("35", part.Descendants("Total-Wall-Area").Single().Value)
        ' the window's lintel (E2) is left out; sill, jambs and the twelve other junctions stay
        Dim types = part.Descendants("Thermal-Bridge-Type").Select(Function(t) t.Value).ToList()
        ' The 16 bridges of the other XML file, less the lintel, give 15.
        Assert.Equal(15, types.Count)
        Assert.DoesNotContain("E2", types)
    End Sub

    <Fact>
    Public Sub JPABuildingParts_KeepEveryPartOnReadAndRewrite()
        Dim xml = "<SAP-Building-Parts><SAP-Building-Part><Identifier>Main</Identifier></SAP-Building-Part><SAP-Building-Part><Identifier>Extension</Identifier></SAP-Building-Part></SAP-Building-Parts>"
        ' The XmlRootAttribute names the root element, so the serializer reads and writes
        ' SAP-Building-Parts directly.
        Dim ser As New Xml.Serialization.XmlSerializer(GetType(SAPGeom.JPASAPBuildingParts), New Xml.Serialization.XmlRootAttribute("SAP-Building-Parts"))
        Dim rewritten As New IO.StringWriter()
        ser.Serialize(rewritten, ser.Deserialize(New IO.StringReader(xml)))
        ' Both parts come back in their original order after deserializing and serializing again.
        Assert.Equal({"Main", "Extension"}, XDocument.Parse(rewritten.ToString()).Descendants("Identifier").Select(Function(i) i.Value))
    End Sub

End Class

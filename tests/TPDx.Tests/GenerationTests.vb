Imports TPDx

''' <summary>The whole wizard on a new project: the results file added, Next through every page, Generate on the
''' last: the plant document is made through the creation object, its progress coming back as window messages.</summary>
Public Class GenerationTests

    ''' <summary>Runs the wizard from its start to the export page, calls onPage(host, page) on each page, then Generate, and waits
    ''' until the wizard closes itself (or closes it on page closeAt). Returns the pages passed and the message boxes shown.</summary>
    Public Shared Function RunToGenerate(host As frmHost, tsdPath As String, Optional onPage As Action(Of frmHost, Integer) = Nothing, Optional closeAt As Integer = -1) As (Pages As List(Of Integer), Messages As List(Of String))
        Dim messages As New List(Of String)
        Dim pages As New List(Of Integer)
        Dim stage = 0
        Drive(AddressOf host.Launch,
              Function(msgs)
                  If Not host.Visible Then Return stage = 5
                  Select Case stage
                      Case 0
                          Wizard(host).PerformNext()
                          host.radNew.Checked = True
                          NextLater(host)
                          stage = 1
                      Case 1
                          If IsShowing(host.dlgOpen) Then AnswerFileDialog(host.dlgOpen, tsdPath) : stage = 2
                      Case 2
                          If host.lvwTSD.Items.Count = 1 AndAlso host.btnAddTSD.Enabled Then
                              Wizard(host).PerformNext()
                              stage = 3
                          End If
                      Case 3
                          pages.Add(Wizard(host).PageIndex)
                          If onPage IsNot Nothing Then onPage(host, Wizard(host).PageIndex)
                          If Wizard(host).PageIndex = closeAt Then
                              host.Close()
                              stage = 5
                          ElseIf Wizard(host).PageIndex = 12 Then
                              host.PnlStage31.btnGenerate.PerformClick()
                              stage = 5
                          Else
                              Wizard(host).PerformNext()
                              If pages.Count > 20 Then host.Close() : Return True
                          End If
                  End Select
                  Return False
              End Function, messages)
        Return (pages, messages)
    End Function

    <Fact>
    Public Sub Generate_NewProject_WritesThePlantDocument()
        Dim dir = NewFolder()
        Dim tsdPath = MakeResults(dir)
        Dim doc As New TPD.TPDDoc()
        doc.Create(Path.Combine(dir, "plant.tpd"))
        Dim host As New frmHost()
        host.SetPointer(doc, Path.Combine(dir, "plant.tpd"))

        Dim run = RunToGenerate(host, tsdPath)

        Assert.Equal("", String.Join(" | ", run.Messages))
        Assert.Equal({4, 6, 7, 8, 9, 10, 11, 12}, run.Pages)
        Assert.False(host.Visible)
        Dim back As New TPD.TPDDoc()
        Assert.True(back.Open(Path.Combine(dir, "results.tpd")))
        Dim data = back.EnergyCentre.GetTSDData(1)
        Assert.Equal(tsdPath, data.TSDPath)
        Assert.Equal({"Office", "Store"}, {1, 2}.Select(Function(i) data.GetZoneLoad(i).Name))
        Assert.Equal(300.0, data.GetZoneLoad(1).Volume)
        Assert.Equal({"Winter", "Summer"}, Enumerable.Range(1, back.EnergyCentre.GetDesignConditionCount()).Select(Function(i) back.EnergyCentre.GetDesignCondition(i).Name))
        Dim room = back.EnergyCentre.GetPlantRoom(1)
        Assert.Equal(2, room.GetComponentCount())
    End Sub

    ''' <summary>Zones page: the office dropped on the systems tree's empty space (a new system); systems page: that
    ''' system made "mechanical ventilation" from the tree's menu. The document gets the system serving the office.</summary>
    <Fact>
    Public Sub Generate_ZoneDroppedIntoASystemOfAType_ExportsTheSystem()
        Dim dir = NewFolder()
        Dim tsdPath = MakeResults(dir)
        Dim doc As New TPD.TPDDoc()
        doc.Create(Path.Combine(dir, "plant.tpd"))
        Dim host As New frmHost()
        host.SetPointer(doc, Path.Combine(dir, "plant.tpd"))

        Dim run = RunToGenerate(host, tsdPath,
            Sub(h, page)
                If page = 4 Then DropOnNewSystem(h.PnlStage11, "Office")
                If page = 5 Then h.PnlStage21.ToolStripMenuItem7.PerformClick()
            End Sub)

        Assert.Equal("", String.Join(" | ", run.Messages))
        Assert.Equal({4, 5, 6, 7, 8, 9, 10, 11, 12}, run.Pages)
        Dim back As New TPD.TPDDoc()
        Assert.True(back.Open(Path.Combine(dir, "results.tpd")))
        Dim room = back.EnergyCentre.GetPlantRoom(1)
        Assert.Equal(1, room.GetSystemCount())
        Dim sys = room.GetSystem(1)
        Assert.Equal("Mechanical Ventilation - Office", sys.Name)
        ' the zone stands in the system's multiplicity group
        Dim group = Enumerable.Range(1, sys.GetComponentCount()).Select(Function(i) sys.GetComponent(i)).OfType(Of TPD.ComponentGroup)().Single()
        Dim zones = Enumerable.Range(1, group.GetComponentCount()).Select(Function(i) group.GetComponent(i)).OfType(Of TPD.SystemZone)().ToList()
        Assert.Equal({ZoneGuid1}, zones.Select(Function(z) z.GetZoneLoad(1).GUID))
    End Sub

    ''' <summary>Drops the zone row named zoneName on the empty space of the zones page's systems tree.</summary>
    Public Shared Sub DropOnNewSystem(page As pnlStageZones, zoneName As String)
        page.tvwZones.ExpandAll()
        Dim row = page.tvwZones.AllNodes.First(Function(n) TypeOf CallByName(n.Tag, "Tag", CallType.Get) Is Zone AndAlso CStr(CallByName(n.Tag, "Name", CallType.Get)) = zoneName)
        Dim dragged As Object = Activator.CreateInstance(GetType(Collections.ObjectModel.Collection(Of )).MakeGenericType(row.Tag.GetType()))
        dragged.Add(row.Tag)
        Dim args As New DragEventArgs(New DataObject(dragged), 0, 0, 0, DragDropEffects.All, DragDropEffects.Copy)
        GetType(Control).GetMethod("OnDragDrop", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(page.tvwSystems, New Object() {args})
    End Sub

    ''' <summary>Renewables page: a PV panel added from the toolbar, the office's wall dropped on it. The document's zone
    ''' load has the wall marked as the panel's surface (4).</summary>
    <Fact>
    Public Sub Generate_SurfaceDroppedOnAPVPanel_MarksTheSurface()
        Dim dir = NewFolder()
        Dim tsdPath = MakeResults(dir)
        Dim doc As New TPD.TPDDoc()
        doc.Create(Path.Combine(dir, "plant.tpd"))
        Dim host As New frmHost()
        host.SetPointer(doc, Path.Combine(dir, "plant.tpd"))

        Dim run = RunToGenerate(host, tsdPath,
            Sub(h, page)
                Dim p = h.PnlRenewables
                If Not p.Visible OrElse TheProject.Plantroom.Renewables.Count > 0 Then Return
                p.tsPVAdd.PerformClick()
                p.tvwComponents.ExpandAll()
                p.tvwComponents.SelectedNode = p.tvwComponents.AllNodes.First(Function(n) TypeOf CallByName(n.Tag, "Tag", CallType.Get) Is Surface)
                Dim pvRow = p.tvwCircuits.AllNodes.First(Function(n) TypeOf CallByName(n.Tag, "Tag", CallType.Get) Is PVPanel)
                ' the drag from the surfaces tree, over and onto the panel's row
                p.GetType().GetField("dragSource", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(p, p.tvwComponents)
                GetType(EDSL.Controls.Tree.TreeViewAdv).GetProperty("DropPosition").SetValue(p.tvwCircuits, New EDSL.Controls.Tree.DropPosition With {.Node = pvRow})
                Dim args As New DragEventArgs(New DataObject(p.tvwComponents.SelectedNodes), 0, 0, 0, DragDropEffects.All, DragDropEffects.None)
                CallPrivate(p, "tvwSystems_DragEnter", p.tvwCircuits, args)
                CallPrivate(p, "tvwSystems_DragDrop", p.tvwCircuits, args)
            End Sub)

        Assert.True(run.Messages.Count = 0, String.Join(" | ", run.Messages))
        Dim back As New TPD.TPDDoc()
        Assert.True(back.Open(Path.Combine(dir, "results.tpd")))
        Dim office = back.EnergyCentre.GetTSDData(1).GetZoneLoad(1)
        Assert.Equal(4, office.GetSurface(1).Marked)
    End Sub

    ''' <summary>Heating circuits page: "single boiler" from its toolbar, then "Heat Pump, Cooling Tower(s)" with its
    ''' tower's design water flow typed in the circuit's grid. The plant room gets the circuits: a heating group fed
    ''' by a boiler with its pump, and the circuit's own tower with its name and the typed flow.
    <Fact>
    Public Sub Generate_SingleBoilerCircuit_ExportsHeatingGroupAndBoiler()
        Dim dir = NewFolder()
        Dim tsdPath = MakeResults(dir)
        Dim doc As New TPD.TPDDoc()
        doc.Create(Path.Combine(dir, "plant.tpd"))
        Dim host As New frmHost()
        host.SetPointer(doc, Path.Combine(dir, "plant.tpd"))

        Dim run = RunToGenerate(host, tsdPath,
            Sub(h, page)
                If page <> 6 Then Return
                h.PnlStage32.SingleBoilerToolStripMenuItem1.PerformClick()
                h.PnlStage32.HeatPumpCoolingTowersToolStripMenuItem.PerformClick()
                Dim row = GridRows(h.PnlStage32.pgCircuit).First(Function(g) g.Label = "Design Water Flow Rate")
                row.PropertyDescriptor.SetValue(row.Parent.Value, "3.5")
            End Sub)

        Assert.Equal("", String.Join(" | ", run.Messages))
        Dim back As New TPD.TPDDoc()
        Assert.True(back.Open(Path.Combine(dir, "results.tpd")))
        Dim room = back.EnergyCentre.GetPlantRoom(1)
        Dim parts = Enumerable.Range(1, room.GetComponentCount()).Select(Function(i) room.GetComponent(i)).ToList()
        Assert.Single(parts.OfType(Of TPD.HeatingGroup)())
        Assert.Single(parts.OfType(Of TPD.MultiBoiler)())
        Assert.Equal(2, parts.OfType(Of TPD.Pump)().Count())
        Dim tower = parts.OfType(Of TPD.CoolingTower)().Single()
        Assert.Equal("Cooling Tower", tower.Name)
        Assert.Equal(3.5, tower.DesignWaterFlowRate)
    End Sub

    ''' <summary>Heating circuits page: a single boiler circuit picked in the tree, then a category heading clicked in
    ''' its property grid (a grid item with no value): the page goes on to Generate with no exception.</summary>
    <Fact>
    Public Sub HeatingCircuitGrid_CategoryHeadingClicked_NoException()
        Dim dir = NewFolder()
        Dim tsdPath = MakeResults(dir)
        Dim doc As New TPD.TPDDoc()
        doc.Create(Path.Combine(dir, "plant.tpd"))
        Dim host As New frmHost()
        host.SetPointer(doc, Path.Combine(dir, "plant.tpd"))
        Dim selected As Boolean
        Dim thrown As Exception = Nothing

        Dim run = RunToGenerate(host, tsdPath,
            Sub(h, page)
                If page <> 6 Then Return
                Dim p = h.PnlStage32
                p.SingleBoilerToolStripMenuItem1.PerformClick()
                p.tvwCircuits.SelectedNode = p.tvwCircuits.AllNodes.First()
                Dim root = p.pgCircuit.SelectedGridItem
                While root.Parent IsNot Nothing : root = root.Parent : End While
                Dim category = root.GridItems.Cast(Of GridItem)().First(Function(g) g.GridItemType = GridItemType.Category)
                Try
                    p.pgCircuit.SelectedGridItem = category
                    selected = p.pgCircuit.SelectedGridItem Is category
                Catch ex As Exception
                    thrown = ex
                End Try
            End Sub)

        Assert.Null(thrown)
        Assert.True(selected)
        Assert.Equal("", String.Join(" | ", run.Messages))
        Assert.True(File.Exists(Path.Combine(dir, "results.tpd")))
    End Sub

    ''' <summary>In IP units, the office's system set as baseline "VAV with Reheat", whose cooling circuit has a cooling
    ''' tower; cooling circuits page: the tower's "Design Water Flow Rate" typed as 10 (cfm) in the circuit's grid.
    ''' The project's tower keeps 4.72 l/s.</summary>
    <Fact>
    Public Sub CoolingCircuitGrid_TowerWaterFlowTypedInIPUnits_IsStoredInLitresPerSecond()
        Dim dir = NewFolder()
        Dim tsdPath = MakeResults(dir)
        Dim doc As New TPD.TPDDoc()
        doc.Create(Path.Combine(dir, "plant.tpd"))
        Dim host As New frmHost()
        host.SetPointer(doc, Path.Combine(dir, "plant.tpd"))
        Dim tower As compCoolingTower = Nothing
        Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\CYDAFEN\TasManager\Units").SetValue("System", 1)
        Try
            RunToGenerate(host, tsdPath,
                Sub(h, page)
                    If page = 4 Then DropOnNewSystem(h.PnlStage11, "Office")
                    If page = 5 Then h.PnlStage21.VAVWithReheatToolStripMenuItem.PerformClick()
                    If page <> 7 Then Return
                    Dim p = h.PnlStage41
                    p.tvwCircuits.SelectedNode = p.tvwCircuits.AllNodes.First()
                    Dim row = GridRows(p.pgCircuit).First(Function(g) g.Label = "Design Water Flow Rate")
                    tower = CType(row.Parent.Value, compCoolingTower)
                    row.PropertyDescriptor.SetValue(tower, "10")
                End Sub, closeAt:=7)
        Finally
            Microsoft.Win32.Registry.CurrentUser.DeleteSubKey("Software\CYDAFEN\TasManager\Units")
        End Try
        Assert.Equal(4.72, tower.DesignWaterFlowRate, 2)
    End Sub

    ''' <summary>Systems page: the office's system set as baseline "7: VAV with Reheat". Generate completes and the
    ''' document's system holds its fans, coils and optimiser, and the group of the office's damper and zone.</summary>
    <Fact>
    Public Sub Generate_BaselineVAVWithReheat_ExportsTheSystem()
        Dim dir = NewFolder()
        Dim tsdPath = MakeResults(dir)
        Dim doc As New TPD.TPDDoc()
        doc.Create(Path.Combine(dir, "plant.tpd"))
        Dim host As New frmHost()
        host.SetPointer(doc, Path.Combine(dir, "plant.tpd"))

        Dim run = RunToGenerate(host, tsdPath,
            Sub(h, page)
                If page = 4 Then DropOnNewSystem(h.PnlStage11, "Office")
                If page = 5 Then h.PnlStage21.VAVWithReheatToolStripMenuItem.PerformClick()
            End Sub)

        Assert.Equal("", String.Join(" | ", run.Messages))
        Dim back As New TPD.TPDDoc()
        Assert.True(back.Open(Path.Combine(dir, "results.tpd")))
        Dim sys = back.EnergyCentre.GetPlantRoom(1).GetSystem(1)
        Dim parts = Enumerable.Range(1, sys.GetComponentCount()).Select(Function(i) sys.GetComponent(i)).ToList()
        Assert.Equal(2, parts.OfType(Of TPD.Fan)().Count())
        Assert.Single(parts.OfType(Of TPD.CoolingCoil)())
        Assert.Single(parts.OfType(Of TPD.Optimiser)())
        Dim group = parts.OfType(Of TPD.ComponentGroup)().Single()
        Dim members = Enumerable.Range(1, group.GetComponentCount()).Select(Function(i) group.GetComponent(i)).ToList()
        Assert.Single(members.OfType(Of TPD.Damper)())
        Assert.Equal({ZoneGuid1}, members.OfType(Of TPD.SystemZone)().Select(Function(z) z.GetZoneLoad(1).GUID))
    End Sub

    ''' <summary>A "chilled beam with grouped mechanical ventilation" system, or a fan-assisted terminal VAV whose optimiser is a
    ''' plain mixing box (its controller holds it open), serving the office, exported into a plant document whose
    ''' calendar has two day types: every controller of the document's system, the heating coil's and the mixing
    ''' box's too, runs on both (the saved document lists them as each controller's links).</summary>
    <Theory>
    <InlineData(GetType(sysChilledBeamGrp))>
    <InlineData(GetType(sysFATVAV))>
    Public Sub Export_GroupedSystem_EveryControllerRunsOnTheDayTypes(kind As Type)
        Dim dir = NewFolder()
        NewProject(Path.Combine(dir, "p.tpdx"))
        Try
            Dim office As New Zone("Office", 300, 100) With {.GUID = ZoneGuid1}
            TheProject.Zones.Add(office)
            Dim sys = CType(Activator.CreateInstance(kind), HVACSystem)
            If TypeOf sys Is sysFATVAV Then CType(sys, sysFATVAV).Optimiser.Behaviour = tpdxEnums.MixingBoxType.MixingBox
            TheProject.Systems.Add(sys)
            sys.AddZone(office)
            office.System = sys
            Dim doc As New TPD.TPDDoc()
            doc.Create(Path.Combine(dir, "plant.tpd"))
            doc.EnergyCentre.AddTSDData(MakeResults(dir), 0)
            doc.EnergyCentre.GetCalendar().AddDayType("Weekday")
            doc.EnergyCentre.GetCalendar().AddDayType("Weekend")

            sys.Export(doc, doc.EnergyCentre.AddPlantRoom())
            doc.Save()
        Finally
            CloseProject()
        End Try

        Dim saved = XDocument.Load(Path.Combine(dir, "plant.tpd"))
        Dim controllers = saved.Descendants("System").Single().Elements("Controller").ToList()
        Assert.NotEmpty(controllers)
        Assert.All(controllers, Sub(c) Assert.Equal(2, c.Elements("Link").Count()))
    End Sub

    ''' <summary>The rows of a property grid (three levels from its root).</summary>
    Private Shared Function GridRows(grid As PropertyGrid) As IEnumerable(Of GridItem)
        Dim root = grid.SelectedGridItem
        While root.Parent IsNot Nothing : root = root.Parent : End While
        Dim rows As IEnumerable(Of GridItem) = {root}
        For depth = 1 To 3
            rows = rows.SelectMany(Function(g) {g}.Concat(g.GridItems.Cast(Of GridItem)())).ToList()
        Next
        Return rows
    End Function
End Class

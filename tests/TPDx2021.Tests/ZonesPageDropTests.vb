Partial Public Class JobTests

    ''' <summary>On the zones page the office is put on a system and selected in the systems tree; the hall, dragged
    ''' in the zones tree and dropped there, leaves the office on its system.</summary>
    <Fact>
    Public Sub ZonesPage_ZoneDroppedOnTheZonesTreeLeavesTheSelectedSystemZoneOnItsSystem()
        Dim dir = NewDir()
        Dim tsdPath = MakeTsd(dir)
        ' the hall in a group of its own, so the zones tree lists it
        Dim tbd As New TBD.TBDDocument()
        tbd.open(Path.Combine(dir, "b.tbd"))
        Dim floor = tbd.Building.AddZoneGroup()
        floor.name = "Floor 2"
        floor.InsertZone(tbd.Building.GetZone(1))
        tbd.save()
        tbd.close()
        Dim doc = MakeTpd(dir)
        Dim office As Zone = Nothing
        Dim steps = NewProjectSteps(tsdPath)
        steps.Add(Function(h)
                      Wizard(h).PerformNext()
                      Return Wizard(h).PageIndex = 4
                  End Function)
        steps.Add(Function(h)
                      Dim zones = Field(Of pnlStageZones)(h, "_PnlStage11")
                      Dim zoneTree = Field(Of EDSL.Controls.Tree.TreeViewAdv)(zones, "_tvwZones")
                      Dim systemTree = Field(Of EDSL.Controls.Tree.TreeViewAdv)(zones, "_tvwSystems")
                      zoneTree.ExpandAll()
                      Dim row = zoneTree.AllNodes.First(Function(n) CStr(CallByName(n.Tag, "Name", CallType.Get)) = "Office")
                      office = CType(CallByName(row.Tag, "Tag", CallType.Get), Zone)
                      zoneTree.SelectedNode = row
                      DropZoneRow(systemTree, zoneTree)
                      systemTree.ExpandAll()
                      zoneTree.ExpandAll()
                      systemTree.SelectedNode = systemTree.AllNodes.First(Function(n) CallByName(n.Tag, "Tag", CallType.Get) Is office)
                      zoneTree.SelectedNode = zoneTree.AllNodes.First(Function(n) CStr(CallByName(n.Tag, "Name", CallType.Get)) = "Hall")
                      DropZoneRow(zoneTree, zoneTree)
                      Return True
                  End Function)
        RunWizard(doc, doc.FilePath, steps.ToArray())
        Assert.NotNull(office.System)
    End Sub

    ''' <summary>Drops the selected zone row (a Collection of ZoneNode, as the zones page drags it) on the tree.</summary>
    Private Shared Sub DropZoneRow(target As EDSL.Controls.Tree.TreeViewAdv, source As EDSL.Controls.Tree.TreeViewAdv)
        Dim node = source.SelectedNode.Tag
        Dim dragged As Object = Activator.CreateInstance(GetType(Collections.ObjectModel.Collection(Of )).MakeGenericType(node.GetType()))
        dragged.Add(node)
        Dim args As New DragEventArgs(New DataObject(dragged), 0, 0, 0, DragDropEffects.All, DragDropEffects.Copy)
        GetType(Control).GetMethod("OnDragDrop", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(target, {args})
    End Sub

End Class

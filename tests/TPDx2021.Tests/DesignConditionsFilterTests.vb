''' <summary>The design conditions page's component filter.</summary>
Public Class DesignConditionsFilterTests

    ''' <summary>A constant-volume reheat system serving one zone, its heating coil supplied from an electrical
    ''' group: the heating-only filter lists the coil under that group.</summary>
    <Fact>
    Public Sub HeatingFilter_ListsAHeatingCoilOnAnElectricalGroup()
        Dim project As New Model()
        Dim zone As New Zone(project, "Office", 300, 100)
        project.Zones.Add(zone)
        Dim sys As New sysCAVReheat(project)
        sys.AddZone(zone)
        project.Systems.Add(sys)
        Dim grp As New ElecGroup(project.Plantroom)
        project.Plantroom.ElectricGroups.Add(grp)
        sys.Components.OfType(Of compHeatCoil)().First(Function(c) TypeOf c IsNot compPreHeat).ElecGroup = grp
        Using page As New pnlStageDesignConds()
            page.Initialise(project)
            Field(Of ToolStripComboBox)(page, "_combFilter").SelectedIndex = 1
            Dim tree = Field(Of EDSL.Controls.Tree.TreeViewAdv)(page, "_tvwComponents")
            Dim grpRow = tree.Root.Children.Single(Function(n) CallByName(n.Tag, "Tag", CallType.Get) Is grp)
            Assert.Single(grpRow.Children)
        End Using
    End Sub
End Class

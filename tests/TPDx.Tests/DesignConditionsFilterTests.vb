''' <summary>The design conditions page's component filter.</summary>
Public Class DesignConditionsFilterTests

    ''' <summary>A constant-volume reheat system serving one zone, its heating coil supplied from an electrical
    ''' group: the heating-only filter lists the coil under that group.</summary>
    <Fact>
    Public Sub HeatingFilter_ListsAHeatingCoilOnAnElectricalGroup()
        NewProject(Path.Combine(NewFolder(), "p.tpdx"))
        Dim office As New Zone("Office", 300, 100)
        TheProject.Zones.Add(office)
        Dim sys As New sysCAVReheat()
        TheProject.Systems.Add(sys)
        sys.AddZone(office)
        Dim grp As New ElecGroup() With {.Name = "Heaters"}
        TheProject.Plantroom.ElectricGroups.Add(grp)
        sys.Components.OfType(Of compHeatCoil)().First(Function(c) TypeOf c IsNot compPreHeat).ElecGroup = grp
        Using page As New pnlStageDesignConds()
            page.Initialise()
            page.combFilter.SelectedIndex = 1
            Dim tree = page.tvwComponents
            Dim grpRow = tree.Root.Children.Single(Function(n) CallByName(n.Tag, "Tag", CallType.Get) Is grp)
            Assert.Single(grpRow.Children)
        End Using
        CloseProject()
    End Sub
End Class

''' <summary>Copying an HVAC setup (Model.Clone) with baseline systems serving two zones.</summary>
Public Class HvacSetupCopyTests

    ''' <summary>
    ''' Builds Office and Hall with GUIDs "{Office}" and "{Hall}", and one system from makeSystem
    ''' that serves both, added in that order.
    ''' </summary>
    Private Shared Function TwoZoneModel(makeSystem As Func(Of Model, HVACSystem)) As Model
        Dim m As New Model()
        For Each name In {"Office", "Hall"}
            Dim z As New Zone(m, name, 60, 20)
            z.GUID = "{" & name & "}"
            m.Zones.Add(z)
        Next
        Dim sys = makeSystem(m)
        m.Systems.Add(sys)
        sys.AddZone(m.Zones(0))
        sys.AddZone(m.Zones(1))
        Return m
    End Function

    <Fact>
    Public Sub SingleZoneVAVSystemIsCopiedWithAMemberForEachZone()
        Dim m = TwoZoneModel(Function(md) New npoSZVAV(md, True))

        ' The clone's members are checked by zone GUID, so they must point at zones carrying the
        ' same GUIDs.
        Dim copy = m.Clone(Nothing)

        Dim sys = Assert.IsType(Of npoSZVAV)(Assert.Single(copy.Systems))
        ' Both sides are sorted, so the copy may order its members differently.
        Assert.Equal({"{Office}", "{Hall}"}.OrderBy(Function(g) g), sys.Members.Select(Function(x) x.Zone.GUID).OrderBy(Function(g) g))
    End Sub

    <Fact>
    Public Sub System9IsCopiedAsSystem9WithFuelForItsZonesAndItsOwnComponents()
        Dim m = TwoZoneModel(Function(md) New npoSystem9Multi(md, True))
        Dim source = CType(m.Systems(0), npoSystem9Multi)

        Dim sys = Assert.IsType(Of npoSystem9Multi)(Assert.Single(m.Clone(Nothing).Systems))

        Assert.All(sys.Members, Sub(x) Assert.NotNull(CType(x, npoHeatingVentilationMultiMember).HeatingCoil.FuelGroup))
        ' The copy gets its own supply fan, and that fan must be listed among the copy's
        ' components, not the source's.
        Assert.NotSame(source.SupplyFan, sys.SupplyFan)
        Assert.Contains(sys.SupplyFan, sys.Components)
    End Sub
End Class

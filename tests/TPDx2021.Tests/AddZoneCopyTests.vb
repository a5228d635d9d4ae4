''' <summary>A zone added to a system that already has members starts with a copy of the first member's components.</summary>
Public Class AddZoneCopyTests

    <Fact>
    Public Sub VRFMechVent_AddedZoneGetsTheFirstMembersTerminalFan()
        Dim model As New Model()
        Dim sys As New sysVRFMechVent(model)
        model.Systems.Add(sys)
        Dim zones = {"Office", "Hall"}.Select(Function(n) New Zone(model, n, 60, 20) With {.GUID = "{" & n & "}"}).ToList()
        sys.AddZone(zones(0))
        Dim first = CType(sys.Members(0), sysVRFMechVentMember)
        first.Fan.SFP = 1.5
        first.Fan.ElecGroup = New ElecGroup(model.Plantroom)

        sys.AddZone(zones(1))

        Dim added = CType(sys.Members(1), sysVRFMechVentMember)
        Assert.NotSame(first.Fan, added.Fan)
        Assert.Equal(1.5, added.Fan.SFP)
        Assert.Same(first.Fan.ElecGroup, added.Fan.ElecGroup)
    End Sub
End Class

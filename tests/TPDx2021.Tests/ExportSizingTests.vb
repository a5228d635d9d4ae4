''' <summary>A grouped system's export (one template repeated per member): each member's own terminal fan and zone keep that member's sizing;
''' the system's controllers run on the plant calendar's day types.</summary>
Public Class ExportSizingTests

    <Fact>
    Public Sub FancoilHeatingOnly_SizedTerminalFansExportAsSizedWithEachMembersDeltaT()
        Dim model As New Model()
        Dim doc = MakeTpd(NewDir())
        Dim data = doc.EnergyCentre.AddTSDData("b.tsd", "b.tbd")
        Dim sys As New sysFancoilHeatingOnly(model)
        model.Systems.Add(sys)
        For Each name In {"Office", "Hall"}
            Dim z As New Zone(model, name, 60, 20) With {.GUID = Guid.NewGuid().ToString()}
            model.Zones.Add(z)
            data.AddZoneLoad(name, z.GUID)
            sys.AddZone(z)
        Next
        For i = 0 To 1
            Dim fan = CType(sys.Members(i), sysFancoilHeatingOnlyMember).TerminalFan
            fan.FanType = tpdxEnums.FanType.Sized
            fan.SizingDeltaT = 8 + i
        Next

        sys.Export(doc.EnergyCentre.AddPlantRoom("Plant"))

        For i = 0 To 1
            Dim m = CType(sys.Members(i), sysFancoilHeatingOnlyMember)
            Assert.Equal(TPD.tpdFlowRateType.tpdFlowRateAuto, CType(m.TerminalFan.TPDObject, TPD.Fan).DesignFlowType)
            Assert.Equal(8.0 + i, CType(m.Zone.TPDObject, TPD.SystemZone).FlowRate.SizeValue1)
        Next
    End Sub

    ''' <summary>A fan-assisted terminal VAV whose optimiser is a plain mixing box: the controller that holds the box
    ''' open runs on the day type too, as every other controller of the system.</summary>
    <Fact>
    Public Sub FATVAV_MixingBoxControllerRunsOnTheDayTypes()
        Dim model As New Model()
        Dim doc = MakeTpd(NewDir())
        Dim data = doc.EnergyCentre.AddTSDData("b.tsd", "b.tbd")
        doc.EnergyCentre.GetCalendar().AddDayType("Weekday")
        Dim sys As New sysFATVAV(model)
        model.Systems.Add(sys)
        Dim z As New Zone(model, "Office", 60, 20) With {.GUID = Guid.NewGuid().ToString()}
        model.Zones.Add(z)
        data.AddZoneLoad("Office", z.GUID)
        sys.AddZone(z)
        sys.Optimiser.Behaviour = tpdxEnums.MixingBoxType.MixingBox

        sys.Export(doc.EnergyCentre.AddPlantRoom("Plant"))

        Dim controllers = Field(Of IEnumerable(Of Object))(doc.EnergyCentre.GetPlantRoom(1).GetSystem(1), "Children").OfType(Of TPD.Controller)()
        Assert.NotEmpty(controllers)
        Assert.All(controllers, Sub(c) Assert.Single(Field(Of IEnumerable(Of Object))(c, "Links")))
    End Sub
End Class

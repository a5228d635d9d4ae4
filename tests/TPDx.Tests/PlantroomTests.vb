Imports TPDx

''' <summary>"Modify the existing systems project": the active plant document's results set, plant rooms, systems and
''' design conditions are read into a project for a new or an existing plant room.</summary>
Public Class PlantroomTests

    ''' <summary>The host's plant document on the results: zone loads Office and Store, plant room "Plant A" whose
    ''' system "AHU" serves Office, design conditions Winter and Summer.</summary>
    Private Shared Function MakeDocument(dir As String) As TPD.TPDDoc
        MakeResults(dir)
        Dim doc As New TPD.TPDDoc()
        doc.Create(Path.Combine(dir, "plant.tpd"))
        Dim data = doc.EnergyCentre.AddTSDData(Path.Combine(dir, "results.tsd"), Path.Combine(dir, "building.tbd"))
        Dim office = data.AddZoneLoad("Office", ZoneGuid1)
        office.Volume = 300 : office.FloorArea = 100
        Dim store = data.AddZoneLoad("Store", ZoneGuid2)
        store.Volume = 60 : store.FloorArea = 20
        For Each name In {"Winter", "Summer"}
            doc.EnergyCentre.AddDesignCondition().Name = name
        Next
        Dim sys = doc.EnergyCentre.AddPlantRoom("Plant A").AddSystem("AHU")
        sys.AddComponent(New TPD.SystemZone With {.Name = "Office"}).AddZoneLoad("Office", ZoneGuid1)
        Return doc
    End Function

    ''' <summary>Page 1 with "modify the existing project" and the plant room at comboIndex, Next.</summary>
    Private Shared Function RunImport(doc As TPD.TPDDoc, comboIndex As Integer) As (Page As Integer, Rooms As String())
        Dim host As New frmHost()
        host.SetPointer(doc, "plant.tpd")
        Dim result As (Page As Integer, Rooms As String()) = Nothing
        Dim stage = 0
        Drive(AddressOf host.Launch,
              Function(msgs)
                  If Not host.Visible Then Return False
                  If stage = 0 Then
                      Wizard(host).PerformNext()
                      result.Rooms = host.cmbPlantroom.Items.Cast(Of Object)().Select(Function(i) i.ToString()).ToArray()
                      host.radCurrent.Checked = True
                      host.cmbPlantroom.SelectedIndex = comboIndex
                      Wizard(host).PerformNext()
                      stage = 1
                      Return False
                  End If
                  result.Page = Wizard(host).PageIndex
                  host.Close()
                  Return True
              End Function, New List(Of String))
        Return result
    End Function

    <Fact>
    Public Sub AddPlantroom_New_LeavesOutZonesOtherPlantroomsServe()
        Dim dir = NewFolder()
        Dim doc = MakeDocument(dir)

        Dim run = RunImport(doc, 0)

        Assert.Equal({"<Create New Plantroom>", "Plant A"}, run.Rooms)
        Assert.Equal(4, run.Page)
        Assert.Null(ExistingPlantroom)
        Assert.Equal({"Store"}, TheProject.Zones.Select(Function(z) z.Name))
        Assert.Empty(TheProject.Systems)
        ' more than one condition in the document: the "existing items" condition is listed only when used
        Assert.Equal({"Winter", "Summer"}, TheProject.Plantroom.DesignConditions.Select(Function(c) c.Name))
        Assert.True(TheProject.Plantroom.DesignConditions.All(Function(c) c.AlreadyExported))
    End Sub

    <Fact>
    Public Sub AddPlantroom_Existing_TakesOverItsSystemsAndZones()
        Dim dir = NewFolder()
        Dim doc = MakeDocument(dir)

        Dim run = RunImport(doc, 1)

        Assert.Equal(4, run.Page)
        Assert.Same(doc.EnergyCentre.GetPlantRoom(1), ExistingPlantroom)
        Assert.Equal({"Office", "Store"}, TheProject.Zones.Select(Function(z) z.Name))
        Dim sys = TheProject.Systems.Single()
        Assert.Equal("AHU", sys.Name)
        Assert.Same(sys, TheProject.Zones(0).System)
        Assert.Equal({"AHU"}, TheProject.Zones(0).ZoneGroups.Select(Function(g) g.Name))
        Assert.Null(TheProject.Zones(1).System)
    End Sub

    <Fact>
    Public Sub AddPlantroom_New_TakesOnlyTheSurfacesFlaggedForOutput()
        Dim dir = NewFolder()
        Dim doc = MakeDocument(dir)
        Dim store = doc.EnergyCentre.GetTSDData(1).GetZoneLoadForGuid(ZoneGuid2)
        store.AddSurface(1, 12).OutputSpec = 1
        store.AddSurface(2, 8).OutputSpec = 2

        RunImport(doc, 0)

        Assert.Equal({1}, TheProject.Surfaces.Select(Function(s) s.Number))
    End Sub
End Class

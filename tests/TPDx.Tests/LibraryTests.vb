' Builds models in memory or through the global project, deep-copies them with Clone, and checks
' that links between copied objects point at the copies rather than the originals. One test also
' writes a project file, reopens it, and generates a plant document without a window. MakeModel
' gives one zone served by a natural-ventilation system, plus one design condition. Tests that use
' NewProject work on the shared TheProject, so they call CloseProject in Finally to leave no
' project open for the next test.
Imports TPDx

''' <summary>The model as the studio (004/015) uses it: cloned, stored as a .tpdx, and generated without a window.</summary>
Public Class LibraryTests

    ''' <summary>
    ''' The zone and system are linked both ways, through AddZone and office.System, because the
    ''' clone tests check that the copy keeps both directions.
    ''' </summary>
    Private Shared Function MakeModel(dir As String) As Model
        Dim m As New Model()
        m.TPDFilePath = Path.Combine(dir, "studio.tpd")
        Dim office As New Zone("Office", 300, 100) With {.GUID = ZoneGuid1}
        m.Zones.Add(office)
        Dim sys As New sysNatVent() With {.Name = "Natural"}
        m.Systems.Add(sys)
        sys.AddZone(office)
        office.System = sys
        m.Plantroom.DesignConditions.Add(New DesignCondition(tpdxEnums.DesignConditionType.Standard, "Peak", 1, 24))
        Return m
    End Function

    <Fact>
    Public Sub Clone_PointsTheCopiedZoneAtTheCopiedSystem_AndExportWritesAProjectFile()
        Dim dir = NewFolder()
        Dim m = MakeModel(dir)

        Dim copy = m.Clone()
        ' m is both the target and the model passed in. The resulting studio.tpdx is reopened
        ' below to check that the zone still names its system.
        m.ExportTPDxModel(Path.Combine(dir, "studio.tpdx"), m)

        Assert.NotSame(m.Zones(0), copy.Zones(0))
        Assert.Same(copy.Systems(0), copy.Zones(0).System)
        Assert.Equal({"Office"}, copy.Systems(0).Zones.Select(Function(z) z.Name))
        ' Any open project is closed first so that OpenProject makes the file just written the
        ' current TheProject.
        CloseProject()
        OpenProject(Path.Combine(dir, "studio.tpdx"))
        Try
            Assert.Equal({"Office"}, TheProject.Zones.Select(Function(z) z.Name))
            Assert.Equal("Natural", TheProject.Zones(0).System.Name)
        Finally
            CloseProject()
        End Try
    End Sub

    <Fact>
    Public Sub Clone_PointsAPanelSizedFromACondition_AtTheCopiedCondition()
        Dim m = MakeModel(NewFolder())
        m.Plantroom.Renewables.Add(New PVPanel() With {.DesignCondition = m.Plantroom.DesignConditions(0)})

        Dim copy = m.Clone()

        ' Assert.Same proves the reference was remapped. A panel still pointing at the original's
        ' condition would fail here, even with equal values.
        Assert.Same(copy.Plantroom.DesignConditions(0), DirectCast(copy.Plantroom.Renewables(0), PVPanel).DesignCondition)
    End Sub

    <Fact>
    Public Sub Clone_CopiesRefrigerantAndFuelGroups_WithTheirCircuitAndSource()
        Dim m = MakeModel(NewFolder())
        Dim refgrp As New RefGroup()
        m.Plantroom.RefrigerantGroups.Add(refgrp)
        m.Plantroom.Circuits.Add(New hcGSHeatPump() With {.RefrigerantGroup = refgrp})
        Dim gas As New FuelSource() With {.Name = "Gas"}
        m.Plantroom.FuelSources.Add(gas)
        m.Plantroom.FuelGroups.Add(New FuelGroup() With {.FuelSource = gas})

        Dim copy = m.Clone()

        Assert.Same(copy.Plantroom.RefrigerantGroups.Single(), DirectCast(copy.Plantroom.Circuits(0), hcGSHeatPump).RefrigerantGroup)
        Assert.Same(copy.Plantroom.FuelSources(0), copy.Plantroom.FuelGroups.Single().FuelSource)
    End Sub

    ''' <summary>A CHP with a fixed duty that also serves DHW and heating, cloned: the copy keeps all three.</summary>
    <Fact>
    Public Sub Clone_CHP_KeepsItsFixedDutyAndProportions()
        Dim chp As New compCHP() With {.Duty = "120", .ProportionDHW = 0.4, .ProportionHeating = 0.6}

        ' The CHP is cloned on its own, with an empty fuel-source map and Nothing for the other
        ' three arguments.
        Dim copy = CType(chp.Clone(Nothing, New Dictionary(Of FuelSource, FuelSource), Nothing, Nothing), compCHP)

        Assert.Equal({chp.Duty, "0.4", "0.6"}, {copy.Duty, CStr(copy.ProportionDHW), CStr(copy.ProportionHeating)})
    End Sub

    ''' <summary>Baseline systems that share plant circuits and groups: the copy keeps its circuits, its own
    ''' components and its type, and its coils point at the copied groups.</summary>
    <Fact>
    Public Sub Clone_CopiesBaselineSystemsWithSharedCircuits()
        NewProject(Path.Combine(NewFolder(), "p.tpdx"))
        Try
            Dim m = TheProject
            ' Five baseline system types, each with its own zone. The zone GUIDs use the "B"
            ' format (braces), the same form as ZoneGuid1.
            Dim systems As HVACSystem() = {New npoPTAC(m), New npoPSZHP(m), New npoPTHP(m), New npoPSZAC(m), New npoSystem10(m)}
            For i = 0 To systems.Length - 1
                Dim z As New Zone("Zone " & i, 300, 100) With {.GUID = Guid.NewGuid().ToString("B")}
                m.Zones.Add(z)
                m.Systems.Add(systems(i))
                systems(i).AddZone(z)
            Next

            Dim copy = m.Clone()

            ' Comparing the type sequences checks both the concrete type and the order of every
            ' copied system.
            Assert.Equal(systems.Select(Function(x) x.GetType()), copy.Systems.Select(Function(x) x.GetType()))
            Assert.NotNull(DirectCast(copy.Systems(0), npoPTAC).CoolCircuit)
            Dim hv = DirectCast(copy.Systems(4), npoSystem10)
            Assert.NotSame(DirectCast(systems(4), npoSystem10).HeatingCoil, hv.HeatingCoil)
            ' k is the position of the original heating electric group. The copied coil must point
            ' at the copy's group at that same index, so Clone keeps the list order.
            Dim k = m.Plantroom.ElectricGroups.IndexOf(DirectCast(systems(4), npoSystem10).HeatElec)
            Assert.Same(copy.Plantroom.ElectricGroups(k), hv.HeatingCoil.ElecGroup)
        Finally
            CloseProject()
        End Try
    End Sub

    <Fact>
    Public Sub Clone_BaselineChillerCircuitKeepsItsSystemType()
        NewProject(Path.Combine(NewFolder(), "p.tpdx"))
        Try
            ' The 7 passed here must survive cloning as the circuit's SystemType.
            TheProject.Plantroom.Circuits.Add(New npoCooling(New CoolGroup, 7))

            Dim copy = TheProject.Clone()

            Assert.Equal(7, DirectCast(copy.Plantroom.Circuits(0), npoCooling).SystemType)
        Finally
            CloseProject()
        End Try
    End Sub

    ''' <summary>The studio's client: the creation object makes its own document at the model's path (no window, no
    ''' results files: straight to generation), then ReleaseAll drops the document objects.</summary>
    <Fact>
    Public Sub GetCreationObject_WithoutAWindow_GeneratesTheDocument_ThenReleaseAllDropsItsObjects()
        Dim dir = NewFolder()
        ' ForceClient changes a shared client setting. It is set back to Systems on the last line.
        Model.ForceClient(LaunchClientType.UKBRStudio)
        Dim m = MakeModel(dir)
        m.Systems.Clear() ' a system needs the zone loads of a results file, which only a window hears imported
        m.ForceModel(LaunchClientType.UKBRStudio)
        ' Both module-level values are cleared so that generation treats the document as new, with
        ' no plant room carried over from an earlier test.
        ExistingFile = False
        ExistingPlantroom = Nothing

        Dim messages As New List(Of String)
        ' This thread timer closes any message box every 200 ms and records its text. The test
        ' expects none.
        Using closer As New Threading.Timer(Sub(state) CloseMessageBoxes(messages), Nothing, 200, 200)
            Dim creation = m.GetCreationObject(0)
            creation.PerformTask()
            Dim started = DateTime.Now
            ' The document can appear after PerformTask returns, so the test polls every 50 ms for
            ' up to 20 s. The extra 500 ms keeps the closer timer alive for late message boxes.
            While Not File.Exists(m.TPDFilePath) AndAlso (DateTime.Now - started).TotalSeconds < 20
                Threading.Thread.Sleep(50)
            End While
            Threading.Thread.Sleep(500)
        End Using

        Assert.Equal("", String.Join(" | ", messages))

        Dim back As New TPD.TPDDoc()
        Assert.True(back.Open(m.TPDFilePath))
        Assert.Equal("Peak", back.EnergyCentre.GetDesignCondition(1).Name)
        Assert.Equal(1, back.EnergyCentre.GetPlantRoomCount())
        ' Generation attached a document object to the condition. ReleaseAll must clear it back to
        ' Nothing.
        Assert.NotNull(m.Plantroom.DesignConditions(0).TPDObject)
        m.ReleaseAll()
        Assert.Null(m.Plantroom.DesignConditions(0).TPDObject)
        Model.ForceClient(LaunchClientType.Systems)
    End Sub
End Class

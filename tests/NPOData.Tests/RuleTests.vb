' Tests the single rules the jobs depend on. These are the glazing caps by regulation year and
' building area type, the warning when the library lacks a construction, surface types chosen from
' linked zones, and relative file paths. They also cover lighting space-type matching, splitting a
' shared IC, flattening a lighting profile and measuring a zone's floor edge. Several tests write
' or edit a TBD directly through TBD.TBDDocument before the library reads it, so the library sees
' shapes the shared fixtures do not make. Baseline opens one rotated output for checking and
' leaves closing it to the caller.
Imports NPOData

''' <summary>The rules and branches the jobs rest on.</summary>
Public Class RuleTests

    ''' <summary>
    ''' The angle picks its list by integer division, for example 270 \ 90 = 3 for Baseline270Files;
    ''' Single() then requires that list to hold exactly one file.
    ''' </summary>
    Private Shared Function Baseline(p As Project, angle As Integer) As TBD.TBDDocument
        Dim files = {p.Baseline0Files, p.Baseline90Files, p.Baseline180Files, p.Baseline270Files}(angle \ 90)
        Dim doc As New TBD.TBDDocument
        Assert.True(doc.openReadOnly(files.Single().FilePath))
        Return doc
    End Function

    ''' <summary>
    ''' Under reg2016 the cap follows the zone's building area type, and the glazing construction is
    ''' chosen by the band the capped ratio falls in, which is why this library names its glazing by
    ''' band.
    ''' </summary>
    <Fact>
    Public Sub CreateBPRM_2016_CapsByBuildingAreaTypeAndTakesTheWindowBand()
        Dim dir = NewDir()
        Dim p = JobTests.ImportedProject(dir)
        p.WzdGeometry.WzdGeometryRegYear = regYear.reg2016
        p.WzdGeometry.Building.Zones.Single().BuildingAreaType = BuildingAreaType.RetailStandAlone
        p.WzdGeometry.Building.TCDPath = MakeTcd(dir, "Table G3.4-4-Climate Zone 4", "Wall, Above-Grade.Steel Framed",
            "Roof.Insulation Entirely above Deck", "Slab-On-Grade Floors.Unheated", "Vertical Glazing.10.1% - 20.0% of wall")
        Dim messages As New List(Of String)
        Assert.True(Run(Function() p.WzdGeometry.CreateBPRM(Worker(), False), messages))
        Assert.Empty(messages)
        Dim doc = Baseline(p, 0)
        ' retail stand-alone caps glazing at 11 %: 25 of 50 becomes 5.5, in the 10.1 - 20 % band
        Dim win = doc.Building.GetZone(0).GetSurface(1)
        Assert.Equal(5.5, win.area, 3)
        Assert.Equal("CZ4.NR.Vertical Glazing.10.1% - 20.0% of wall", win.buildingElement.GetConstruction().name)
        ' This is a percentage again: 5.5 / 50 = 11.
        Assert.Equal(11, p.WzdGeometry.baselineWindowArea, 3)
        doc.close()
    End Sub

    ''' <summary>
    ''' With windowArea 10 the facade is 10 + 25 = 35 m2 and the ratio about 28.6 %, below the 40 %
    ''' cap, so no area moves from the window to the wall.
    ''' </summary>
    <Fact>
    Public Sub CreateBPRM_WindowUnderTheCap_KeepsItsArea()
        Dim dir = NewDir()
        Dim p = JobTests.ImportedProject(dir, windowArea:=10)
        p.WzdGeometry.Building.TCDPath = MakeTcd(dir, "Table 5.5-4-Climate Zone 4", "Wall, Above-Grade.Steel Framed",
            "Roof.Insulation Entirely above Deck", "Slab-On-Grade Floors.Unheated", "Vertical Glazing.Metal framing (all other)")
        Dim messages As New List(Of String)
        Assert.True(Run(Function() p.WzdGeometry.CreateBPRM(Worker(), False), messages))
        Dim doc = Baseline(p, 180)
        Assert.Equal(10, doc.Building.GetZone(0).GetSurface(1).area, 3)
        Assert.Equal(25, doc.Building.GetZone(0).GetSurface(0).area, 3)
        ' The 180 rotation turns the south wall's 180 into 360, which the assert expects as 0.
        Assert.Equal(0, doc.Building.GetZone(0).GetSurface(0).orientation)
        doc.close()
    End Sub

    ''' <summary>
    ''' Zones are capped one by one: the office is over the cap and gets cut, and that cut must not
    ''' reach the store's window.
    ''' </summary>
    <Fact>
    Public Sub CreateBPRM_AreaTypeUnderTheCapAfterOneOverIt_KeepsItsWindow()
        Dim dir = NewDir()
        Dim tbd = MakeTbd(dir)
        ' a second zone, a store, whose 5 m2 window in a 25 m2 wall is under the 40 % cap
        Dim src As New TBD.TBDDocument
        ' The second zone is added to the generated TBD and saved before LoadTBDData, so the
        ' import sees two zones.
        src.open(tbd)
        Dim b = src.Building
        Dim z = b.AddZone() : z.name = "Store" : z.number = 2 : z.floorArea = 100
        Dim r = z.AddRoom()
        Dim w = Surf(z, r, b.GetBuildingElement(0), 90, 0, 25, {0, 10, 0, 10, 10, 0, 10, 10, 5, 0, 10, 5})
        Surf(z, r, b.GetBuildingElement(1), 90, 0, 5, {2, 10, 1, 4, 10, 1, 4, 10, 3.5, 2, 10, 3.5}, w.GetRoomSurface(0))
        src.save() : src.close()
        Dim p = NewProject(Path.Combine(dir, "job.npo"))
        p.WzdGeometry.SourceTBD = New FileDetails(tbd)
        p.WzdGeometry.WzdGeometryRegYear = regYear.reg2013
        Assert.True(p.WzdGeometry.LoadTBDData(Worker()))
        p.WzdGeometry.Building.BEByName("Window-pane").ComponentType = ComponentType.VerticalGlazing_MetalFraming_AllOther
        p.WzdGeometry.Building.Zones.Single(Function(x) x.Name = "Store").BuildingAreaType = BuildingAreaType.GroceryStore
        p.WzdGeometry.Building.TCDPath = MakeTcd(dir, "Table 5.5-4-Climate Zone 4", "Wall, Above-Grade.Steel Framed",
            "Roof.Insulation Entirely above Deck", "Slab-On-Grade Floors.Unheated", "Vertical Glazing.Metal framing (all other)")
        Dim messages As New List(Of String)
        Assert.True(Run(Function() p.WzdGeometry.CreateBPRM(Worker(), False), messages))
        Dim doc = Baseline(p, 0)
        ' the office (25 of 50) is cut to 80 %; the store's window keeps its area
        Assert.Equal(20, doc.Building.GetZone(0).GetSurface(1).area, 3)
        Assert.Equal(5, doc.Building.GetZone(1).GetSurface(1).area, 3)
        doc.close()
    End Sub

    <Fact>
    Public Sub CreateBPRM_LibraryWithoutAConstruction_WarnsOnceAfterTheLastRotation()
        Dim dir = NewDir()
        Dim p = JobTests.ImportedProject(dir)
        p.WzdGeometry.Building.TCDPath = MakeTcd(dir, "Table 5.5-4-Climate Zone 4", "Wall, Above-Grade.Steel Framed",
            "Roof.Insulation Entirely above Deck", "Vertical Glazing.Metal framing (all other)")
        Dim messages As New List(Of String)
        Assert.True(Run(Function() p.WzdGeometry.CreateBPRM(Worker(), False), messages))
        ' The job raises one warning in all, after the last rotation, not one warning per
        ' baseline.
        Assert.Single(messages)
        Assert.Contains("Constructions missing from some building elements", messages(0))
        Dim doc = Baseline(p, 270)
        ' Surface 3 is the floor; its element is left with no construction, and the job still
        ' completes.
        Assert.Null(doc.Building.GetZone(0).GetSurface(3).buildingElement.GetConstruction())
        doc.close()
    End Sub

    ''' <summary>
    ''' Each row gives the zone's space type, the linked zone's space type, the zone's category and
    ''' the expected type. A conditioned zone beside a semiheated one gives SemiExterior, and a
    ''' residential ventilated zone beside a conditioned one gives ExteriorRes. The two rows with no
    ''' conditioned side give Internal.
    ''' </summary>
    <Theory>
    <InlineData(SpaceType.Conditioned, SpaceType.Semiheated, ZoneCategory.NonResidential, SurfaceType.SemiExterior)>
    <InlineData(SpaceType.Ventilated, SpaceType.Conditioned, ZoneCategory.Residential, SurfaceType.ExteriorRes)>
    <InlineData(SpaceType.Unconditioned, SpaceType.Ventilated, ZoneCategory.NonResidential, SurfaceType.Internal)>
    <InlineData(SpaceType.Semiheated, SpaceType.Semiheated, ZoneCategory.NonResidential, SurfaceType.Internal)>
    Public Sub DetermineSurfaceType_LinkToAnotherZone_FollowsThePairOfSpaceTypes(mine As SpaceType, other As SpaceType, cat As ZoneCategory, expected As SurfaceType)
        Dim b As New TBD.Building
        Dim z1 = b.AddZone(), z2 = b.AddZone()
        Dim s1 = z1.AddSurface(), s2 = z2.AddSurface()
        ' An stCircumstance surface linked to a surface in another zone is the case whose result
        ' depends on the pair of zones.
        s1.type = TBD.SurfaceType.stCircumstance : s1.linkSurface = s2
        Dim w As New WzdGeometry
        ' The library's zones are matched to the TBD zones by GUID; the other zone is given only
        ' its space type.
        w.Building.Zones.Add(New Zone With {.GUID = z1.GUID, .SpaceType = mine, .ZoneCategory = cat})
        w.Building.Zones.Add(New Zone With {.GUID = z2.GUID, .SpaceType = other})
        Assert.Equal(expected, w.DetermineSurfaceType(s1, w.Building.Zones(0)))
    End Sub

    ''' <summary>
    ''' ProjectDirectory is shared static state, which NewDir in the NPOStudio tests also sets. The
    ''' path from dir/proj/ to dir/Models/Office.tbd climbs one level to ../Models/Office.tbd, and
    ''' FileDetails turns it back into the full path.
    ''' </summary>
    <Fact>
    Public Sub FileDetails_FileAboveTheProjectFolder_IsKeptRelativeAndFoundAgain()
        Dim dir = NewDir()
        Dim projDir = Directory.CreateDirectory(Path.Combine(dir, "proj")).FullName
        FileDetails.ProjectDirectory = projDir & Path.DirectorySeparatorChar
        Dim other = Path.Combine(dir, "Models", "Office.tbd")
        Assert.Equal(Path.Combine("..", "Models", "Office.tbd"), FileDetails.GetRelativePath(other, FileDetails.ProjectDirectory))
        Dim f As New FileDetails(other)
        Assert.Equal(other, f.FilePath)
        Assert.Equal("Office.tbd", f.FileName)
    End Sub

    <Fact>
    Public Sub SpaceTypeWrapper_IsEqual_Atria2010MatchOnHeightAndOthersOnRcr()
        ' globalRegYear is shared by the whole process, and the wrappers below fill in only their
        ' 2010 space type to go with it.
        Project.globalRegYear = regYear.reg2010
        Dim a As New SpaceTypeWrapper With {.spaceType2010 = LightingSpaceType2010.Atrium_First40ft, .AtriumHeight = 6, .RCRExceeded = "RCR Exceeded"}
        Dim b As New SpaceTypeWrapper With {.spaceType2010 = LightingSpaceType2010.Atrium_First40ft, .AtriumHeight = 6}
        ' Both atrium types compare heights: 6 and 6 match even though only a carries an RCR flag,
        ' while 6 and 9 differ.
        Assert.True(a.isEqual(a, b))
        b.AtriumHeight = 9
        Assert.False(a.isEqual(a, b))
        a.spaceType2010 = LightingSpaceType2010.Atrium_Above40ft : b.spaceType2010 = LightingSpaceType2010.Atrium_Above40ft
        Assert.False(a.isEqual(a, b))
        Dim o1 As New SpaceTypeWrapper With {.spaceType2010 = LightingSpaceType2010.Office_Enclosed, .RCRExceeded = "RCR Exceeded"}
        Dim o2 As New SpaceTypeWrapper With {.spaceType2010 = LightingSpaceType2010.Office_Enclosed, .RCRExceeded = "RCR Exceeded (User)"}
        ' Other space types compare the RCR flag instead: "RCR Exceeded" and "RCR Exceeded (User)"
        ' match, but "Default" does not.
        Assert.True(o1.isEqual(o1, o2))
        o2.RCRExceeded = "Default"
        Assert.False(o1.isEqual(o1, o2))
    End Sub

    ''' <summary>
    ''' The store zone is given the office's IC as well, so both zones share one IC before the run.
    ''' Space by space, each zone needs the density of its own type, so the shared IC has to be
    ''' split.
    ''' </summary>
    <Fact>
    Public Sub SetBaselineLighting_SpaceBySpace_SplitsASharedICBySpaceType()
        Dim dir = NewDir()
        Dim tbd = MakeTbd(dir)
        Dim doc As New TBD.TBDDocument
        doc.open(tbd)
        Dim z2 = doc.Building.AddZone() : z2.name = "Store" : z2.floorArea = 20
        z2.AssignIC(doc.Building.GetIC(0), True)
        doc.save() : doc.close()
        Dim wl As New WzdLighting With {.RegYear = regYear.reg2013, .Method = LightingMethod.SpaceBySpaceMethod}
        Assert.True(wl.LoadSourceData(New FileDetails(tbd), Worker()))
        ' Zones follow the TBD's order: 0 is the office and 1 is the added store.
        wl.Zones(0).SpaceType.spaceType2013 = LightingSpaceType2013.Office_OpenPlan
        wl.Zones(1).SpaceType.spaceType2013 = LightingSpaceType2013.StorageRoom_AllOther

        wl.SetBaselineLighting(New FileDetails(tbd))

        doc.openReadOnly(tbd)
        Dim office = doc.Building.GetZone(0).GetIC(0), store = doc.Building.GetZone(1).GetIC(0)
        ' After the run each zone holds its own IC rather than the shared one.
        Assert.NotSame(office, store)
        Assert.Equal(LightingEnums.LightingSpaceType2013LPD(LightingSpaceType2013.Office_OpenPlan, 0, 3), office.GetInternalGain().GetProfile(9).value, 3)
        Assert.Equal(LightingEnums.LightingSpaceType2013LPD(LightingSpaceType2013.StorageRoom_AllOther, 0, 3), store.GetInternalGain().GetProfile(9).value, 3)
        ' GetIC gives Nothing past the last IC, so counting the first five slots counts the
        ' building's ICs; three are expected.
        Assert.Equal(3, Enumerable.Range(0, 5).Count(Function(i) doc.Building.GetIC(i) IsNot Nothing))
        doc.close()
    End Sub

    <Fact>
    Public Sub AdjustICLighting_FunctionProfileWithoutProRata_BecomesConstantAtTheDensity()
        Dim ic As New TBD.InternalCondition
        Dim p = ic.GetInternalGain().GetProfile(9)
        p.type = TBD.ProfileTypes.Function_method : p.function = "mlclg,0,100,500,12,3,25" : p.setbackValue = 2 : p.factor = 0.5
        Dim wl As New WzdLighting With {.bProRata = False}
        wl.AdjustICLighting(ic, 8.5)
        Assert.Equal(TBD.ProfileTypes.Constant, p.type)
        Assert.Equal(8.5, p.value, 4)
        Assert.Equal(8.5, p.setbackValue, 4)
        Assert.Equal(1, p.factor)
    End Sub

    <Fact>
    Public Sub LoadSourceData_TwistedWallOutline_MeasuresTheUntangledFloorEdge()
        Dim dir = NewDir()
        Dim file = Path.Combine(dir, "twist.tbd")
        Dim doc As New TBD.TBDDocument
        doc.create(file)
        Dim be = doc.Building.AddBuildingElement()
        Dim z = doc.Building.AddZone() : z.name = "Twisted" : z.floorArea = 40
        Dim r = z.AddRoom()
        ' wall outline in the x-z plane whose leg (6,5)-(6,-2) crosses its floor edge (0,0)-(10,0) at (6,0):
        ' the larger loop (6,0),(10,0),(10,5),(6,5) is kept, so 4 m of the edge lies on the floor
        Surf(z, r, be, 90, 180, 20, {0, 0, 0, 10, 0, 0, 10, 0, 5, 6, 0, 5, 6, 0, -2, 4, 0, -2})
        ' The floor, 10 by 4, gives the zone's 40 m2; its edge from (0,0) to (10,0) is the one the
        ' wall's outline runs along.
        Surf(z, r, be, 180, 0, 40, {0, 0, 0, 0, 4, 0, 10, 4, 0, 10, 0, 0})
        doc.save() : doc.close()
        Dim wl As New WzdLighting
        Assert.True(wl.LoadSourceData(New FileDetails(file), Worker()))
        Assert.Equal(4, wl.Zones.Single().SpaceType.Perimeter, 3)
    End Sub

End Class

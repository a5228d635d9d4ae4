' Runs each NPOData job once on a small generated building and reads the results back, either from
' the reopened project or from the written TBD files opened read-only through TBD.TBDDocument.
' ImportedProject is the common start, and RuleTests uses it too. It sets the source TBD and the
' regulation year before LoadTBDData, and it types the window element only after the import has
' created that element. The baseline tests set the construction library path before CreateBPRM,
' and the lighting test loads the same TBD into WzdLighting, which writes its IC back into that
' file. The last test runs the example program as a separate process and checks both its console
' output and its baseline file.
Imports NPOData

''' <summary>Each job of the library once through, as NPOStudio drives it, results read back.</summary>
Public Class JobTests

    ''' <summary>
    ''' The tests expect each baseline element to carry a construction named "CZ4.NR." followed by
    ''' one of these names. There is one name for each element type of the imported building, so a
    ''' library built from all four leaves no element without a construction.
    ''' </summary>
    Private Shared ReadOnly AllConstructions As String() = {"Wall, Above-Grade.Steel Framed", "Roof.Insulation Entirely above Deck",
        "Slab-On-Grade Floors.Unheated", "Vertical Glazing.Metal framing (all other)"}

    ''' <summary>A project with the proposed TBD imported and its window element typed as metal-framed glazing.</summary>
    Friend Shared Function ImportedProject(dir As String, Optional windowArea As Single = 25) As Project
        ' With the default of 25, the window and its 25 m2 wall make a 50 m2 facade, a ratio of 50
        ' %; the baseline tests trace the cap from these numbers.
        Dim tbd = MakeTbd(dir, windowArea)
        Dim p = NewProject(Path.Combine(dir, "job.npo"))
        p.WzdGeometry.SourceTBD = New FileDetails(tbd)
        p.WzdGeometry.WzdGeometryRegYear = regYear.reg2013
        Assert.True(p.WzdGeometry.LoadTBDData(Worker()))
        ' The "Window-pane" element exists only once LoadTBDData has run; its type decides which
        ' library glazing construction the baseline element gets.
        p.WzdGeometry.Building.BEByName("Window-pane").ComponentType = ComponentType.VerticalGlazing_MetalFraming_AllOther
        Return p
    End Function

    <Fact>
    Public Sub Project_NewSaveReopen_KeepsDetailsFilesAndImport()
        Dim dir = NewDir()
        Dim p = ImportedProject(dir)
        p.Name = "Tower" : p.Client = "ACME" : p.ClimateZone = ClimateZone.CZ5B
        p.ProposedFiles.Add(New FileDetails(Path.Combine(dir, "proposed.tbd")) With {.NPOType = NPOType.Proposed})
        p.SaveProject(True)
        p.CloseProject()

        ' A fresh Project must refer to itself through myProject and know its path before
        ' OpenProject, which returns the loaded project that then replaces q.
        Dim q As New Project()
        q.myProject = q
        q.SetFullProjectPath(Path.Combine(dir, "job.npo"))
        q = q.OpenProject(Path.Combine(dir, "job.npo"))
        Assert.Equal("Tower", q.Name)
        Assert.Equal("ACME", q.Client)
        Assert.Equal(ClimateZone.CZ5B, q.ClimateZone)
        Assert.Equal(Path.Combine(dir, "proposed.tbd"), q.ProposedFiles.Single().FilePath)
        Assert.Equal("proposed.tbd", q.ProposedFiles.Single().FileName)
        ' The wizard's regulation year and the element typing are kept by SaveProject along with
        ' the details and the file lists.
        Assert.Equal(regYear.reg2013, q.WzdGeometry.WzdGeometryRegYear)
        Assert.Equal(ComponentType.VerticalGlazing_MetalFraming_AllOther, q.WzdGeometry.Building.BEByName("Window-pane").ComponentType)
        q.CloseProject()
    End Sub

    <Fact>
    Public Sub LoadTBDData_ImportsElementsZonesAndGroups()
        Dim p = ImportedProject(NewDir())
        Dim b = p.WzdGeometry.Building
        Assert.Equal({"Ext wall", "Window-pane", "Roof", "Floor"}, b.BuildingElements.Select(Function(e) e.Name).ToArray())
        Assert.Equal(25, b.BEByName("Window-pane").Area)
        Dim z = b.Zones.Single()
        Assert.Equal("Office", z.Name)
        Assert.Equal(4, z.Surfaces.Count)
        ' Assert.Same shows that the zone group holds the very Zone object listed in Zones, not a
        ' copy of it.
        Assert.Same(z, b.ZoneGroupByName("Floor 1").Zones.Single())
        p.CloseProject()
    End Sub

    <Fact>
    Public Sub CreateBPRM_WritesFourRotatedBaselinesWithLibraryConstructions()
        Dim dir = NewDir()
        Dim p = ImportedProject(dir)
        ' CreateBPRM reads the library from TCDPath, so it is set beforehand; here the library
        ' holds a construction for every element type.
        p.WzdGeometry.Building.TCDPath = MakeTcd(dir, "Table 5.5-4-Climate Zone 4", AllConstructions)
        Dim messages As New List(Of String)

        ' messages gathers what the job reports while Run drives it; RuleTests shows the
        ' missing-construction warning arriving there.
        Assert.True(Run(Function() p.WzdGeometry.CreateBPRM(Worker(), False), messages))

        Assert.Empty(messages)
        ' Each rotation gets one file, named after the proposed TBD with the angle in three digits
        ' and written beside it in the project folder.
        Assert.Equal(Path.Combine(dir, "proposedBaseline_090.tbd"), p.Baseline90Files.Single().FilePath)
        For Each f In {p.Baseline0Files, p.Baseline90Files, p.Baseline180Files, p.Baseline270Files}
            Assert.True(File.Exists(f.Single().FilePath))
        Next
        Dim doc As New TBD.TBDDocument
        Assert.True(doc.openReadOnly(p.Baseline90Files.Single().FilePath))
        Dim z = doc.Building.GetZone(0)
        ' south wall turned by 90 degrees: orientation 270, (10, 0) to (0, -10)
        Dim wall = z.GetSurface(0)
        Assert.Equal(270, wall.orientation)
        Dim pt = wall.GetRoomSurface(0).GetPerimeter().GetFace().GetPoint(1)
        Assert.Equal({0.0F, -10.0F}, {pt.x, pt.y})
        ' window cut to the 40 % cap (25 of 50 becomes 20), the rest handed to its wall
        Assert.Equal(20, z.GetSurface(1).area, 3)
        Assert.Equal(30, wall.area, 3)
        ' surfaces on the baseline elements, each with the library construction; the proposed elements are gone
        Assert.Equal("Baseline Wall Surface Type: Ext NonRes", wall.buildingElement.name)
        Assert.Equal("CZ4.NR.Wall, Above-Grade.Steel Framed", wall.buildingElement.GetConstruction().name)
        Assert.Equal("CZ4.NR.Vertical Glazing.Metal framing (all other)", z.GetSurface(1).buildingElement.GetConstruction().name)
        Assert.Equal("CZ4.NR.Roof.Insulation Entirely above Deck", z.GetSurface(2).buildingElement.GetConstruction().name)
        Assert.Equal("CZ4.NR.Slab-On-Grade Floors.Unheated", z.GetSurface(3).buildingElement.GetConstruction().name)
        Assert.Null(doc.Building.GetBuildingElementByName("Ext wall"))
        Assert.Null(doc.Building.GetBuildingElementByName("Window-pane"))
        doc.close()
        ' Both values are percentages of the 50 m2 facade, despite their names: 20 / 50 = 40 and
        ' 25 / 50 = 50.
        Assert.Equal(40, p.WzdGeometry.baselineWindowArea, 3)
        Assert.Equal(50, p.WzdGeometry.proposedWindowArea, 3)
        p.CloseProject()
    End Sub

    ''' <summary>
    ''' WzdLighting is driven directly on the proposed TBD, without a geometry import, and
    ''' SetBaselineLighting writes the new IC back into the file it is given.
    ''' </summary>
    <Fact>
    Public Sub SetBaselineLighting_BuildingArea_GivesZonesAnICAtTheBuildingTypeDensity()
        Dim dir = NewDir()
        Dim tbd = MakeTbd(dir)
        Dim p = NewProject(Path.Combine(dir, "job.npo"))
        Dim wl = p.WzdLighting
        wl.RegYear = regYear.reg2013
        Assert.True(wl.LoadSourceData(New FileDetails(tbd), Worker()))
        Assert.Equal(10, wl.Zones.Single().SpaceType.Perimeter, 3) ' the wall's edge on the floor
        ' The building-area method takes a single density from the building type and the
        ' regulation year set above, the same one LightingBuildingTypeLPD gives below.
        wl.Building.BuildingType = LightingBuildingType.Office
        wl.Method = LightingMethod.BuildingAreaMethod

        wl.SetBaselineLighting(New FileDetails(tbd))

        Dim doc As New TBD.TBDDocument
        doc.openReadOnly(tbd)
        Dim ic = doc.Building.GetZone(0).GetIC(0)
        Dim pd = LightingEnums.LightingBuildingTypeLPD(LightingBuildingType.Office, regYear.reg2013)
        Assert.Equal("Office IC : " & LightingEnums.LightingBuildingTypeToString(LightingBuildingType.Office), ic.name)
        ' pro rata: the peak 15 becomes the density, the setback 5 keeps its share
        Assert.Equal(pd, ic.GetInternalGain().GetProfile(9).value, 3)
        ' The setback was 5 against a peak of 15, so it keeps a third of the new value: pd × 5 /
        ' 15.
        Assert.Equal(pd / 3, ic.GetInternalGain().GetProfile(9).setbackValue, 3)
        ' The zone ends with a single IC, so GetIC(1) finds nothing.
        Assert.Null(doc.Building.GetZone(0).GetIC(1))
        doc.close()
        p.CloseProject()
    End Sub

    ''' <summary>
    ''' The example program is run under mono with the TBD, the library, the project path and the
    ''' year as arguments, and it must exit with code 0 within the wait.
    ''' </summary>
    <Fact>
    Public Sub Example_TypesEachElementFromItsTBDType_BaselineCarriesCappedGlazing()
        Dim dir = NewDir()
        Dim tbd = MakeTbd(dir)
        Dim tcd = MakeTcd(dir, "Table 5.5-4-Climate Zone 4", AllConstructions)
        Dim start As New Diagnostics.ProcessStartInfo("mono", String.Format("""{0}"" ""{1}"" ""{2}"" ""{3}"" 2013",
            Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "NPODataExample.exe"), tbd, tcd, Path.Combine(dir, "job.npo"))) With
            {.UseShellExecute = False, .RedirectStandardOutput = True}
        Dim console As String
        Using proc = Diagnostics.Process.Start(start)
            ' Standard output is read to the end before waiting, so a full output pipe cannot
            ' stall the child while the test waits; the wait allows 120 s.
            console = proc.StandardOutput.ReadToEnd()
            Assert.True(proc.WaitForExit(120000))
            Assert.Equal(0, proc.ExitCode)
        End Using

        Assert.Contains("window-to-wall ratio: proposed 50.0 %, baseline 40.0 %", console)
        Dim doc As New TBD.TBDDocument
        Assert.True(doc.openReadOnly(Path.Combine(dir, "proposedBaseline_000.tbd")))
        ' Surface 1 is the window: 20 m2 is the 40 % cap of the 50 m2 facade, as in the library
        ' test.
        Dim win = doc.Building.GetZone(0).GetSurface(1)
        Assert.Equal(20, win.area, 3)
        Assert.Equal("CZ4.NR.Vertical Glazing.Metal framing (all other)", win.buildingElement.GetConstruction().name)
        Assert.Equal("CZ4.NR.Roof.Insulation Entirely above Deck", doc.Building.GetZone(0).GetSurface(2).buildingElement.GetConstruction().name)
        doc.close()
    End Sub

End Class

Imports J2Glazing

''' <summary>The rules the jobs rest on: sectors and walls read from the TBD, storeys guessed from zone
''' levels, the J2 energy of an element, the targets per building application, option and climate zone.</summary>
Public Class RuleTests

    ''' <summary>One zone with a window of 1 m² at each orientation given.</summary>
    Private Shared Function OneZone(dir As String, build As Action(Of TBD.Building, TBD.zone)) As String
        Dim file = Path.Combine(dir, "rules.tbd")
        Dim doc As New TBD.TBDDocument
        doc.create(file)
        Dim z = doc.Building.AddZone()
        z.name = "Zone"
        build(doc.Building, z)
        doc.save()
        doc.close()
        Return file
    End Function

    <Fact>
    Public Sub Import_SectorsAre45DegreesCentredOnTheCompassPoints()
        Dim orientations = {0.0F, 22.4F, 22.5F, 67.6F, 180.0F, 337.4F, 337.5F, -90.0F, 400.0F}
        myFilePath = OneZone(NewDir(), Sub(b, z)
                                           Dim win = Glass(b, "Window", 0.8)
                                           For Each o In orientations
                                               Surf(z, win, 0, 90, o, 1, 1.5, 1)
                                           Next
                                       End Sub)
        ImportAll()
        Dim zone = myJ2Building.AllZones.Single()
        Assert.Equal({"North", "North", "North East", "East", "South", "North West", "North", "West", "North East"},
                     zone.GlazingElements.Select(Function(e) EnumToStringOrientationSector(CType(e.Sector, OrientationSector))))
        Assert.Equal({3.0F, 2, 1, 0, 1, 0, 1, 1}, Enumerable.Range(0, 8).Select(Function(i) zone(i)))
    End Sub

    <Fact>
    Public Sub Import_CountsWallsOnly_ExposedByOrientationLinkedAsInternal()
        myFilePath = OneZone(NewDir(), Sub(b, z)
                                           Dim win = Glass(b, "Window", 0.8)
                                           Dim wall = Opaque(b, "Wall")
                                           Surf(z, wall, 0, 90, 90, 20, 2, 4)     ' exposed wall, east
                                           Surf(z, win, 0, 75, 90, 3, 2, 2)       ' sloped 15 degrees off vertical: still a wall
                                           Surf(z, win, 0, 0, 90, 5, 4, 0)        ' roof light: not a wall
                                           Surf(z, wall, 1, 90, 90, 7, -1, 2)     ' ground wall: neither facade nor internal
                                           Surf(z, wall, 3, 90, 0, 8, 2, 4)       ' wall to another zone
                                           Surf(z, win, 3, 90, 0, 2, 2, 2)        ' internal window
                                       End Sub)
        ImportAll()
        Dim zone = myJ2Building.AllZones.Single()
        Assert.Equal(23.0F, zone(OrientationSector.East))
        Assert.Equal(10.0F, zone.InternalWallArea)
        Assert.Equal(-2.0F, zone.LowestZ)
        Assert.Equal({CInt(OrientationSector.East), CInt(OrientationSector.Internal)}, zone.GlazingElements.Select(Function(e) e.Sector))
        Assert.Equal({3.0F, 2.0F}, zone.GlazingElements.Select(Function(e) e.Area))
    End Sub

    <Fact>
    Public Sub Storeys_ZoneJoinsAStoreyWithin1Point5OfItsLevel_ElseStartsTheNextOne()
        Dim tbd = Path.Combine(NewDir(), "levels.tbd")
        Dim doc As New TBD.TBDDocument
        doc.create(tbd)
        Dim wall = Opaque(doc.Building, "Wall")
        For Each zl In {("C", 2.9F), ("A", 0.0F), ("B", 1.4F), ("D", 4.3F)}
            Dim z = doc.Building.AddZone()
            z.name = zl.Item1
            Surf(z, wall, 1, 0, 0, 10, zl.Item2, 0)
        Next
        doc.save()
        doc.close()
        ' A opens Ground Floor at 0; B (1.4 away) joins it and moves its level to 0.7; C is 2.2 away and
        ' opens First Floor at 2.9; D is 1.4 above C and joins it
        Using form = Open(tbd)
            Assert.Equal({"Ground Floor: A, B", "First Floor: C, D"}, Storeys(form))
            Assert.Equal(0.7, myJ2Building.Storeys(0).Level, 5)
            Assert.Equal(3.6, myJ2Building.Storeys(1).Level, 5)
        End Using
    End Sub

    <Fact>
    Public Sub Storeys_WithZonesCannotBeRemoved()
        Dim messages As New List(Of String)
        Using form = Open(MakeTbd(NewDir()))
            form.tvaStoreys.AllNodes.First().IsSelected = True
            Click(form, "btnRemoveStorey", messages:=messages)
            Assert.Equal(2, myJ2Building.Storeys.Count)
        End Using
        Assert.Equal({"BCA Section J2 Glazing Tool: OK"}, messages)
    End Sub

    ''' <summary>The worked examples of ACEnergyValue: zone 4, North, 10 m², SHGC 0.5, U 5, P/H 0.5.</summary>
    <Theory>
    <InlineData(1.0F, 4.556)>
    <InlineData(1.8F, 5.45)>
    Public Sub Energy_FollowsTheShadingTables(shadingG As Single, expected As Decimal)
        myJ2Building = New clsJ2Building With {.ClimateZone = 4}
        Dim be As New clsJ2GlassBE With {.Sector = OrientationSector.North, .Area = 10, .GValueCurrent = 0.5, .UValueCurrent = 5,
                                         .ShadingG = shadingG, .ShadingPoverH = 0.5}
        Assert.Equal(expected, be.ACEnergyValue())
    End Sub

    <Fact>
    Public Sub CoolingShading_Zone1NorthEastAtPOverH1IsBelowItsValueAt0Point8()
        myJ2Building = New clsJ2Building With {.ClimateZone = 1}
        Dim be As New clsJ2GlassBE With {.Sector = OrientationSector.NorthEast, .ShadingG = 1.5, .ShadingPoverH = 1.0}
        Assert.Equal(0.78, CDbl(be.CoolingShadingMultipler()), 3)
    End Sub

    <Fact>
    Public Sub Energy_NegativeTotalIsZero()
        myJ2Building = New clsJ2Building With {.ClimateZone = 8}
        Dim be As New clsJ2GlassBE With {.Sector = OrientationSector.South, .Area = 10, .GValueCurrent = 0.8, .UValueCurrent = 1, .ShadingG = 2}
        Assert.Equal(0D, be.ACEnergyValue())
    End Sub

    ''' <summary>Target = facade area × the energy index of the application, option and climate zone. The ground
    ''' floor's north facade is 30 + 3 m².</summary>
    <Theory>
    <InlineData("Class 3", "A", "1", 0.067)>
    <InlineData("Class 9c", "B", "7", 0.044)>
    <InlineData("Display Glazing", "A", "8", 0.046)>
    <InlineData("Other", "B", "2", 0.173)>
    Public Sub Targets_FollowTheEnergyIndexTable(application As String, opt As String, zone As String, index As Single)
        Using form = Open(MakeTbd(NewDir()))
            Settings(form, zone, opt, application)
            Dim north = Results(form).First(Function(l) l.StartsWith("Ground Floor/North "))
            Assert.Equal(CDbl(Rnd3(30 * index) + Rnd3(3 * index)), CDbl(north.Split(" "c)(2)), 3)
        End Using
    End Sub

    <Theory>
    <InlineData("", "A", "Class 3", "Building Result: No Climate Zone Selected")>
    <InlineData("5", "None Selected", "Class 3", "Building Result: No Energy Index Option Selected")>
    <InlineData("5", "A", "None Selected", "Building Result: No Building Application Selected")>
    <InlineData("8", "B", "Class 3", "Building Result: Invalid Climate Zone and Energy Index Option Combination")>
    Public Sub Status_NamesWhatIsMissingOrInvalid(zone As String, opt As String, application As String, expected As String)
        Using form = Open(MakeTbd(NewDir()))
            Settings(form, If(zone = "", Nothing, zone), opt, application)
            Assert.Equal(expected, form.Label4.Text)
            Assert.Equal(Drawing.Color.Red, form.Label4.ForeColor)
        End Using
    End Sub

    ''' <summary>A storey fails through one sector over its own target, even with the storey's total under its
    ''' total target; with every sector within its target the building passes.</summary>
    <Fact>
    Public Sub Status_FailsOnAnySectorOverItsTarget()
        Using form = Open(MakeTbd(NewDir()))
            Settings(form, "1", "A", "Other")
            For Each be In myJ2Building.Elements
                be.GValueCurrent = 0
                be.UValueCurrent = 0
            Next
            RefreshAll()
            Assert.Equal("Building Result: Passing Check", form.Label4.Text)
            Assert.Equal(Drawing.Color.Blue, form.Label4.ForeColor)

            ' East glazing 4 m²: 4 × (0.2 × 0.91) = 0.728 against an east target of 4 × 0.13 = 0.52
            With myJ2Building.Elements(1)
                .GValueCurrent = 0.2
                .ShadingG = 2
            End With
            RefreshAll()
            Dim lines = Results(form)
            Assert.Contains("Ground Floor/East 0.52 0.728", lines)
            Dim storey = lines.First(Function(l) l.StartsWith("Ground Floor ")).Split(" "c)
            Assert.True(CDbl(storey(2)) > CDbl(storey(3)))
            Assert.Equal("Building Result: Failing Check", form.Label4.Text)
        End Using
    End Sub
End Class

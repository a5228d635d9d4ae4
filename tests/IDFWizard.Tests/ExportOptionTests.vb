''' <summary>The export options, each set on and off on the same imported model; the .idf is read back.</summary>
Public Class ExportOptionTests

    ''' <summary>Imports the test .idf to model.tbd in a new folder and returns the .tbd path.</summary>
    Private Shared Function ImportedTbd() As String
        Dim dir = NewFolder()
        Dim tbdPath = Path.Combine(dir, "model.tbd")
        Dim pm As New clsProjectManager(False, True) With {.Options = ImportOptions()}
        pm.Import(WriteIdf(dir), tbdPath, Path.Combine(dir, "model.t3d"), Nothing)
        Return tbdPath
    End Function

    Private Shared Function ExportText(tbdPath As String, options As clsOptions) As String
        Dim outIdf = Path.Combine(Path.GetDirectoryName(tbdPath), Guid.NewGuid().ToString("N") & ".idf")
        options.Automation = True
        Dim pm As New clsProjectManager(False, True) With {.Options = options}
        pm.Export(tbdPath, outIdf)
        Return File.ReadAllText(outIdf)
    End Function

    <Fact>
    Public Sub UnusedConstructionsAreWrittenOnlyWhenAsked()
        Dim tbdPath = ImportedTbd()
        Dim doc As New TBD.TBDDocument
        doc.open(tbdPath)
        Dim c = doc.Building.AddConstruction(Nothing)
        c.name = "Spare"
        Dim m = c.AddMaterial()
        m.name = "Board" : m.width = 0.02F : m.conductivity = 0.2F : m.density = 800 : m.specificHeat = 1000
        doc.save() : doc.close()

        Dim withUnused = ExportText(tbdPath, New clsOptions With {.UnusedConstructions = True})
        Dim without = ExportText(tbdPath, New clsOptions)
        Assert.Contains("Spare,", withUnused)
        Assert.DoesNotContain("Spare,", without)
        Assert.Contains("Wall,", without)
    End Sub

    ''' <summary>A 0.7 m layer goes out as three 0.233 m pieces, in the second construction that uses its material as well as
    ''' in the first.</summary>
    <Fact>
    Public Sub ThickLayerIsSplitAlikeInEveryConstructionThatUsesIt()
        Dim tbdPath = ImportedTbd()
        Dim doc As New TBD.TBDDocument
        doc.open(tbdPath)
        For Each n In {"Bank1", "Bank2"}
            Dim c = doc.Building.AddConstruction(Nothing)
            c.name = n
            Dim m = c.AddMaterial()
            m.name = "Earth" : m.width = 0.7F : m.conductivity = 1.5F : m.density = 1800 : m.specificHeat = 1000
        Next
        doc.save() : doc.close()

        Dim text = ExportText(tbdPath, New clsOptions With {.UnusedConstructions = True})
        For Each n In {"Bank1", "Bank2"}
            Dim at = text.IndexOf("Construction," & vbCrLf & n & ",")
            Dim obj = text.Substring(at, text.IndexOf(";"c, at) - at)
            Assert.Equal(3, obj.Split({"Earth"}, StringSplitOptions.None).Length - 1)
        Next
    End Sub

    ''' <summary>A wall inside zone A (type 2, with its room surface, as a 3D model export gives it) is internal mass only with the option.</summary>
    <Fact>
    Public Sub InteriorWallsBecomeInternalMassWhenAsked()
        Dim tbdPath = ImportedTbd()
        Dim doc As New TBD.TBDDocument
        doc.open(tbdPath)
        Dim z = doc.Building.GetZone(0)
        Dim ez = z.AddSurface()
        ez.type = TBD.SurfaceType.ltINTERIOR_WALL
        ez.buildingElement = z.GetSurface(1).buildingElement
        ez.inclination = 90
        Dim rs = z.GetRoom(0).AddSurface()
        rs.zoneSurface = ez
        rs.area = 6
        rs.CreatePerimeter()
        rs.GetPerimeter.CreateFace()
        For Each pt In {({1.5F, 0F, 2F}), ({1.5F, 0F, 0F}), ({1.5F, 3F, 0F}), ({1.5F, 3F, 2F})}
            rs.GetPerimeter.GetFace.AddCoordinate(pt(0), pt(1), pt(2))
        Next
        doc.save() : doc.close()

        Dim withMass = ExportText(tbdPath, New clsOptions With {.InternalMass = True})
        Dim without = ExportText(tbdPath, New clsOptions)
        Assert.Contains("InternalMass,", withMass)
        Dim mass = withMass.Substring(withMass.IndexOf("InternalMass,"))
        Assert.Contains("ZoneA_I_0,", mass)
        Assert.Contains("Wall,", mass)
        Assert.Contains("6;", mass)
        Assert.DoesNotContain("InternalMass,", without)
    End Sub

    <Fact>
    Public Sub InternalConditionsWriteGainsThermostatsAndSchedules()
        Dim tbdPath = ImportedTbd()
        Dim withIcs = ExportText(tbdPath, New clsOptions With {.InternalConditions = True})
        Dim without = ExportText(tbdPath, New clsOptions)
        For Each obj In {"Lights,", "People,", "ZoneControl:Thermostat,", "Schedule:File,"}
            Assert.Contains(obj, withIcs)
            Assert.DoesNotContain(obj, without)
        Next
        Assert.Contains("Zone,", without)
    End Sub

    ''' <summary>Zone A's only condition on its day types is its second one: the thermostat's set points are that one's.</summary>
    <Fact>
    Public Sub SetpointsComeFromTheConditionOnTheDayTypes()
        Dim tbdPath = ImportedTbd()
        Dim doc As New TBD.TBDDocument
        doc.open(tbdPath)
        Dim z = doc.Building.GetZone(0), ic0 = z.GetIC(0)
        Dim ic1 = doc.Building.AddIC(ic0)
        ic1.name = "Later"
        ic1.GetThermostat.GetProfile(1).type = TBD.ProfileTypes.tbdProfileAllHours : ic1.GetThermostat.GetProfile(1).value = 31
        Do While ic0.GetDayType(0) IsNot Nothing
            ic1.SetDayType(ic0.GetDayType(0), True) : ic0.SetDayType(ic0.GetDayType(0), False)
        Loop
        z.AssignIC(ic1, True)
        doc.save() : doc.close()

        Dim text = ExportText(tbdPath, New clsOptions With {.InternalConditions = True})
        Dim at = text.IndexOf("ZoneA Cooling Setpoint Schedule")
        Assert.Contains("31;", text.Substring(at, text.IndexOf(";"c, text.IndexOf("24:00", at)) - at + 1))
    End Sub

    ''' <summary>A zone named "Zone, A!" goes out as "Zone. A" (a comma would end the field, "!" start a comment), and so do
    ''' the objects of its internal conditions that name it.</summary>
    <Fact>
    Public Sub ConditionsNameAZoneWithPunctuationAsTheZoneIsWritten()
        Dim tbdPath = ImportedTbd()
        Dim doc As New TBD.TBDDocument
        doc.open(tbdPath)
        doc.Building.GetZone(0).name = "Zone, A!"
        doc.save() : doc.close()

        Dim text = ExportText(tbdPath, New clsOptions With {.InternalConditions = True})
        Assert.DoesNotContain("Zone, A", text)
        Assert.Contains("Zone. A,	!- Name", text)
        Assert.Contains("Zone. A,	!- Zone or ZoneList Name", text)
    End Sub
End Class

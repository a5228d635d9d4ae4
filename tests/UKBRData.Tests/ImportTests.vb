Imports UKBRData

Public Class ImportTests
    ''' <summary>004's ImportTBDThread: Building.LoadSourceSet reads the source TBD into a source set.</summary>
    <Fact>
    Public Sub LoadSourceSet_ReadsZonesAndElementsIntoASourceSet()
        Dim dir = TempDir()
        Dim p = NewProject(dir)
        Dim tbd = NewSourceTbd(dir)
        Dim ok As Boolean
        Dim msgs = Answering(Sub() ok = p.Building.LoadSourceSet(tbd, False, Worker()))
        NoMessages(msgs)
        Assert.True(ok)
        Dim ss = Assert.Single(p.Building.SourceSets)
        Dim z = Assert.Single(ss.Zones)
        Assert.Equal("Office 1", z.Name)
        Assert.Equal(1002, z.ActivityID)
        Dim be = Assert.Single(ss.BuildingElements)
        Assert.Equal(BuildingElementType.ExternalWalls, be.BEType)
        p.CloseProject()
    End Sub

    ''' <summary>A rooflight surface linked to a roof of an external zone (facade length -1) adds its area to the
    ''' zone's exposed roof area.</summary>
    <Fact>
    Public Sub CalcSolarVars_CountsARooflightLinkedIntoAnExternalZone()
        Dim dir = TempDir()
        Dim p = NewProject(dir)
        Dim doc As New TBD.TBDDocument
        doc.create(Path.Combine(dir, "s.tbd"))
        Dim be = doc.Building.AddBuildingElement()
        be.ghost = True
        Dim outside = doc.Building.AddZone()
        outside.facadeLength = -1
        Dim roof = outside.AddSurface()
        Dim z = doc.Building.AddZone()
        Dim light = z.AddSurface()
        light.type = TBD.SurfaceType.tbdSTYPunlinked
        light.area = 4
        light.linkSurface = roof
        light.buildingElement = be
        Dim myZone As New Zone
        p.Building.CalcSolarVars(myZone, z)
        Assert.Equal(4.0, myZone.ExposedRoofArea)
        p.CloseProject()
    End Sub
End Class

Public Class ImportRuleTests
    ''' <summary>An internal condition lacking a calendar day type is mended, and the user is asked to save the
    ''' source TBD; declining fails the import.</summary>
    <Fact>
    Public Sub MissingDayTypes_AskToSave_DecliningFailsTheImport()
        Dim dir = TempDir()
        Dim p = NewProject(dir)
        Dim tbd = NewSourceTbd(dir, withDayTypes:=False)
        Dim ok As Boolean = True
        Dim msgs = Answering(Sub() ok = p.Building.LoadSourceSet(tbd, False, Worker()), "No")
        Assert.Contains(msgs, Function(m) m.StartsWith("Save Required"))
        Assert.False(ok)
        p.CloseProject()
    End Sub

    ''' <summary>Saving the mended source TBD keeps the source set's total volume (its one zone's 300 m3).</summary>
    <Fact>
    Public Sub MissingDayTypes_AskToSave_SavingKeepsTheTotalVolume()
        Dim dir = TempDir()
        Dim p = NewProject(dir)
        Dim tbd = NewSourceTbd(dir, withDayTypes:=False)
        Dim ok As Boolean
        Dim msgs = Answering(Sub() ok = p.Building.LoadSourceSet(tbd, False, Worker()), "Yes")
        Assert.Contains(msgs, Function(m) m.StartsWith("Save Required"))
        Assert.True(ok)
        Assert.Equal(300.0, Assert.Single(p.Building.SourceSets).TotalVolume, 3)
        p.CloseProject()
    End Sub

    ''' <summary>A zone whose activity is not in the NCM table is not imported, so the model has no zone.</summary>
    <Fact>
    Public Sub UnknownActivity_SourceRefused()
        Dim dir = TempDir()
        Dim p = NewProject(dir)
        Dim tbd = NewSourceTbd(dir, activity:=1011)
        Dim ok As Boolean = True
        Dim msgs = Answering(Sub() ok = p.Building.LoadSourceSet(tbd, False, Worker()))
        Assert.False(ok)
        Assert.Contains(msgs, Function(m) m.StartsWith("Error"))
        Assert.Equal("Model must have at least one Zone.", p.LastError.strMessage)
        p.CloseProject()
    End Sub
End Class

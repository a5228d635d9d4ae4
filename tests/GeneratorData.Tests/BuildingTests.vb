''' <summary>
''' Checks Building on data made in memory. One group covers writing and reading XML, including a
''' file in a default namespace, and how read failures surface. Another covers area-weighted
''' U-values by element category. The rest cover the lamp efficiency and NCM lookups that turn on
''' NCMVersion, and the collection finders. The XML tests go through temporary files named with a
''' fresh GUID, and the U-value tests check the single result object of each category after
''' CalcWeightedUValue.
''' </summary>
Public Class BuildingXmlTests

    Private Shared Function TempFile(ByVal text As String) As String
        Dim p As String = Path.Combine(Path.GetTempPath(), "gd_" & Guid.NewGuid().ToString("N") & ".xml")
        ' Passing Nothing leaves the file unwritten, which gives a path that does not exist for
        ' the missing-file case.
        If text IsNot Nothing Then File.WriteAllText(p, text)
        Return p
    End Function

    Private Shared Function Element(ByVal name As String, ByVal type As BuildingElementType, ByVal area As Single, ByVal u As Single) As BuildingElement
        Dim e As New BuildingElement
        e.Name = name : e.Type = type : e.Area = area : e.UValue = u
        Return e
    End Function

    <Fact>
    Public Sub WriteThenReadKeepsBuildingElementsAndZones()
        Dim b As New Building
        b.Name = "Office"
        b.NCMVersion = BuildingNCMVersion.vNCM4_1
        b.BECollection.Add(Element("W1", BuildingElementType.Walls, 12.5F, 0.3F))
        Dim z As New Zone
        z.Name = "Z1" : z.LampType = ZoneLampType.MetalHalide
        b.ZoneCollection.Add(z)
        Dim p As String = TempFile(Nothing)

        b.writeXML(p)
        ' readXML is called on a fresh instance, and the Building it returns is what gets checked.
        Dim r As Building = New Building().readXML(p)

        ' ErrorNumber 0 marks a read without error.
        Assert.Equal(0, r.ErrorNumber)
        Assert.Equal("Office", r.Name)
        Assert.Equal(BuildingNCMVersion.vNCM4_1, r.NCMVersion)
        Assert.Equal("W1", r.BECollection(0).Name)
        Assert.Equal(12.5F, r.BECollection(0).Area)
        Assert.Equal(ZoneLampType.MetalHalide, r.ZoneCollection(0).LampType)
        ' No zone groups were added, so none come back.
        Assert.Equal(0, r.ZGCollection.Count)
    End Sub

    <Fact>
    Public Sub ReadsAFileWrittenInTheOneDocumentNamespace()
        ' Every element is in the root's default namespace, and each collection item is written as
        ' one element named after its collection.
        Dim p As String = TempFile("<Building xmlns=""http://www.cydafen.net/GeneratorData.xsd"">" &
            "<Name>B</Name><BuildingElements><Name>R1</Name><Type>Roofs</Type><Area>40</Area><UValue>0.18</UValue></BuildingElements>" &
            "<ZoneGroups><Name>G1</Name><VentFunctionParams><OccupiedPeakFlow>3</OccupiedPeakFlow></VentFunctionParams></ZoneGroups>" &
            "<Zones><Name>Z1</Name><LampType>HPSodium</LampType></Zones></Building>")

        Dim r As Building = New Building().readXML(p)

        Assert.Equal(0, r.ErrorNumber)
        Assert.Equal("R1", r.BECollection(0).Name)
        Assert.Equal(BuildingElementType.Roofs, r.BECollection(0).Type)
        Assert.Equal(40.0F, r.BECollection(0).Area)
        Assert.Equal("G1", r.ZGCollection(0).Name)
        Assert.Equal(3.0F, r.ZGCollection(0).VentFunctionParams.OccupiedPeakFlow)
        Assert.Equal(ZoneLampType.HPSodium, r.ZoneCollection(0).LampType)
    End Sub

    <Fact>
    Public Sub ReadErrorsAreReportedOrThrownAsDocumented()
        Dim bad As Building = New Building().readXML(TempFile("<Building><Name>unclosed"))
        ' A malformed document is reported through ErrorNumber -1 and a message rather than
        ' thrown.
        Assert.Equal(-1, bad.ErrorNumber)
        Assert.False(String.IsNullOrEmpty(bad.ErrorMessage))

        ' A missing file is thrown as FileNotFoundException instead of being reported.
        Assert.Throws(Of FileNotFoundException)(Function() New Building().readXML(TempFile(Nothing)))
    End Sub

End Class

Public Class WeightedUValueTests

    Private Shared Function Build(ByVal ParamArray items() As Object) As Building
        Dim b As New Building
        ' Items come four at a time, as name, type, area and U-value, making one element per step.
        For i As Integer = 0 To items.Length - 1 Step 4
            Dim e As New BuildingElement
            e.Name = CStr(items(i)) : e.Type = CType(items(i + 1), BuildingElementType)
            e.Area = CSng(items(i + 2)) : e.UValue = CSng(items(i + 3))
            b.BECollection.Add(e)
        Next
        Return b
    End Function

    Private Shared Function Result(ByVal b As Building, ByVal t As WeightedUValueObjType) As WeightedUValueObj
        ' Single also fails if a category is present twice.
        Return b.WeightedUValueCollection.Cast(Of WeightedUValueObj)().Single(Function(w) w.Type = t)
    End Function

    <Fact>
    Public Sub WeighsEachCategoryByAreaAndTotalsAllElements()
        Dim b As Building = Build("W1", BuildingElementType.Walls, 100, 0.35,
                                  "W2", BuildingElementType.Walls, 50, 0.25,
                                  "R1", BuildingElementType.Roofs, 100, 0.18)

        b.CalcWeightedUValue()

        Dim walls As WeightedUValueObj = Result(b, WeightedUValueObjType.Wall)
        Assert.Equal(150.0, walls.TotalArea, 3)
        ' 100 × 0.35 + 50 × 0.25 = 47.5 over 150 m², ≈ 0.3167; W1 at 0.35 is the worst wall.
        Assert.Equal(47.5 / 150, walls.WeightedUValue, 3)
        Assert.Equal(0.35, walls.MaxUValue, 3)
        Assert.Equal("W1", walls.MaxSurfName)
        Dim all As WeightedUValueObj = Result(b, WeightedUValueObjType.AllElements)
        Assert.Equal(250.0, all.TotalArea, 3)
        ' Adding the roof's 100 × 0.18 = 18 gives 65.5 over 250 m², which is 0.262.
        Assert.Equal(65.5 / 250, all.WeightedUValue, 3)
        ' A category with no elements puts a text in MaxSurfName instead of an element name.
        Assert.Equal("No floors in project", Result(b, WeightedUValueObjType.Floor).MaxSurfName)
    End Sub

    <Fact>
    Public Sub PaneAndFrameAreJudgedTogetherUnderTheBaseName()
        Dim b As Building = Build("G1-pane", BuildingElementType.Windows, 2, 1.2,
                                  "G1-frame", BuildingElementType.Windows, 0.5, 2.0,
                                  "RL", BuildingElementType.Rooflights, 1, 1.3,
                                  "D1-pane", BuildingElementType.PedestrianDoors, 1, 3.0)

        b.CalcWeightedUValue()

        Dim glazing As WeightedUValueObj = Result(b, WeightedUValueObjType.Windows)
        ' G1-pane and G1-frame merge into (2 × 1.2 + 0.5 × 2.0) / 2.5 = 1.36.
        Assert.Equal(1.36, glazing.MaxUValue, 3)
        Assert.Equal("G1", glazing.MaxSurfName)
        ' 2 + 0.5 + 1 = 3.5, so the rooflight counts in the windows total.
        Assert.Equal(3.5, glazing.TotalArea, 3)
        ' A pane without its frame takes no part in the worst value, but counts in the totals.
        Dim doors As WeightedUValueObj = Result(b, WeightedUValueObjType.PedestrianDoors)
        Assert.Equal(0.0, doors.MaxUValue, 3)
        ' D1-pane alone still gives 1 × 3.0 / 1 = 3.0.
        Assert.Equal(3.0, doors.WeightedUValue, 3)
    End Sub

    <Fact>
    Public Sub InternalElementsAreLeftOutAndARerunReplacesTheResults()
        Dim b As Building = Build("W1", BuildingElementType.Walls, 10, 0.3,
                                  "IW", BuildingElementType.InternalWalls, 90, 2.0)

        b.CalcWeightedUValue()
        ' The second run must replace the eight results rather than add eight more.
        b.CalcWeightedUValue()

        Assert.Equal(8, b.WeightedUValueCollection.Count)
        ' The 90 m² internal wall is left out of the totals.
        Assert.Equal(10.0, Result(b, WeightedUValueObjType.AllElements).TotalArea, 3)
        Assert.Equal(0.3, Result(b, WeightedUValueObjType.AllElements).WeightedUValue, 3)
    End Sub

End Class

Public Class LampAndNcmTests

    <Fact>
    Public Sub LampEfficiencyDependsOnCommercialOrDomesticTable()
        Dim b As New Building
        Assert.Equal(3.4F, b.GetLampEfficiency(ZoneLampType.T8FluorTriHigh, True))
        ' The same lamp gives 3.4 from the commercial table and 2.6 from the domestic one.
        Assert.Equal(2.6F, b.GetLampEfficiency(ZoneLampType.T8FluorTriHigh, False))
        Assert.Equal(4.6F, b.GetLampEfficiency(ZoneLampType.FluorCompact, True))
        Assert.Equal(28.0F, b.GetLampEfficiency(ZoneLampType.FluorCompact, False))
        ' UserDefined gives 28 even from the commercial table.
        Assert.Equal(28.0F, b.GetLampEfficiency(ZoneLampType.UserDefined, True))
        Assert.Equal("High Pressure Sodium", b.LampTypeToText(ZoneLampType.HPSodium))
    End Sub

    <Fact>
    Public Sub NcmLookupsFollowTheBuildingsVersion()
        Dim b As New Building
        b.NCMVersion = BuildingNCMVersion.vNCM4_1_4
        Assert.True(b.isOfficeStorageSpace(1004))
        Assert.True(b.isCorridororCirculation(1010))
        Assert.Equal(0.11F, b.GetPeopleDensity(1004))
        Assert.Equal(13.2F, b.GetDisplayLighting(1157))
        ' Code 5 has no people density under 4.1.4 and gives 0.
        Assert.Equal(0.0F, b.GetPeopleDensity(5))

        b.NCMVersion = BuildingNCMVersion.vNCM3_2
        ' Under 3.2 the same code gives 0.11.
        Assert.Equal(0.11F, b.GetPeopleDensity(5))
        ' Code 400 is not in NCM under 3.2, but it is under 3.4.
        Assert.True(b.GetNotinNCM(400))
        ' 3.3 and 3.4 take their not-in-NCM answer from the 3.3 tables.
        b.NCMVersion = BuildingNCMVersion.vNCM3_4
        Assert.False(b.GetNotinNCM(400))
        Assert.True(b.GetNotinNCM(16))

        b.NCMVersion = BuildingNCMVersion.Undefined
        ' With the version Undefined, both lookups here answer false or 0.
        Assert.False(b.GetNotinNCM(16))
        Assert.Equal(0.0F, b.GetPeopleDensity(5))
    End Sub
End Class

Public Class CollectionTests

    <Fact>
    Public Sub FindersLookPastANothingEntry()
        Dim b As New Building
        Dim be As New BuildingElement With {.GUID = "be-1"}
        Dim z As New Zone With {.GUID = "zone-1"}
        Dim zg As New ZoneGroup With {.Name = "G1"}
        Dim wu As New WeightedUValueObj With {.Type = WeightedUValueObjType.Roof}
        ' A Nothing entry comes first in each collection, so each finder has to skip it to reach
        ' the item.
        b.BECollection.Add(Nothing) : b.BECollection.Add(be)
        b.ZoneCollection.Add(Nothing) : b.ZoneCollection.Add(z)
        b.ZGCollection.Add(Nothing) : b.ZGCollection.Add(zg)
        b.WeightedUValueCollection.Add(Nothing) : b.WeightedUValueCollection.Add(wu)

        Assert.Same(be, b.BECollection.FindByID("be-1"))
        Assert.Same(z, b.ZoneCollection.FindByID("zone-1"))
        Assert.Same(zg, b.ZGCollection.FindByName("G1"))
        Assert.Same(wu, b.WeightedUValueCollection.FindByType(WeightedUValueObjType.Roof))
    End Sub

End Class

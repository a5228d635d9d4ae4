''' <summary>
''' Runs the library's jobs as NPOStudio's wizards do: a new project, the proposed TBD imported, each element's
''' component type set from its TBD type, the four rotated baselines built with the constructions library,
''' baseline lighting (building area method, office) written into each baseline, the project saved.
''' Usage: NPODataExample proposed.tbd constructions.tcd project.npo [2007|2010|2013|2016]
''' </summary>
Module Program
    Function Main(args As String()) As Integer
        If args.Length < 3 Then
            Console.WriteLine("usage: NPODataExample proposed.tbd constructions.tcd project.npo [2007|2010|2013|2016]")
            Return 1
        End If
        Dim year As regYear = regYear.reg2013
        If args.Length > 3 Then year = CType([Enum].Parse(GetType(regYear), "reg" & args(3)), regYear)
        Dim npo As String = IO.Path.GetFullPath(args(2))
        Dim bgw As New System.ComponentModel.BackgroundWorker With {.WorkerReportsProgress = True}
        AddHandler bgw.ProgressChanged, Sub(s, e) Console.WriteLine(e.UserState)

        Dim p As New Project()
        p.myProject = p
        p.SetFullProjectPath(npo)
        p.NewProject(npo)
        p.WzdGeometry.SourceTBD = New FileDetails(IO.Path.GetFullPath(args(0)))
        p.WzdGeometry.WzdGeometryRegYear = year
        p.WzdGeometry.Building.TCDPath = IO.Path.GetFullPath(args(1))
        If Not p.WzdGeometry.LoadTBDData(bgw) Then Return 2
        ' each element's 90.1 component type, as the geometry wizard's element menu sets it, from its TBD type
        Dim tbdDoc As New TBD.TBDDocument
        tbdDoc.openReadOnly(p.WzdGeometry.SourceTBD.FilePath)
        Dim i As Integer = 0
        Do While tbdDoc.Building.GetBuildingElement(i) IsNot Nothing
            Dim tbdBE = tbdDoc.Building.GetBuildingElement(i)
            Dim be = p.WzdGeometry.Building.BEByGUID(tbdBE.GUID)
            Select Case CType(tbdBE.BEType, TBD.BuildingElementType)
                Case TBD.BuildingElementType.EXTERNALWALL : be.ComponentType = ComponentType.WallsAboveGrade_SteelFramed
                Case TBD.BuildingElementType.UNDERGROUNDWALL : be.ComponentType = ComponentType.WallsBelowGrade_BelowGradeWall
                Case TBD.BuildingElementType.Roof : be.ComponentType = ComponentType.Roofs_InsulationEntirelyAboveDeck
                Case TBD.BuildingElementType.EXPOSEDFLOOR : be.ComponentType = ComponentType.Floors_Mass
                Case TBD.BuildingElementType.SLABONGRADE : be.ComponentType = ComponentType.SlabOnGradeFloors_Unheated
                Case TBD.BuildingElementType.Door : be.ComponentType = ComponentType.OpaqueDoors_Swinging
                Case TBD.BuildingElementType.VEHICLEDOOR : be.ComponentType = ComponentType.OpaqueDoors_NonSwinging
                Case TBD.BuildingElementType.GLAZING, TBD.BuildingElementType.Frame : be.ComponentType = ComponentType.VerticalGlazing_MetalFraming_AllOther
                Case TBD.BuildingElementType.CURTAINWALL : be.ComponentType = ComponentType.VerticalGlazing_MetalFraming_CurtainWall_StoreFront
                Case TBD.BuildingElementType.ROOFLIGHT : be.ComponentType = ComponentType.SkylightWithoutCurb_All
            End Select
            i += 1
        Loop
        tbdDoc.close()
        If Not p.WzdGeometry.CreateBPRM(bgw, False) Then Return 2

        p.WzdLighting.RegYear = year
        p.WzdLighting.Building.BuildingType = LightingBuildingType.Office
        For Each f In {p.Baseline0Files(0), p.Baseline90Files(0), p.Baseline180Files(0), p.Baseline270Files(0)}
            If Not p.WzdLighting.LoadSourceData(f, bgw) Then Return 3
            p.WzdLighting.SetBaselineLighting(f)
            Console.WriteLine("baseline: " & f.FilePath)
        Next
        Console.WriteLine("window-to-wall ratio: proposed {0:0.0} %, baseline {1:0.0} %", p.WzdGeometry.proposedWindowArea, p.WzdGeometry.baselineWindowArea)
        p.SaveProject()
        p.CloseProject()
        Return 0
    End Function
End Module

''' <summary>The wizard's product pages on the test plant, each shown on its own as the wizard shows it.</summary>
Public Class PageTests

    ''' <summary>
    ''' Seeds a database, points the globals at it, builds the test plant with a refrigerant group
    ''' piped to an air-source heat pump, then sets the active document before InitialiseModel,
    ''' because the model is built from that document. The pages read all of this from the globals.
    ''' </summary>
    Private Shared Sub LoadPlant()
        Dim dir = NewFolder()
        WriteInstallerKeys(MakeDatabase(Path.Combine(dir, "plant.tpdi"), "tpdi.sql"), "")
        tpdiGlobals.GetDBPath()
        Dim doc = MakePlant(Path.Combine(dir, "plant.tpd"), MakeBuilding(Path.Combine(dir, "b.tbd")))
        Dim room = doc.EnergyCentre.GetPlantRoom(1)
        room.AddPipe(room.AddComponent(New TPD.RefrigerantGroup With {.Name = "RG"}), 1, room.AddComponent(New TPD.AirSourceHeatPump With {.Name = "ASHP", .Type = TPD.tpdHeatPumpType.HeatPump}), 1)
        tpdiGlobals.tpdActiveDoc = doc
        tpdiGlobals.tpdiModel.InitialiseModel()
    End Sub

    <Fact>
    Public Sub ChilledBeamPage_ListsProductsSizedForThePlantsBeams()
        LoadPlant()
        ' The page is placed on a shown host so its controls exist before Initialise fills them.
        Using host As New Form(), page As New pnlChilledBeams()
            host.Controls.Add(page)
            host.Show()
            page.Initialise()
            ' Single also asserts that exactly one chilled-beam product is listed.
            Dim product = page.tvaDatabase.AllNodes.Select(Function(n) n.Tag).OfType(Of ChilledBeamNode)().Single()
            ' The sizing the import gives the plant's beam (WizardTests): two beams of 2.4 m.
            Assert.Equal("2", product.Number)
            Assert.Equal("2.4", product.Length)
        End Using
    End Sub

    ''' <summary>A product dragged over the empty area below a page's component rows: no drop there, and no exception.</summary>
    <Fact>
    Public Sub Pages_RefuseADragBelowTheLastComponentRow()
        LoadPlant()
        ' Every page type shares the pnlBase contract, so one loop drives all four with their own
        ' source and target trees.
        Dim plant As New pnlPlantSide(), beams As New pnlChilledBeams(), boilers As New pnlBoilers(), exchangers As New pnlExchangers()
        For Each c In {New With {.Page = CType(plant, pnlBase), .Source = plant.tvaDBOutdoorUnits, .Target = plant.tvaPlantComponents},
                       New With {.Page = CType(beams, pnlBase), .Source = beams.tvaDatabase, .Target = beams.tvaChilledBeams},
                       New With {.Page = CType(boilers, pnlBase), .Source = boilers.tvaDatabase, .Target = boilers.tvaBoilers},
                       New With {.Page = CType(exchangers, pnlBase), .Source = exchangers.tvaDatabase, .Target = exchangers.tvaExchangers}}
            ' Each iteration disposes its host and page before the next page is shown.
            Using host As New Form(), page = c.Page
                host.Controls.Add(page)
                host.Show()
                page.Initialise()
                c.Source.ExpandAll()
                ' The last expanded source node becomes the dragged selection.
                c.Source.AllNodes.Last().IsSelected = True
                c.Target.ExpandAll()
                ' The point lies 2 pixels above the bottom of the target's client area, where the
                ' assertion confirms no node is present.
                Dim below As New Drawing.Point(20, c.Target.ClientSize.Height - 2)
                Assert.Null(c.Target.GetNodeAt(below))
                Dim screen = c.Target.PointToScreen(below)
                ' Screen coordinates are used because drag events carry them.
                Dim args As New DragEventArgs(New DataObject(c.Source.SelectedNodes), 0, screen.X, screen.Y, DragDropEffects.All, DragDropEffects.Move)
                ' OnDragOver is protected, so it is invoked through reflection to test the
                ' target's drop decision without a real mouse drag.
                GetType(Control).GetMethod("OnDragOver", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(c.Target, New Object() {args})
                Assert.Equal(DragDropEffects.None, args.Effect)
            End Using
        Next
    End Sub
End Class

Imports SolvaRex

' The plug-in keeps its state in modules, as the host runs one plug-in at a time: the tests run one after another.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>Makes input TBDs with the stand-in's API and drives the plug-in's explorer as a user would.</summary>
Module Harness

    Function NewPath() As String
        Dim dir As String = IO.Path.Combine(IO.Path.GetTempPath(), "solvarex_" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(dir)
        Return IO.Path.Combine(dir, "office.tbd")
    End Function

    Function AddLayer(c As TBD.Construction, name As String, type As Integer, width As Single, conductivity As Single) As TBD.material
        Dim m As TBD.material = c.AddMaterial()
        m.name = name : m.type = type : m.width = width : m.conductivity = conductivity
        m.density = 1000 : m.specificHeat = 900 : m.externalEmissivity = 0.9 : m.internalEmissivity = 0.9
        Dim i As Integer = 1
        While c.materials(i + 1) IsNot Nothing : i += 1 : End While
        c.materialWidth(i) = width
        Return m
    End Function

    Function AddSurface(z As TBD.zone, be As TBD.buildingElement, type As Integer, orientation As Single, area As Single) As TBD.zoneSurface
        Dim s As TBD.zoneSurface = z.AddSurface()
        s.buildingElement = be : s.type = type : s.inclination = 90 : s.orientation = orientation : s.area = area
        Dim rs As TBD.RoomSurface = z.GetRoom(0).AddSurface()
        rs.zoneSurface = s : rs.area = area
        rs.CreatePerimeter()
        Dim face As TBD.Polygon = rs.GetPerimeter().CreateFace()
        face.AddCoordinate(0, 0, 0) : face.AddCoordinate(5, 0, 0) : face.AddCoordinate(5, 0, 2) : face.AddCoordinate(0, 0, 2)
        Return s
    End Function

    ''' <summary>
    ''' Two zones: "Office" with an exposed "Wall" (three layers: plaster, insulation, brick) and a "Glazing"
    ''' element, linked to "Store" by a "Partition" (two layers).
    ''' </summary>
    Function MakeTbd(path As String) As TBD.TBDDocument
        Dim doc As New TBD.TBDDocument()
        doc.create(path)
        Dim b As TBD.Building = doc.Building
        b.GUID = Guid.NewGuid().ToString("B")
        Dim wallCon As TBD.Construction = b.AddConstruction(Nothing)
        wallCon.name = "External wall"
        AddLayer(wallCon, "Plaster", 2, 0.013, 0.5)
        AddLayer(wallCon, "Insulation", 1, 0.1, 0.035)
        AddLayer(wallCon, "Brick", 2, 0.1, 0.77)
        Dim partCon As TBD.Construction = b.AddConstruction(Nothing)
        partCon.name = "Partition"
        AddLayer(partCon, "Board", 2, 0.0125, 0.21)
        AddLayer(partCon, "Board", 2, 0.0125, 0.21)
        Dim glassCon As TBD.Construction = b.AddConstruction(Nothing)
        glassCon.name = "Double glazing"
        glassCon.type = TBD.ConstructionTypes.ltCONSTR_GLAZING
        AddLayer(glassCon, "Glass", 3, 0.006, 1)
        Dim wall As TBD.buildingElement = b.AddBuildingElement() : wall.name = "Wall" : wall.width = 0.213 : wall.AssignConstruction(wallCon)
        Dim part As TBD.buildingElement = b.AddBuildingElement() : part.name = "Partition" : part.AssignConstruction(partCon)
        Dim glass As TBD.buildingElement = b.AddBuildingElement() : glass.name = "Glazing" : glass.AssignConstruction(glassCon)
        Dim office As TBD.zone = b.AddZone() : office.name = "Office" : office.AddRoom()
        Dim store As TBD.zone = b.AddZone() : store.name = "Store" : store.AddRoom()
        AddSurface(office, wall, libTDE.tdeSurfaceTypes.Exposed, 180, 10)
        AddSurface(office, glass, libTDE.tdeSurfaceTypes.Exposed, 180, 2)
        Dim s1 = AddSurface(office, part, libTDE.tdeSurfaceTypes.InteriorFloor, 90, 8)
        Dim s2 = AddSurface(store, part, libTDE.tdeSurfaceTypes.InteriorFloor, 270, 8)
        s1.linkSurface = s2 : s2.linkSurface = s1
        doc.save()
        Return doc
    End Function

    Function Element(doc As TBD.TBDDocument, name As String) As TBD.buildingElement
        Return doc.Building.GetBuildingElementByName(name)
    End Function

    Function ReadTde(tbdPath As String) As libTDE.tdeDoc
        Dim data As New libTDE.tdeData()
        data.Open(IO.Path.ChangeExtension(tbdPath, ".tde"))
        Return data.Document
    End Function

    ''' <summary>What the run showed: message texts, and the error report's summary and lines.</summary>
    Class RunLog
        Public Messages As New List(Of String)
        Public Report As New List(Of String)
    End Class

    ''' <summary>
    ''' Runs the plug-in's start on doc; once the explorer has loaded its files, act runs on it. Message boxes are
    ''' answered by answer (OK when it gives Nothing), the error report is read and closed with its OK button.
    ''' </summary>
    Function RunPlugin(doc As TBD.TBDDocument, path As String, act As Action(Of frmExplorer), Optional answer As Func(Of String, DialogResult?) = Nothing) As RunLog
        Return RunUi(Sub()
                         Dim app As New SolvaRexApp()
                         app.SetPointer(doc)
                         app.RunSolvaRex(path)
                     End Sub, act, answer)
    End Function

    Function RunUi(start As Action, act As Action(Of frmExplorer), Optional answer As Func(Of String, DialogResult?) = Nothing) As RunLog
        Dim log As New RunLog
        Dim done As Boolean = False
        Dim ticks As Integer = 0
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick,
            Sub()
                For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                    If TypeOf f Is frmExplorer OrElse Not f.Visible Then Continue For
                    If f.GetType().Name.Contains("MessageBox") Then
                        Dim text As String = CStr(f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f))
                        log.Messages.Add(text)
                        Dim r As DialogResult? = If(answer Is Nothing, Nothing, answer(text))
                        f.DialogResult = If(r.HasValue, r.Value, DialogResult.OK)
                    ElseIf TypeOf f Is errForm Then
                        Dim report As errForm = DirectCast(f, errForm)
                        log.Report.Add(report.lbsumErrWrn.Text)
                        AddNodes(report.TreeView1.Nodes, log.Report)
                        ' the user closes the report with its OK button
                        report.buttonOK.PerformClick()
                        Continue For
                    End If
                    f.Close()
                Next
                Dim main As frmExplorer = Application.OpenForms.OfType(Of frmExplorer)().FirstOrDefault()
                If main IsNot Nothing AndAlso main.Visible Then ticks += 1
                If Not done AndAlso main IsNot Nothing AndAlso main.Visible AndAlso (main.ToolStripTBDTextBox.Text <> "" OrElse ticks > 30) Then
                    done = True
                    ' run outside the tick, so that the timer goes on answering the dialogs the action opens
                    main.BeginInvoke(Sub()
                                         act(main)
                                         If main.Visible AndAlso Not main.isClosing AndAlso Not Application.OpenForms.OfType(Of errForm)().Any(Function(r) r.Visible) Then main.Close()
                                     End Sub)
                End If
            End Sub
        timer.Start()
        start()
        timer.Stop()
        Return log
    End Function

    Private Sub AddNodes(nodes As TreeNodeCollection, into As List(Of String))
        For Each n As TreeNode In nodes
            into.Add(n.Text)
            AddNodes(n.Nodes, into)
        Next
    End Sub

    Function Node(f As frmExplorer, root As String, text As String) As TreeNode
        Return f.TreeView.Nodes(root).Nodes.Cast(Of TreeNode)().First(Function(n) n.Text = text)
    End Function

    ''' <summary>Drops the named building elements on the tree, as a drag from the element list does.</summary>
    Sub DropOnTree(f As frmExplorer, ParamArray guids As String())
        Dim data As New DataObject(DataFormats.Text, String.Join(vbTab, guids))
        GetType(Control).GetMethod("OnDragDrop", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance) _
            .Invoke(f.TreeView, {New DragEventArgs(data, 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy)})
    End Sub

    ''' <summary>Opens the layer set-up of a PCM element, ticks the given layers (1-based), sets the layer count and confirms.</summary>
    Sub SetUpLayers(f As frmExplorer, elementName As String, layers As Integer(), numLayers As String)
        f.TreeView.SelectedNode = Node(f, "RootPCMbe", elementName)
        For Each l In layers
            f.CtlPCMBE1.ListView2.Items(l - 1).Checked = True
        Next
        f.CtlPCMBE1.tbnumLayers.Text = numLayers
        f.CtlPCMBE1.buttonConSel.PerformClick()
    End Sub
End Module

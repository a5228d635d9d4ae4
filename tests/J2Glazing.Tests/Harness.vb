Imports System.Reflection
Imports EDSL.Controls.Tree
Imports J2Glazing

''' <summary>Makes building documents with the TBD stand-in's own API and drives frmMain as a user would:
''' its handlers are called, its file dialogs answered and its messages closed by a timer.</summary>
Friend Module Harness

    Friend Const Flags As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance

    Friend Function NewDir() As String
        Return Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "j2-" & Guid.NewGuid().ToString("N"))).FullName
    End Function

    Friend Function Glass(b As TBD.Building, name As String, tau As Single) As TBD.buildingElement
        Dim c = b.AddConstruction(Nothing)
        c.name = name
        c.type = TBD.ConstructionTypes.ltCONSTR_GLAZING
        Dim m = c.AddMaterial()
        m.type = 3 : m.width = 0.006 : m.conductivity = 1 : m.solarTransmittance = tau
        m.externalSolarReflectance = 0.07 : m.internalSolarReflectance = 0.07
        Dim be = b.AddBuildingElement()
        be.name = name
        be.AssignConstruction(c)
        Return be
    End Function

    Friend Function Opaque(b As TBD.Building, name As String) As TBD.buildingElement
        Dim c = b.AddConstruction(Nothing)
        c.name = name
        Dim m = c.AddMaterial()
        m.type = 2 : m.width = 0.2 : m.conductivity = 0.5
        Dim be = b.AddBuildingElement()
        be.name = name
        be.AssignConstruction(c)
        Return be
    End Function

    ''' <summary>A surface: type 0 exposed, 1 ground, 3 linked to another zone; inclination 90 is a wall;
    ''' altitude is the centre and range the height.</summary>
    Friend Sub Surf(z As TBD.zone, be As TBD.buildingElement, type As Integer, inclination As Single, orientation As Single,
                    area As Single, altitude As Single, range As Single)
        Dim s = z.AddSurface()
        s.buildingElement = be
        s.type = CType(type, TBD.SurfaceType)
        s.inclination = inclination
        s.orientation = orientation
        s.area = area
        s.altitude = altitude
        s.altitudeRange = range
    End Sub

    ''' <summary>Three zones on two storeys. "Ground Office" (floor at 0): wall N 24, window A N 6 (h 2),
    ''' window A E 4, internal wall 10 and internal window A 2, a horizontal roof light A 3.
    ''' "Ground Store" (floor at 0.3): window A at 350 degrees 3 (h 1). "First Office" (floor at 3.5):
    ''' wall S 20, window A S 5 (h 2.5), window B at 300 degrees 2.</summary>
    Friend Function MakeTbd(dir As String) As String
        Dim file = Path.Combine(dir, "building.tbd")
        Dim doc As New TBD.TBDDocument
        doc.create(file)
        Dim b = doc.Building
        Dim winA = Glass(b, "Window A", 0.8)
        Dim winB = Glass(b, "Window B", 0.5)
        Dim wall = Opaque(b, "Wall")
        Dim z = b.AddZone() : z.name = "Ground Office"
        Surf(z, wall, 1, 0, 0, 50, 0, 0)
        Surf(z, wall, 0, 90, 0, 24, 1.5, 3)
        Surf(z, winA, 0, 90, 10, 6, 1.5, 2)
        Surf(z, winA, 0, 90, 90, 4, 1.5, 2)
        Surf(z, wall, 3, 90, 270, 10, 1.5, 3)
        Surf(z, winA, 3, 90, 270, 2, 1.5, 2)
        Surf(z, winA, 0, 0, 0, 3, 3, 0)
        z = b.AddZone() : z.name = "Ground Store"
        Surf(z, wall, 1, 0, 0, 10, 0.3, 0)
        Surf(z, winA, 0, 90, 350, 3, 1.5, 1)
        z = b.AddZone() : z.name = "First Office"
        Surf(z, wall, 3, 180, 0, 50, 3.5, 0)
        Surf(z, wall, 0, 90, 180, 20, 5, 3)
        Surf(z, winA, 0, 90, 185, 5, 5, 2.5)
        Surf(z, winB, 0, 90, 300, 2, 5, 2)
        doc.save()
        doc.close()
        Return file
    End Function

    ''' <summary>Calls a handler of the form while a timer answers its dialogs: a file dialog gets fileName
    ''' typed and accepted; any other window is a message, whose title and text are added to messages, and closed.</summary>
    Friend Sub Run(form As frmMain, method As String, args As Object(), Optional fileName As String = Nothing,
                   Optional messages As List(Of String) = Nothing)
        Run(form, Sub() GetType(frmMain).GetMethod(method, Flags).Invoke(form, args), fileName, messages)
    End Sub

    Friend Sub Run(form As frmMain, action As Action, Optional fileName As String = Nothing, Optional messages As List(Of String) = Nothing)
        Dim timer As New Timer With {.Interval = 150}
        AddHandler timer.Tick,
            Sub()
                For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                    If f Is form OrElse Not f.Visible Then Continue For
                    Dim combo = AllControls(f).OfType(Of ComboBox)().FirstOrDefault(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown)
                    If combo IsNot Nothing AndAlso f.AcceptButton IsNot Nothing Then
                        combo.Text = fileName
                        f.AcceptButton.PerformClick()
                    Else
                        If messages IsNot Nothing Then messages.Add(f.Text & ": " & String.Join(" ", AllControls(f).Select(Function(c) c.Text)))
                        f.Close()
                    End If
                Next
            End Sub
        timer.Start()
        Try
            action()
            For i = 1 To 10
                Application.DoEvents()
                Threading.Thread.Sleep(10)
            Next
        Finally
            timer.Stop()
        End Try
    End Sub

    Friend Function AllControls(c As Control) As IEnumerable(Of Control)
        Return c.Controls.Cast(Of Control)().SelectMany(Function(x) {x}.Concat(AllControls(x)))
    End Function

    ''' <summary>Starts the program's form on the TBD: its Load asks for the file.</summary>
    Friend Function Open(tbd As String) As frmMain
        Dim form As New frmMain
        Run(form, "frmMain_Load", {Nothing, EventArgs.Empty}, tbd)
        Return form
    End Function

    Friend Sub Click(form As frmMain, button As String, Optional fileName As String = Nothing, Optional messages As List(Of String) = Nothing)
        Run(form, button & "_Click", {Nothing, EventArgs.Empty}, fileName, messages)
    End Sub

    ''' <summary>The storey tree as "storey: zone, zone" lines.</summary>
    Friend Function Storeys(form As frmMain) As String()
        Return form.tvaStoreys.Root.Children.Select(
            Function(s) CType(s.Tag, modStorey.StoreyNode).Name & ": " &
                        String.Join(", ", s.Children.Select(Function(z) CType(z.Tag, modStorey.StZoneNode).Name))).ToArray()
    End Function

    ''' <summary>The glazing grid as "name|storey|sector|area|height" lines, as shown.</summary>
    Friend Function Rows(form As frmMain) As String()
        Return form.DataGridView1.Rows.Cast(Of DataGridViewRow)().Select(
            Function(r) String.Join("|", {"colName", "colStoreyName", "colSector", "colArea", "colHeight"}.Select(Function(c) CStr(r.Cells(c).FormattedValue)))).ToArray()
    End Function

    ''' <summary>The results tree as "name target total" lines, children as "storey/sector ...".</summary>
    Friend Function Results(form As frmMain) As String()
        Return form.tvaResults.AllNodes.Select(
            Function(n)
                Dim r = CType(n.Tag, modResult.ResultNode)
                Dim name = If(n.Parent IsNot Nothing AndAlso n.Parent.Tag IsNot Nothing, CType(n.Parent.Tag, modResult.ResultNode).Name & "/", "") & r.Name
                Return name & " " & r.Target.ToString("0.###") & " " & r.Total.ToString("0.###")
            End Function).ToArray()
    End Function

    ''' <summary>Sets the project settings through the three combo boxes.</summary>
    Friend Sub Settings(form As frmMain, zone As String, opt As String, application As String)
        form.ComboBox1.SelectedItem = zone
        form.ComboBox2.SelectedItem = opt
        form.ComboBox3.SelectedItem = application
    End Sub

    ''' <summary>Drops the tree nodes whose names are given on the storey node named target.</summary>
    Friend Sub DropZones(form As frmMain, target As String, ParamArray zones As String())
        Dim tree = form.tvaStoreys
        Dim dragged = tree.AllNodes.Where(Function(n) TypeOf n.Tag Is modStorey.StZoneNode AndAlso zones.Contains(CType(n.Tag, modStorey.StZoneNode).Name)).ToArray()
        Dim onto = tree.AllNodes.First(Function(n) TypeOf n.Tag Is modStorey.StoreyNode AndAlso CType(n.Tag, modStorey.StoreyNode).Name = target)
        GetType(TreeViewAdv).GetProperty("DropPosition").SetValue(tree, New DropPosition With {.Node = onto, .Position = NodePosition.Inside})
        Dim data As New DataObject(dragged)
        Run(form, "tvaStoreys_DragDrop", {tree, New DragEventArgs(data, 0, 0, 0, DragDropEffects.Move, DragDropEffects.Move)})
    End Sub
End Module

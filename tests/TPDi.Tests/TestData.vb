Imports System.Data.SQLite
Imports System.Drawing
Imports System.Reflection
Imports EDSL.Controls.Tree
Imports Microsoft.Win32

''' <summary>What the tests make for themselves: databases from the shipped SQL, the installer's registry
''' values, a plant document with its building document, and a hand on the plug-in's dialogs.</summary>
Module TestData

    Public Function NewFolder() As String
        Dim dir = Path.Combine(Path.GetTempPath(), "tpdi-tests", Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Return dir
    End Function

    ''' <summary>Runs one of the shipped .sql scripts into a new SQLite file.</summary>
    Public Function MakeDatabase(dbPath As String, script As String) As String
        Dim sql = File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, script))
        Using cn As New SQLiteConnection("Data Source=" & dbPath)
            cn.Open()
            Using cmd As New SQLiteCommand(sql, cn)
                cmd.ExecuteNonQuery()
            End Using
        End Using
        Return dbPath
    End Function

    Public Sub Execute(dbPath As String, sql As String, ParamArray values As Object())
        Using cn As New SQLiteConnection("Data Source=" & dbPath)
            cn.Open()
            Using cmd As New SQLiteCommand(sql, cn)
                For i = 0 To values.Length - 1
                    cmd.Parameters.AddWithValue("@p" & i, values(i))
                Next
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>The values the host's installer writes: the plant and g-function database paths.</summary>
    Public Sub WriteInstallerKeys(plantDb As String, gfuncDb As String)
        Using key = Registry.CurrentUser.CreateSubKey("Software\EDSL\TasManager\Directories")
            key.SetValue("PlantDB", plantDb)
            key.SetValue("GFuncDB", gfuncDb)
            key.SetValue("Databases", Path.GetDirectoryName(plantDb))
        End Using
    End Sub

    Public Const ZoneGuid As String = "{5B1E2C7A-0000-4000-8000-000000000001}"

    ''' <summary>A building with one zone whose internal condition sets 24/20 degC limits (thermostat profiles 1, 2) and 0.3 radiant emitters.</summary>
    Public Function MakeBuilding(tbdPath As String) As String
        Dim doc As New TBD.TBDDocument()
        doc.create(tbdPath)
        Dim ic = doc.Building.AddIC(Nothing)
        ic.name = "Office"
        ic.GetThermostat().GetProfile(1).value = 24
        ic.GetThermostat().GetProfile(2).value = 20
        ic.GetHeatingEmitter().radiantProportion = 0.3
        ic.GetCoolingEmitter().radiantProportion = 0.3
        Dim z = doc.Building.AddZone()
        z.name = "Office 1"
        z.GUID = ZoneGuid
        z.AssignIC(ic, True)
        doc.save()
        Return tbdPath
    End Function

    ''' <summary>A simulated plant room with a boiler, a heat-recovery unit between its two fans and a
    ''' chilled beam on a cooling and a heating group, saved at tpdPath. As 040 exports it: the exchanger's
    ''' ports and the water's specific heat are left as the document gives them.</summary>
    Public Function MakePlant(tpdPath As String, tbdPath As String) As TPD.TPDDoc
        Dim doc As New TPD.TPDDoc()
        doc.Create(tpdPath)
        doc.EnergyCentre.AddTSDData(Path.ChangeExtension(tbdPath, ".tsd"), tbdPath)
        Dim room = doc.EnergyCentre.AddPlantRoom("Plant Room")
        Dim boiler = room.AddComponent(New TPD.BoilerPlant With {.Name = "Boiler"})
        boiler.SetResultsData(1, {1.0F, 2.0F})
        Dim chiller = room.AddComponent(New TPD.CoolingGroup With {.Name = "Chiller loop"})
        Dim cooling = room.AddComponent(New TPD.CoolingGroup With {.Name = "CHW", .DesignDeltaT = 3})
        Dim pipe = room.AddPipe(chiller, 1, cooling, 1)
        pipe.FlowTemperature = 14
        Dim heating = room.AddComponent(New TPD.HeatingGroup With {.Name = "LTHW", .DesignDeltaT = 5})
        Dim hwPipe = room.AddPipe(boiler, 1, heating, 1)
        hwPipe.FlowTemperature = 45

        Dim sys = room.AddSystem("AHU")
        Dim exchanger = sys.AddComponent(New TPD.Exchanger With {.Name = "HR"})
        Dim supply = sys.AddComponent(New TPD.Fan With {.Name = "Supply fan"})
        Dim extract = sys.AddComponent(New TPD.Fan With {.Name = "Extract fan"})
        supply.DesignFlowRate.Value = 0.15
        extract.DesignFlowRate.Value = 0.15
        sys.AddDuct(exchanger, 1, supply, 1)
        sys.AddDuct(extract, 1, exchanger, 2)

        Dim zone = sys.AddComponent(New TPD.SystemZone With {.Name = "Zone"})
        zone.AddZoneLoad("Office 1", ZoneGuid)
        zone.FreshAir.Value = 40
        Dim beam = zone.AddZoneComponent(New TPD.ChilledBeam With {.Name = "Beam"})
        beam.CoolingDuty.Value = 2000
        beam.CoolingDuty.Type = TPD.tpdSizedVariable.tpdSizedVariableValue
        beam.HeatingDuty.Value = 1000
        beam.SetGroup(cooling)
        beam.SetGroup(heating)
        doc.Save()
        Return doc
    End Function

    Private ReadOnly closing As New HashSet(Of Form)

    ''' <summary>Closes every message box the plug-in shows and keeps its text (Mono's message box form).</summary>
    Public Sub CloseMessageBoxes(messages As List(Of String))
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If f.GetType().Name <> "MessageBoxForm" OrElse Not f.Visible Then Continue For
            SyncLock closing
                If Not closing.Add(f) Then Continue For
            End SyncLock
            Dim text = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
            SyncLock messages
                messages.Add(If(text Is Nothing, f.Text, CStr(text.GetValue(f))))
            End SyncLock
            If f.InvokeRequired Then f.BeginInvoke(New MethodInvoker(AddressOf f.Close)) Else f.Close()
        Next
    End Sub

    ''' <summary>Runs a modal start while a UI timer calls step until it returns True (or 60 s pass).</summary>
    Public Sub Drive(start As Action, [step] As Func(Of List(Of String), Boolean), messages As List(Of String))
        ' The plug-in runs on the host's UI thread: its background worker reports back through that thread.
        Threading.SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext())
        Dim busy = False
        Dim started = DateTime.Now
        Using t As New Timer With {.Interval = 100}
            AddHandler t.Tick,
                Sub()
                    CloseMessageBoxes(messages)
                    If busy Then Return
                    busy = True
                    Try
                        If [step](messages) OrElse (DateTime.Now - started).TotalSeconds > 60 Then
                            t.Stop()
                        End If
                    Finally
                        busy = False
                    End Try
                End Sub
            t.Start()
            ' Message boxes shown from the plug-in's worker thread run their own loop there.
            Using closer As New Threading.Timer(Sub(state) CloseMessageBoxes(messages), Nothing, 200, 200)
                start()
            End Using
        End Using
    End Sub

    Public Function OpenForm(Of T As Form)() As T
        Return Application.OpenForms.OfType(Of T)().FirstOrDefault()
    End Function

    ''' <summary>Drags the database row whose node matches source onto the component row whose node matches
    ''' target, as the mouse would: the source row is selected, the drop lands on the target row.</summary>
    Public Sub DragOnto(sourceTree As TreeViewAdv, source As Func(Of Object, Boolean), targetTree As TreeViewAdv, target As Func(Of Object, Boolean))
        sourceTree.ExpandAll()
        sourceTree.ClearSelection()
        Dim dragged = sourceTree.AllNodes.First(Function(n) source(n.Tag))
        dragged.IsSelected = True
        targetTree.ExpandAll()
        targetTree.Refresh()
        Dim goal = targetTree.AllNodes.First(Function(n) target(n.Tag))
        Dim at As Point = Nothing
        For y = 0 To targetTree.Height Step 2
            If targetTree.GetNodeAt(New Point(20, y)) Is goal Then
                at = New Point(20, y + 1)
                Exit For
            End If
        Next
        Dim screen = targetTree.PointToScreen(at)
        Dim data As New DataObject(sourceTree.SelectedNodes)
        Dim args As New DragEventArgs(data, 0, screen.X, screen.Y, DragDropEffects.All, DragDropEffects.Move)
        Dim onDrop = GetType(Control).GetMethod("OnDragDrop", BindingFlags.NonPublic Or BindingFlags.Instance)
        onDrop.Invoke(targetTree, New Object() {args})
    End Sub
End Module

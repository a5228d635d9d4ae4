Imports System.Reflection
Imports DrameTec

' one explorer at a time: the forms of two test classes on two threads upset the display libraries
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Makes input TBDs and setup files with the stand-ins' and the library's own API, and drives the plug-in's
''' explorer as a user would: message boxes are answered by their text, a file dialog gets a file name.
''' </summary>
Module Harness
    Public ReadOnly Office As String = "{0FF1CE00-0000-0000-0000-000000000001}"
    Public ReadOnly Store As String = "{5704E000-0000-0000-0000-000000000002}"
    Public Const WindowArea As Single = 5
    ''' <summary>floor 50 + roof 50 + four walls of 30 (+ the window in the office)</summary>
    Public Const OpaqueArea As Single = 220

    Function TempPath(ext As String) As String
        Return IO.Path.Combine(IO.Path.GetTempPath(), "drametec_" & Guid.NewGuid().ToString("N") & ext)
    End Function

    ''' <summary>Two zones with a roof each: "Office" with a window, "Store" with a daylight factor of 2.</summary>
    Function MakeTbd(path As String, Optional withWeather As Boolean = True, Optional withZones As Boolean = True) As TBD.TBDDocument
        Dim doc As New TBD.TBDDocument()
        doc.create(path)
        Dim b As TBD.Building = doc.Building
        If withWeather Then
            Dim wy = b.AddWeatherYear()
            wy.SetAnnualParameter(Enumerable.Repeat(400.0F, 8760).ToArray(), 2)
            wy.SetAnnualParameter(Enumerable.Repeat(100.0F, 8760).ToArray(), 3)
        End If
        Dim opaque = b.AddConstruction(Nothing)
        opaque.name = "Wall"
        opaque.AddMaterial().width = 0.1
        Dim wall = b.AddBuildingElement()
        wall.name = "Wall"
        wall.AssignConstruction(opaque)
        Dim glass = b.AddConstruction(Nothing)
        glass.name = "Glass"
        glass.type = TBD.ConstructionTypes.tcdTransparentConstruction
        With glass.AddMaterial()
            .type = 3
            .width = 0.006
            .lightTransmittance = 0.8
            .solarTransmittance = 0.7
        End With
        Dim win = b.AddBuildingElement()
        win.name = "Window"
        win.AssignConstruction(glass)
        If withZones Then
            AddZone(b, Office, "Office", wall, win)
            AddZone(b, Store, "Store", wall, Nothing).daylightFactor = 2
        End If
        doc.save()
        Return doc
    End Function

    Private Function AddZone(b As TBD.Building, guid As String, name As String, wall As TBD.buildingElement, win As TBD.buildingElement) As TBD.zone
        Dim z = b.AddZone()
        z.GUID = guid
        z.name = name
        z.description = name & " zone"
        z.floorArea = 50
        z.volume = 150
        z.length = 10
        AddSurface(z, wall, 180, 0, 50, 0)
        AddSurface(z, wall, 0, 0, 50, 3)
        For o = 0 To 270 Step 90
            AddSurface(z, wall, 90, o, 30, 1.5)
        Next
        If win IsNot Nothing Then AddSurface(z, win, 90, 180, WindowArea, 1.5)
        Return z
    End Function

    Private Sub AddSurface(z As TBD.zone, be As TBD.buildingElement, inclination As Single, orientation As Single, area As Single, altitude As Single)
        Dim s = z.AddSurface()
        s.buildingElement = be
        s.inclination = inclination
        s.orientation = orientation
        s.area = area
        s.altitude = altitude
    End Sub

    ''' <summary>The setup file beside a TBD, made with the library, holding one airscoop "A1" and one sunscoop
    ''' "S1" (defaults as the explorer adds them) and the given associations (zone GUID, scoop name).</summary>
    Function MakeSetup(tbdPath As String, ParamArray links As String()()) As String
        Dim pas As String = IO.Path.ChangeExtension(tbdPath, ".pas")
        Dim data As New TasScoopLib.TasScoopData()
        data.NewProject(pas)
        Dim d = data.Document
        Dim a As New TasScoopLib.Airscoop With {.AirscoopGUID = "air-1", .AirscoopName = "A1", .Height = 1, .Model = 0, .Porting = 0}
        For i = 0 To 7
            a.Favourable(i) = True
        Next
        d.AirscoopCollection.Add(a)
        d.SunscoopCollection.Add(New TasScoopLib.Sunscoop With {.SunscoopGUID = "sun-1", .SunscoopName = "S1", .Length = 1, .BendAngle = 15, .CleanlinessFactor = 1})
        For Each l In links
            Dim zoneName As String = If(l(0) = Office, "Office", "Store")
            If l(1) = "A1" Then d.AddAirAssociation(l(0), zoneName, "air-1", "A1") Else d.AddSunAssociation(l(0), zoneName, "sun-1", "S1")
        Next
        data.Save()
        data.Close()
        Return pas
    End Function

    Function OpenSetup(pas As String) As TasScoopLib.ScoopDocument
        Dim data As New TasScoopLib.TasScoopData()
        data.Open(pas)
        Dim d = data.Document
        data.Close()
        Return d
    End Function

    Function OpenTbd(path As String) As TBD.Building
        Dim doc As New TBD.TBDDocument()
        Assert.True(doc.open(path))
        Return doc.Building
    End Function

    Function Zones(b As TBD.Building) As List(Of TBD.zone)
        Dim r As New List(Of TBD.zone)
        Dim i = 0
        Do While b.GetZone(i) IsNot Nothing
            r.Add(b.GetZone(i))
            i += 1
        Loop
        Return r
    End Function

    ''' <summary>The plug-in's start as the host calls it.</summary>
    Function RunPlugin(doc As TBD.TBDDocument, path As String, act As Action(Of frmExplorer), Optional answer As Func(Of String, MsgBoxResult) = Nothing, Optional fileName As String = Nothing) As List(Of String)
        Return RunUi(Sub()
                         Dim app As New JalritecApp()
                         app.SetPointer(doc)
                         app.RunDrameTec(path)
                     End Sub, act, answer, fileName)
    End Function

    Private ReadOnly Errors As New List(Of Exception)

    ''' <summary>
    ''' Runs start; once the explorer has loaded its TBD, act runs on it and the explorer is closed after.
    ''' Every message box is answered by answer (OK / No when it gives nothing) and its text collected; a file
    ''' dialog gets fileName. An exception in a handler fails the run.
    ''' </summary>
    Function RunUi(start As Action, act As Action(Of frmExplorer), Optional answer As Func(Of String, MsgBoxResult) = Nothing, Optional fileName As String = Nothing) As List(Of String)
        Dim messages As New List(Of String)
        Dim done As Boolean = False
        Static hooked As Boolean
        If Not hooked Then
            hooked = True
            AddHandler Application.ThreadException, Sub(s, e) Errors.Add(e.Exception)
        End If
        Errors.Clear()
        ' a fresh host process: the module's run state as it starts
        DrameTec.modMain.numErrors = 0
        DrameTec.modMain.myErrorCol.Clear()
        DrameTec.modMain.AirAdded = False
        DrameTec.modMain.SunAdded = False
        Dim deadline As Date = Now.AddSeconds(60)
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick,
            Sub()
                If Now > deadline Then
                    ' a run that never gets its explorer up or never ends fails instead of hanging the test run
                    Errors.Add(New TimeoutException("the explorer did not finish"))
                    deadline = Date.MaxValue
                    For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                        f.Close()
                    Next
                End If
                For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                    If f.GetType().Name.Contains("MessageBox") Then
                        Dim text = CStr(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f))
                        messages.Add(text)
                        Dim r As MsgBoxResult = If(answer Is Nothing, 0, answer(text))
                        f.DialogResult = If(r = 0, If(HasButton(f, DialogResult.OK), DialogResult.OK, DialogResult.No), CType(r, DialogResult))
                        f.Close()
                    ElseIf FileDialogOf(f) IsNot Nothing Then
                        ' typed into the dialog's file name box and accepted with its button
                        Dim fd = FileDialogOf(f)
                        CType(GetType(FileDialog).GetField("fileNameComboBox", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(fd), ComboBox).Text = fileName
                        CType(GetType(FileDialog).GetField("openSaveButton", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(fd), Button).PerformClick()
                    End If
                Next
                Dim main As frmExplorer = Application.OpenForms.OfType(Of frmExplorer)().FirstOrDefault()
                If Not done AndAlso main IsNot Nothing AndAlso main.Visible AndAlso main.ToolStripTBDTextBox.Text <> "" Then
                    done = True
                    ' outside the tick, so that the timer goes on answering the dialogs the action opens
                    main.BeginInvoke(Sub()
                                         act(main)
                                         If main.Visible Then main.Close()
                                     End Sub)
                End If
            End Sub
        timer.Start()
        start()
        timer.Stop()
        ' the error report only hides itself when closed
        For Each f In Application.OpenForms.Cast(Of Form)().ToList()
            f.Dispose()
        Next
        If Errors.Count > 0 Then Throw New Exception("handler failed", Errors(0))
        Return messages
    End Function

    Private Function HasButton(f As Form, r As DialogResult) As Boolean
        Return AllControls(f).OfType(Of Button)().Any(Function(b) b.DialogResult = r)
    End Function

    Private Function AllControls(c As Control) As IEnumerable(Of Control)
        Return c.Controls.Cast(Of Control)().SelectMany(Function(x) {x}.Concat(AllControls(x)))
    End Function

    Private Function FileDialogOf(f As Form) As FileDialog
        Dim t As Type = f.GetType()
        Do While t IsNot Nothing AndAlso t IsNot GetType(Form)
            For Each fi In t.GetFields(BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance)
                Dim d = TryCast(fi.GetValue(f), FileDialog)
                If d IsNot Nothing Then Return d
            Next
            t = t.BaseType
        Loop
        Return Nothing
    End Function

    ''' <summary>Drops a tree node of the explorer on the zone panel's airscoop or sunscoop list, as a drag does.</summary>
    Sub DropOnZone(f As frmExplorer, node As TreeNode, list As String)
        Dim args As New DragEventArgs(New DataObject(node), 0, 0, 0, DragDropEffects.Link, DragDropEffects.Link)
        GetType(ctlZone).GetMethod(list & "_DragDrop", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f.ZoneControl, {f.ZoneControl, args})
    End Sub

    Function Node(f As frmExplorer, root As String, text As String) As TreeNode
        Return f.TreeView.Nodes(root).Nodes.Cast(Of TreeNode)().First(Function(n) n.Text = text)
    End Function
End Module

Imports System.Reflection

''' <summary>What the tests make for themselves (a building, its results file, the host's plant document) and
''' a hand on the wizard's pages and dialogs.</summary>
Module Harness

    Public Const ZoneGuid1 As String = "{7A0E0C11-0000-4000-8000-000000000001}"
    Public Const ZoneGuid2 As String = "{7A0E0C11-0000-4000-8000-000000000002}"

    Public Function NewFolder() As String
        Dim dir = Path.Combine(Path.GetTempPath(), "tpdx-tests", Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Return dir
    End Function

    ''' <summary>A building of two zones ("Office", "Store"; the office in group "Floor 1" with an internal
    ''' condition that sets 24/20 degC), one surface output spec over the office's wall, heating day "Winter"
    ''' and cooling day "Summer"; and its results file naming it.</summary>
    Public Function MakeResults(dir As String) As String
        Dim tbdPath = Path.Combine(dir, "building.tbd")
        Dim doc As New TBD.TBDDocument()
        doc.create(tbdPath)
        Dim ic = doc.Building.AddIC(Nothing)
        ic.name = "Office"
        ic.GetThermostat().GetProfile(1).value = 24
        ic.GetThermostat().GetProfile(2).value = 20
        Dim office = doc.Building.AddZone()
        office.name = "Office" : office.GUID = ZoneGuid1 : office.volume = 300 : office.floorArea = 100
        office.AssignIC(ic, True)
        office.output = -1 ' a COM true: the zone writes surface output
        Dim store = doc.Building.AddZone()
        store.name = "Store" : store.GUID = ZoneGuid2 : store.volume = 60 : store.floorArea = 20
        Dim grp = doc.Building.AddZoneGroup()
        grp.name = "Floor 1"
        grp.InsertZone(office)
        Dim wall = office.AddSurface()
        wall.number = 1 : wall.area = 12
        Dim spec = doc.Building.AddSurfaceOutputSpec()
        spec.solarGain = -1
        spec.AddSurface(wall)
        doc.Building.AddHeatingDesignDay().name = "Winter"
        doc.Building.AddCoolingDesignDay().name = "Summer"
        doc.save()

        Dim tsdPath = Path.Combine(dir, "results.tsd")
        Dim tsd As New TSD.TSDDocument()
        tsd.create(tsdPath)
        tsd.SimulationData.buildingPath = tbdPath
        tsd.SimulationData.GetBuildingData().AddZoneData("Office", ZoneGuid1, 100)
        tsd.SimulationData.GetBuildingData().AddZoneData("Store", ZoneGuid2, 20)
        tsd.save()
        Return tsdPath
    End Function

    ''' <summary>A saved project naming its plant document, results file and building (as the wizard leaves it).</summary>
    Public Sub MakeProject(tpdxPath As String, tpdPath As String, tsdPath As String, tbdPath As String)
        TPDx.NewProject(tpdxPath)
        TPDx.TheProject.TPDFilePath = tpdPath
        TPDx.TheProject.TSDs.Add(tsdPath)
        TPDx.TheProject.TBDFilePaths.Add(tbdPath)
        TPDx.TheProject.Zones.Add(New TPDx.Zone("Office", 300, 100) With {.GUID = ZoneGuid1})
        TPDx.SaveProject()
        TPDx.CloseProject()
    End Sub

    Private ReadOnly closing As New HashSet(Of Form)

    ''' <summary>Buttons ("OK", "Yes" ...) to press on the next message boxes, in turn; the others are closed.</summary>
    Public ReadOnly Answers As New Queue(Of String)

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
            Dim answer As String = Nothing
            SyncLock Answers
                If Answers.Count > 0 Then answer = Answers.Dequeue()
            End SyncLock
            Dim press As MethodInvoker = AddressOf f.Close
            If answer IsNot Nothing Then
                Dim btn = f.Controls.OfType(Of Button)().First(Function(b) b.Text.Replace("&", "") = answer)
                press = AddressOf btn.PerformClick
            End If
            If f.InvokeRequired Then f.BeginInvoke(press) Else press()
        Next
    End Sub

    ''' <summary>Runs a modal start while a UI timer calls step until it returns True (or 60 s pass).</summary>
    Public Sub Drive(start As Action, [step] As Func(Of List(Of String), Boolean), messages As List(Of String))
        ' The plug-in runs on the host's UI thread: its background workers report back through that thread.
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
                        If [step](messages) Then
                            t.Stop()
                        ElseIf (DateTime.Now - started).TotalSeconds > 60 Then
                            ' stuck: close what is open so that the modal start returns and the test fails
                            t.Stop()
                            For Each f In Application.OpenForms.Cast(Of Form)().Reverse().ToList()
                                f.Close()
                            Next
                        End If
                    Finally
                        busy = False
                    End Try
                End Sub
            t.Start()
            Using closer As New Threading.Timer(Sub(state) CloseMessageBoxes(messages), Nothing, 200, 200)
                start()
            End Using
        End Using
    End Sub

    Public Function OpenForm(Of T As Form)() As T
        Return Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(f) f.Visible)
    End Function

    ''' <summary>The visible file dialog of dlg, if it is showing.</summary>
    Public Function IsShowing(dlg As FileDialog) As Boolean
        Dim f = TryCast(GetField(dlg, "form"), Form)
        Return f IsNot Nothing AndAlso f.Visible
    End Function

    ''' <summary>Answers a file dialog with fileName, as a user typing it and pressing Open/Save.</summary>
    Public Sub AnswerFileDialog(dlg As FileDialog, fileName As String)
        CType(GetField(dlg, "fileNameComboBox"), ComboBox).Text = fileName
        CType(GetField(dlg, "openSaveButton"), Button).PerformClick()
    End Sub

    ''' <summary>Presses Next after the timer tick returns, so that a dialog it opens is answered by later ticks.</summary>
    Public Sub NextLater(host As TPDx.frmHost)
        host.BeginInvoke(New MethodInvoker(AddressOf Wizard(host).PerformNext))
    End Sub

    Public Function Wizard(host As TPDx.frmHost) As EDSL.Controls.Wizard.WizardForm
        Return CType(GetField(host, "_WizardForm1"), EDSL.Controls.Wizard.WizardForm)
    End Function

    Public Function GetField(target As Object, name As String) As Object
        Dim t As Type = target.GetType()
        While t IsNot Nothing
            Dim fi As FieldInfo = t.GetField(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public)
            If fi IsNot Nothing Then Return fi.GetValue(target)
            t = t.BaseType
        End While
        Throw New MissingFieldException(target.GetType().Name, name)
    End Function

    Public Function CallPrivate(target As Object, name As String, ParamArray args As Object()) As Object
        Return target.GetType().GetMethod(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).Invoke(target, args)
    End Function
End Module

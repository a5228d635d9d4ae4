Imports System.Reflection

''' <summary>Input made with the stand-ins' own API, and the host's part: the plug-in's modal wizard driven as a user would.</summary>
Module TestData

    Function NewDir() As String
        Dim d = Path.Combine(Path.GetTempPath(), "tpdx2021_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(d)
        Return d
    End Function

    ''' <summary>A building (two zones, the office in group "Floor 1", a heating and a cooling design day) and its results file b.tsd; returns the TSD path.</summary>
    Function MakeTsd(dir As String) As String
        Dim tbdPath = Path.Combine(dir, "b.tbd")
        Dim tbd As New TBD.TBDDocument()
        tbd.create(tbdPath)
        Dim tsd As New TSD.TSDDocument()
        Dim tsdPath = Path.Combine(dir, "b.tsd")
        tsd.create(tsdPath)
        tsd.SimulationData.buildingPath = tbdPath
        For Each zoneName In {"Office", "Hall"}
            Dim z = tbd.Building.AddZone()
            z.name = zoneName
            z.floorArea = 20
            z.volume = 60
            tsd.SimulationData.GetBuildingData().AddZoneData(zoneName, z.GUID, 20)
        Next
        Dim floor = tbd.Building.AddZoneGroup()
        floor.name = "Floor 1"
        floor.InsertZone(tbd.Building.GetZone(0))
        tbd.Building.AddHeatingDesignDay().name = "Winter"
        tbd.Building.AddCoolingDesignDay().name = "Summer"
        tbd.save()
        tbd.close()
        tsd.save()
        Return tsdPath
    End Function

    Function MakeTpd(dir As String) As TPD.TPDDoc
        Dim doc As New TPD.TPDDocClass()
        doc.Create(Path.Combine(dir, "host.tpd"))
        doc.Save()
        Return doc
    End Function

    Function Field(Of T)(target As Object, name As String) As T
        Return CType(target.GetType().GetField(name, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.IgnoreCase).GetValue(target), T)
    End Function

    Function Wizard(host As TPDx2021.frmHost) As EDSL.Controls.Wizard.WizardForm
        Return Field(Of EDSL.Controls.Wizard.WizardForm)(host, "_WizardForm1")
    End Function

    ''' <summary>Closes every message box (keeping its text) and answers a file dialog with Open (the step that opens it set its FileName first).</summary>
    Sub AnswerDialogs(messages As List(Of String))
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If Not f.Visible Then Continue For
            If f.GetType().Name = "MessageBoxForm" Then
                Dim text = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                messages.Add(If(text Is Nothing, f.Text, CStr(text.GetValue(f))))
                f.DialogResult = DialogResult.OK
                f.Close()
            ElseIf f.GetType().Name = "DialogForm" Then
                ' Mono's file dialog takes its file (already set in FileName) only through its own Open/Save button
                AllControls(f).OfType(Of Button)().First(Function(b) b.Text = "Open" OrElse b.Text = "Save").PerformClick()
            End If
        Next
    End Sub

    Function AllControls(c As Control) As IEnumerable(Of Control)
        Return c.Controls.Cast(Of Control)().SelectMany(Function(x) {x}.Concat(AllControls(x)))
    End Function

    ''' <summary>The host's part: SetPointer then Launch (modal). A UI timer answers the dialogs and runs the
    ''' steps in turn once the wizard is up; each step returns True when done (it is tried again on the next tick
    ''' until then). The wizard is closed after the last step, or after 60 s.</summary>
    Function RunWizard(doc As TPD.TPDDoc, docPath As String, ParamArray steps As Func(Of TPDx2021.frmHost, Boolean)()) As List(Of String)
        Threading.SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext())
        Dim messages As New List(Of String)
        Dim host As New TPDx2021.frmHost()
        Dim index = 0, busy = False
        Dim started = DateTime.Now
        ' Mono fires no timer's tick again while it runs: dialogs a step opens are answered by a second timer.
        Using t As New Timer With {.Interval = 100}, answer As New Timer With {.Interval = 100}
            AddHandler answer.Tick, Sub() AnswerDialogs(messages)
            AddHandler t.Tick,
                Sub()
                    If busy OrElse Not host.Visible Then Return
                    busy = True
                    Try
                        If index < steps.Length AndAlso steps(index)(host) Then index += 1
                        If index >= steps.Length OrElse (DateTime.Now - started).TotalSeconds > 60 Then
                            t.Stop()
                            If host.Visible Then host.Close()
                        End If
                    Finally
                        busy = False
                    End Try
                End Sub
            t.Start()
            answer.Start()
            host.SetPointer(doc, docPath)
            host.Launch()
        End Using
        Return messages
    End Function

    ''' <summary>A project in the 2013 layout (root TPDx, version 1, classes under the TPDx. prefix and their 2013 names),
    ''' zipped as the "database" entry. 005 writes only .tpdx2021; 040's 2013 writer needs its own project store.</summary>
    Function MakeTpdx2013(dir As String) As String
        Dim xml = "<?xml version=""1.0"" encoding=""UTF-8""?>" & vbCrLf &
            "<TPDx>" & vbCrLf &
            "  <Version>1</Version>" & vbCrLf &
            "  <Project Name=""Old"" Description="""" HasSimulated=""false"" TPDPath="""" TBD="""" ProjectDirectory="""">" & vbCrLf &
            "    <ZoneGroups />" & vbCrLf &
            "    <Zones>" & vbCrLf &
            "      <Zone Name=""Office"" GUID=""{A}"" Area=""20"" Volume=""60"" ShowZone=""true"" UpperLimit=""150"" LowerLimit=""-50"">" & vbCrLf &
            "        <ZoneGroups />" & vbCrLf &
            "      </Zone>" & vbCrLf &
            "    </Zones>" & vbCrLf &
            "    <Surfaces />" & vbCrLf &
            "    <Plantroom>" & vbCrLf &
            "      <FuelSources>" & vbCrLf &
            "        <FuelSource Name=""Gas"" GUID=""{F}"" Description="""" PowerFactorCorrection=""1"" CO2Factor=""0.2"" Type=""4"" IsElectric=""false"" AlreadyExported=""false"" CustomFuelSource=""false"" ExportGUID="""" />" & vbCrLf &
            "      </FuelSources>" & vbCrLf &
            "      <DesignConditions />" & vbCrLf &
            "      <Renewables />" & vbCrLf &
            "      <ElecGroups />" & vbCrLf &
            "      <HeatGroups />" & vbCrLf &
            "      <CoolGroups />" & vbCrLf &
            "      <DHWGroups />" & vbCrLf &
            "      <RefGroups />" & vbCrLf &
            "      <FuelGroups />" & vbCrLf &
            "      <Circuits />" & vbCrLf &
            "    </Plantroom>" & vbCrLf &
            "    <Systems />" & vbCrLf &
            "    <TBDses />" & vbCrLf &
            "    <TSDses />" & vbCrLf &
            "  </Project>" & vbCrLf &
            "</TPDx>"
        Dim oldPath = Path.Combine(dir, "old.tpdx2013")
        Using zip As New Ionic.Zip.ZipFile()
            zip.AddEntry("database", xml)
            zip.Save(oldPath)
        End Using
        Return oldPath
    End Function

    ''' <summary>Shows the form modally as the circuit pages do; the timer answers dialogs and runs act once it is up.</summary>
    Function RunModal(form As Form, act As Action(Of Form)) As List(Of String)
        Dim messages As New List(Of String)
        Dim done = False
        Using t As New Timer With {.Interval = 100}, answer As New Timer With {.Interval = 100}
            AddHandler answer.Tick, Sub() AnswerDialogs(messages)
            AddHandler t.Tick,
                Sub()
                    If done OrElse Not form.Visible Then Return
                    done = True
                    t.Stop()
                    act(form)
                End Sub
            t.Start()
            answer.Start()
            form.ShowDialog()
        End Using
        Return messages
    End Function

    ''' <summary>Drops the source tree's selected rows on the target tree, on the row onto (its middle) or, without one, on empty space.</summary>
    Sub DropOn(target As EDSL.Controls.Tree.TreeViewAdv, source As EDSL.Controls.Tree.TreeViewAdv, Optional onto As EDSL.Controls.Tree.TreeNodeAdv = Nothing)
        Dim flags = BindingFlags.NonPublic Or BindingFlags.Instance
        Dim pt As New Drawing.Point(-5000, -5000)
        If onto IsNot Nothing Then
            Dim row As Drawing.Rectangle = target.GetType().GetMethod("GetRowBounds", flags).Invoke(target, {target.GetType().GetMethod("RowIndexOf", flags).Invoke(target, {onto})})
            pt = target.PointToScreen(New Drawing.Point(row.X + 40, row.Y + row.Height \ 2))
        End If
        Dim args As New DragEventArgs(New DataObject(source.SelectedNodes), 0, pt.X, pt.Y, DragDropEffects.All, DragDropEffects.Move)
        GetType(Control).GetMethod("OnDragDrop", flags).Invoke(target, {args})
    End Sub

    Sub Click(target As Object, buttonName As String)
        Field(Of Button)(target, "_" & buttonName).PerformClick()
    End Sub
End Module

Imports System.Reflection
Imports EDSL.Controls.Tree
Imports PMV_PPD

''' <summary>Makes results documents with the TSD stand-in's own API and drives Form1 as a user would:
''' its handlers are called, its file dialogs answered and its messages closed by a timer.</summary>
Friend Module Harness

    Friend Const Flags As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance

    Friend Function NewDir() As String
        Return Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "pmvppd-" & Guid.NewGuid().ToString("N"))).FullName
    End Function

    Friend Function Hours(v As Single, Optional n As Integer = 48) As Single()
        Return Enumerable.Repeat(v, n).ToArray()
    End Function

    ''' <summary>A two-day results file: zones "Office 2" and "Office 10" in group "Offices" (22 °C air and
    ''' radiant, 60 % RH, occupied every hour) and "Store" in no group (never occupied).</summary>
    Friend Function MakeTsd(dir As String, Optional secondName As String = "Office 10") As String
        Dim file = Path.Combine(dir, "model.tsd")
        Dim doc As New TSD.TSDDocumentClass
        doc.create(file)
        Dim sim = doc.SimulationData
        sim.firstDay = 1
        sim.lastDay = 2
        Dim grp = sim.AddZoneDataGroup("Offices")
        For Each z In {sim.GetBuildingData.AddZoneData("Office 2", "g-2", 20.0F),
                       sim.GetBuildingData.AddZoneData(secondName, "g-10", 30.0F)}
            z.SetHourlyZoneResult(1, Hours(22))
            z.SetHourlyZoneResult(2, Hours(22))
            z.SetHourlyZoneResult(17, Hours(60))
            z.SetHourlyZoneResult(14, Hours(1))
            grp.AddZoneData(z)
        Next
        Dim store = sim.GetBuildingData.AddZoneData("Store", "g-s", 5.0F)
        store.SetHourlyZoneResult(1, Hours(15))
        store.SetHourlyZoneResult(2, Hours(15))
        store.SetHourlyZoneResult(17, Hours(50))
        store.SetHourlyZoneResult(14, Hours(0))
        doc.save()
        doc.close()
        ' the host keeps its current project folder here; the program's file dialogs start in it
        Using key = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\EDSL\TasManager\CurrentProject")
            key.SetValue("Path", dir)
        End Using
        Return file
    End Function

    Friend Function Ctl(Of T As Control)(form As Form, name As String) As T
        Return CType(form.Controls.Find(name, True).Single(), T)
    End Function

    Friend Function Field(form As Form1, name As String) As Object
        Dim p = GetType(Form1).GetProperty(name, Flags)
        If p IsNot Nothing Then Return p.GetValue(form)
        Return GetType(Form1).GetField(name, Flags).GetValue(form)
    End Function

    ''' <summary>Calls a handler or method of the form while a timer answers its dialogs: a file dialog gets
    ''' fileName typed and accepted (Nothing: cancelled); any other window is a message, whose title and text
    ''' are added to messages, and closed.</summary>
    Friend Sub Run(form As Form1, method As String, args As Object(), Optional fileName As String = Nothing,
                   Optional messages As List(Of String) = Nothing)
        Dim timer As New Timer With {.Interval = 150}
        AddHandler timer.Tick,
            Sub()
                For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                    If f Is form OrElse Not f.Visible Then Continue For
                    Dim combo = AllControls(f).OfType(Of ComboBox)().FirstOrDefault(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown)
                    If combo IsNot Nothing AndAlso f.AcceptButton IsNot Nothing Then
                        If fileName Is Nothing Then
                            f.CancelButton.PerformClick()
                        Else
                            combo.Text = fileName
                            f.AcceptButton.PerformClick()
                        End If
                    Else
                        If messages IsNot Nothing Then messages.Add(f.Text & ": " & String.Join(" ", AllControls(f).Select(Function(c) c.Text)))
                        f.Close()
                    End If
                Next
            End Sub
        timer.Start()
        Try
            GetType(Form1).GetMethod(method, Flags).Invoke(form, args)
            ' a calculation runs on the background worker: wait for it, letting its events reach the form
            Dim bw = CType(Field(form, "bw1"), ComponentModel.BackgroundWorker)
            Dim until = DateTime.Now.AddSeconds(60)
            Do While bw IsNot Nothing AndAlso bw.IsBusy AndAlso DateTime.Now < until
                Application.DoEvents()
                Threading.Thread.Sleep(10)
            Loop
            For i = 1 To 20
                Application.DoEvents()
                Threading.Thread.Sleep(10)
            Next
        Finally
            timer.Stop()
        End Try
    End Sub

    ''' <summary>Runs the program from its start (its application framework) to its shutdown: onShown works on
    ''' its window once it is shown and painted, then the window is closed. The window is watched from a
    ''' thread-pool timer, so nothing of the windowing is set up before the program's start sets its look.</summary>
    Friend Sub Start(onShown As Action(Of Form1))
        Dim failure As Exception = Nothing
        Dim seen As Integer = 0
        Using poll As New Threading.Timer(
            Sub(state)
                Dim shown = Application.OpenForms.OfType(Of Form1)().FirstOrDefault(Function(f) f.Visible)
                If shown Is Nothing OrElse Threading.Interlocked.Exchange(seen, 1) = 1 Then Return
                shown.BeginInvoke(New MethodInvoker(
                    Sub()
                        For i = 1 To 20
                            Application.DoEvents()
                            Threading.Thread.Sleep(10)
                        Next
                        Try
                            onShown(shown)
                        Catch ex As Exception
                            failure = ex
                        End Try
                        shown.Close()
                    End Sub))
            End Sub, Nothing, 300, 300)
            GetType(Form1).Assembly.EntryPoint.Invoke(Nothing, {New String() {}})
        End Using
        If failure IsNot Nothing Then Throw New Exception("the program's window failed", failure)
    End Sub

    ''' <summary>Runs work in an application domain of its own, as in a new process of the program: the look
    ''' that the windowing takes at its first window is the program's. Returns what work stored as "result".</summary>
    Friend Function Apart(work As CrossAppDomainDelegate) As Object
        Dim domain = AppDomain.CreateDomain("PMVPPD", Nothing, AppDomain.CurrentDomain.SetupInformation)
        Try
            domain.DoCallBack(work)
            Return domain.GetData("result")
        Finally
            AppDomain.Unload(domain)
        End Try
    End Function

    Friend Function AllControls(c As Control) As IEnumerable(Of Control)
        Return c.Controls.Cast(Of Control)().SelectMany(Function(x) {x}.Concat(AllControls(x)))
    End Function

    ''' <summary>Opens the results file through the form's Open button.</summary>
    Friend Sub Open(form As Form1, tsdFile As String, Optional messages As List(Of String) = Nothing)
        Run(form, "btnOpenFileDialog_Click", {Nothing, EventArgs.Empty}, Path.GetFileName(tsdFile), messages)
    End Sub

    ''' <summary>Selects the nodes of a tree whose text is one of names, then drops them on the other tree.</summary>
    Friend Sub Drag(form As Form1, fromTree As String, toTree As String, ParamArray names As String())
        Dim tree = CType(Field(form, fromTree), TreeViewAdv)
        tree.ClearSelection()
        For Each n In tree.AllNodes.Where(Function(x) names.Contains(CType(x.Tag, Node).Text)).ToList()
            n.IsSelected = True
        Next
        GetType(Form1).GetMethod(toTree & "_DragDrop", Flags).Invoke(form, {Nothing, Nothing})
    End Sub

    ''' <summary>The tree's nodes as "parent/child" text paths.</summary>
    Friend Function Paths(form As Form1, tree As String) As String()
        Return CType(Field(form, tree), TreeViewAdv).AllNodes.Select(
            Function(n) String.Join("/", Ancestry(n).Select(Function(a) CType(a.Tag, Node).Text))).ToArray()
    End Function

    Private Function Ancestry(n As TreeNodeAdv) As IEnumerable(Of TreeNodeAdv)
        Dim list As New List(Of TreeNodeAdv)
        Do While n IsNot Nothing AndAlso n.Tag IsNot Nothing
            list.Insert(0, n)
            n = n.Parent
        Loop
        Return list
    End Function
End Module

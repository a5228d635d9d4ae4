' frmMain keeps its project in a shared field: the tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>Drives frmMain as a user would: its handlers are called, its file dialogs answered and its messages
''' closed by a timer.</summary>
Friend Module Harness

    Friend Const Flags As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance

    Friend Function Field(Of T)(target As Object, name As String) As T
        Return CType(target.GetType().GetField(name, Flags).GetValue(target), T)
    End Function

    ''' <summary>Calls method on target while a timer answers the windows that open: a file dialog gets fileName
    ''' typed and accepted (Nothing: cancelled); any other window is a message, whose text is added to messages,
    ''' and closed.</summary>
    Friend Sub Drive(target As Object, method As String, args As Object(), Optional fileName As String = Nothing,
                     Optional messages As List(Of String) = Nothing)
        Dim timer As New Timer With {.Interval = 150}
        AddHandler timer.Tick,
            Sub()
                For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                    If f Is target OrElse Not f.Visible Then Continue For
                    Dim combo = AllControls(f).OfType(Of ComboBox)().FirstOrDefault(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown)
                    If combo IsNot Nothing AndAlso f.AcceptButton IsNot Nothing AndAlso f.GetType().Namespace.StartsWith("System.Windows.Forms") Then
                        If fileName Is Nothing Then
                            f.CancelButton.PerformClick()
                        Else
                            combo.Text = fileName
                            f.AcceptButton.PerformClick()
                        End If
                    Else
                        If messages IsNot Nothing Then messages.Add(f.Text & ": " & MessageText(f))
                        f.Close()
                    End If
                Next
            End Sub
        timer.Start()
        ' A worker's completion comes back to this (the forms') thread, as in the program, not to xunit's context.
        Threading.SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext())
        Try
            target.GetType().GetMethod(method, Flags).Invoke(target, args)
            For i = 1 To 20
                Application.DoEvents()
                Threading.Thread.Sleep(10)
            Next
        Finally
            timer.Stop()
        End Try
    End Sub

    ''' <summary>The text of a message window (Mono's message box paints it, keeping it in a field) or of its controls.</summary>
    Friend Function MessageText(f As Form) As String
        Dim field = f.GetType().GetField("msgbox_text", Flags)
        If field IsNot Nothing Then Return CStr(field.GetValue(f))
        Return String.Join(" ", AllControls(f).Select(Function(c) c.Text))
    End Function

    Friend Function AllControls(c As Control) As IEnumerable(Of Control)
        Return c.Controls.Cast(Of Control)().SelectMany(Function(x) {x}.Concat(AllControls(x)))
    End Function

    ''' <summary>Clicks a menu item handler of frmMain.</summary>
    Friend Sub Click(f As Form, handler As String, Optional fileName As String = Nothing, Optional messages As List(Of String) = Nothing)
        Drive(f, handler, {Nothing, EventArgs.Empty}, fileName, messages)
    End Sub

    ''' <summary>The program's own frmMain (My.Forms.frmMain), which the wizard reads its pages and project from.</summary>
    Friend Function MainForm() As UKBRStudio2021.frmMain
        Dim forms = GetType(UKBRStudio2021.frmMain).Assembly.GetType("UKBRStudio2021.My.MyProject").GetProperty("Forms", BindingFlags.Static Or BindingFlags.NonPublic).GetValue(Nothing)
        Return CType(forms.GetType().GetProperty("frmMain").GetValue(forms), UKBRStudio2021.frmMain)
    End Function

    ''' <summary>A new folder under the temp directory.</summary>
    Friend Function NewDir() As String
        Return Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "ukbrstudio2021-" & Guid.NewGuid().ToString("N"))).FullName
    End Function

    ''' <summary>The frmTBDWizard form that holds frmMain's wizard and its page handlers.</summary>
    Friend Function Wizard(f As UKBRStudio2021.frmMain) As Form
        Return CType(f.GetType().GetField("UKBRWizField", Flags).GetValue(f), Form)
    End Function

    ''' <summary>A source TBD in dir that passes the import check: a construction, a zone group, one output zone with a
    ''' v6.1 NCM condition applying on every calendar day type, London weather and a T3D file beside it.</summary>
    Friend Function SourceTbd(dir As String) As String
        Dim file = Path.Combine(dir, "source.tbd")
        Dim doc As New TBD.TBDDocument
        doc.create(file)
        Dim b = doc.Building
        b.GUID = Guid.NewGuid().ToString("B")
        b.path3DFile = Path.Combine(dir, "source.t3d")
        IO.File.WriteAllText(b.path3DFile, "")
        b.AddBuildingElement().AssignConstruction(b.AddConstruction(Nothing))
        b.AddZoneGroup().name = "All"
        Dim ic = b.AddIC(Nothing)
        ic.name = "Toilets_v6.1"
        ic.GetInternalGain().activityID = 1002
        For d = 1 To 3 : ic.SetDayType(b.GetCalendar().dayTypes(d), True) : Next
        Dim z = b.AddZone()
        z.name = "WC 1"
        z.output = CInt(True)
        z.floorArea = 10
        z.volume = 30
        z.AssignIC(ic, True)
        b.AddWeatherYear().name = "London TRY"
        Assert.True(doc.save())
        Return file
    End Function

End Module

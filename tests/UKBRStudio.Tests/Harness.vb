Imports UKBRData

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>Drives frmMain as a user would: its handlers are called, its file dialogs answered and its messages
''' closed by a timer (their text kept).</summary>
Friend Module Harness

    Friend Const Flags As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance

    ''' <summary>Calls method on target while a timer answers the windows that open: a file dialog gets fileName
    ''' typed and accepted (Nothing: cancelled); any other window is a message, whose title and text (a message box
    ''' keeps it in a field) are added to
    ''' messages, and closed.</summary>
    Friend Sub Drive(target As Object, method As String, args As Object(), Optional fileName As String = Nothing,
                     Optional messages As List(Of String) = Nothing)
        Drive(Sub() target.GetType().GetMethod(method, Flags).Invoke(target, args), fileName, messages)
    End Sub

    Friend Sub Drive(act As Action, Optional fileName As String = Nothing, Optional messages As List(Of String) = Nothing)
        Dim timer As New Timer With {.Interval = 150}
        AddHandler timer.Tick,
            Sub()
                For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                    If Not f.Visible OrElse TypeOf f Is UKBRStudio.frmMain Then Continue For
                    Dim combo = AllControls(f).OfType(Of ComboBox)().FirstOrDefault(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown)
                    If combo IsNot Nothing AndAlso f.AcceptButton IsNot Nothing AndAlso f.GetType().Namespace.StartsWith("System.Windows.Forms") Then
                        If fileName Is Nothing Then
                            f.CancelButton.PerformClick()
                        Else
                            combo.Text = fileName
                            f.AcceptButton.PerformClick()
                        End If
                    Else
                        If messages IsNot Nothing Then messages.Add(f.Text & ": " & String.Join(" ", AllControls(f).Select(Function(c) c.Text)) & " " &
                            String.Join(" ", f.GetType().GetFields(Flags).Where(Function(x) x.FieldType Is GetType(String)).Select(Function(x) CStr(x.GetValue(f)))))
                        f.Close()
                    End If
                Next
            End Sub
        timer.Start()
        Try
            act()
            For i = 1 To 20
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

    ''' <summary>A Friend member (designer control) of the program's form.</summary>
    Friend Function Field(Of T)(target As Object, name As String) As T
        Return CType(target.GetType().GetField(name, Flags).GetValue(target), T)
    End Function

    ''' <summary>The program's own frmMain (My.Forms.frmMain), which the wizard reads the project from.</summary>
    Friend Function MainForm() As UKBRStudio.frmMain
        Dim forms = GetType(UKBRStudio.frmMain).Assembly.GetType("UKBRStudio.My.MyProject").GetProperty("Forms", BindingFlags.Static Or BindingFlags.NonPublic).GetValue(Nothing)
        Return CType(forms.GetType().GetProperty("frmMain").GetValue(forms), UKBRStudio.frmMain)
    End Function

    Friend Function TempDir() As String
        Return Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "ukbrstudio_" & Guid.NewGuid().ToString("N"))).FullName
    End Function

    ''' <summary>Clicks File/New on the program's frmMain and answers its save dialog with dir\name.</summary>
    Friend Function NewProject(dir As String, Optional name As String = "job.tplp") As UKBRStudio.frmMain
        Dim f = MainForm()
        Drive(f, "NewToolStripMenuItem_Click", {Nothing, EventArgs.Empty}, Path.Combine(dir, name))
        Return f
    End Function

    ''' <summary>A source TBD (stand-in API): one external wall element (one layer), one zone group, one output zone
    ''' (100 m2, 300 m3, a 40 m2 wall) with an office internal condition holding the calendar's day type, the London weather year.</summary>
    Friend Function NewSourceTbd(dir As String) As String
        Dim file = Path.Combine(dir, "source.tbd")
        Dim doc As New TBD.TBDDocument
        doc.create(file)
        Dim b = doc.Building
        b.GUID = Guid.NewGuid().ToString("B")
        Dim be = b.AddBuildingElement()
        be.name = "External Wall"
        Dim c = b.AddConstruction(Nothing)
        Dim layer = c.AddMaterial() ' 100 mm at 0.05 W/mK
        layer.width = 0.1 : layer.conductivity = 0.05
        be.AssignConstruction(c)
        b.AddZoneGroup().name = "All"
        Dim ic = b.AddIC(Nothing)
        ic.name = "Office"
        ic.GetInternalGain().activityID = 1002
        ic.SetDayType(b.GetCalendar().dayTypes(1), True)
        Dim z = b.AddZone()
        z.name = "Office 1"
        z.output = -1
        z.floorArea = 100
        z.volume = 300
        z.AssignIC(ic, True)
        Dim wall = z.AddSurface() ' an exterior wall of 40 m2
        wall.buildingElement = be
        wall.area = 40
        b.AddWeatherYear().name = "London TRY"
        Assert.True(doc.save())
        Return file
    End Function

End Module

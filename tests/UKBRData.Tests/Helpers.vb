Imports System.Windows.Forms
Imports UKBRData

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>Projects and source TBDs made with the library's and the stand-in's own API; messages answered.</summary>
Friend Module Helpers
    Function TempDir() As String
        Return Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "ukbrdata_" & Guid.NewGuid().ToString("N"))).FullName
    End Function

    ''' <summary>A new project file in dir, as 004's New command makes it.</summary>
    Function NewProject(dir As String) As Project
        Dim file = Path.Combine(dir, "a.tplp")
        Dim p As New Project
        p.myProject = p
        p.SetFullProjectPath(file)
        p.NewProject(file)
        Return p
    End Function

    ''' <summary>A source TBD: one external wall, one zone group, one output zone (100 m2, 300 m3) with an
    ''' office internal condition of the given NCM activity (holding the calendar's day type unless told not), the London weather year.</summary>
    Function NewSourceTbd(dir As String, Optional activity As Integer = 1002, Optional withDayTypes As Boolean = True) As String
        Dim file = Path.Combine(dir, "source.tbd")
        Dim doc As New TBD.TBDDocument
        doc.create(file)
        Dim b = doc.Building
        b.GUID = Guid.NewGuid().ToString("B")
        Dim be = b.AddBuildingElement()
        be.name = "External Wall"
        be.AssignConstruction(b.AddConstruction(Nothing))
        b.AddZoneGroup().name = "All"
        Dim ic = b.AddIC(Nothing)
        ic.name = "Office"
        ic.GetInternalGain().activityID = activity
        If withDayTypes Then ic.SetDayType(b.GetCalendar().dayTypes(1), True)
        Dim z = b.AddZone()
        z.name = "Office 1"
        z.output = -1
        z.floorArea = 100
        z.volume = 300
        z.AssignIC(ic, True)
        b.AddWeatherYear().name = "London TRY"
        Assert.True(doc.save())
        Return file
    End Function

    Function Worker() As System.ComponentModel.BackgroundWorker
        Return New System.ComponentModel.BackgroundWorker With {.WorkerReportsProgress = True}
    End Function

    ''' <summary>Runs act; every message box that shows meanwhile is answered with the button named answer
    ''' (else closed) and its text kept.</summary>
    Function Answering(act As Action, Optional answer As String = "OK") As List(Of String)
        Dim messages As New List(Of String)
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick,
            Sub()
                For Each f In Application.OpenForms.Cast(Of Form)().ToList()
                    Dim texts = f.GetType().GetFields(Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Where(Function(x) x.FieldType Is GetType(String)).Select(Function(x) CStr(x.GetValue(f)))
                    messages.Add(f.Text & ": " & String.Join(" ", texts))
                    Dim b = f.Controls.OfType(Of Button)().FirstOrDefault(Function(x) x.Text.Replace("&", "") = answer)
                    If b IsNot Nothing Then b.PerformClick() Else f.Close()
                Next
            End Sub
        t.Start()
        Try
            act()
        Finally
            t.Stop()
        End Try
        Return messages
    End Function
End Module

Friend Module Runs
    ''' <summary>A project in a new folder with the source TBD imported and a new run made current, as 004's
    ''' generation start makes it (Runs\Run1 in the project folder).</summary>
    Function ImportedProjectWithRun(ByRef dir As String) As Project
        dir = TempDir()
        Dim p = NewProject(dir)
        Dim src = NewSourceTbd(dir)
        Assert.True(p.Building.LoadSourceSet(src, False, Worker()))
        ' the HVAC model's zones, as 004's import thread adds them after the source set
        If p.Building.TPDxSource Is Nothing Then p.Building.TPDxSource = New TPDx.Model
        Dim sz = p.Building.SourceSets(0).Zones(0)
        Dim tz As New TPDx.Zone(sz.Name, 300, 100)
        tz.GUID = sz.GUID
        For Each sm In p.Building.TPDxSetups
            sm.Zones.Add(tz)
        Next
        Dim r As New Run(p)
        Dim runDir = Path.Combine(dir, "runs", "run1")
        Directory.CreateDirectory(runDir)
        r.RunDirectory = runDir
        p.Runs.Add(r)
        p.CurrentRun = r
        Return p
    End Function

    ''' <summary>A worker that keeps the progress it is sent (code: state).</summary>
    Function RecordingWorker(log As List(Of String)) As System.ComponentModel.BackgroundWorker
        Dim w = Worker()
        AddHandler w.ProgressChanged, Sub(s, e) log.Add(e.ProgressPercentage & ": " & If(TypeOf e.UserState Is Collection, String.Join("/", CType(e.UserState, Collection).Cast(Of Object)()), CStr(e.UserState)))
        Return w
    End Function
End Module

Friend Module Checks
    Sub NoMessages(msgs As List(Of String))
        Assert.True(msgs.Count = 0, String.Join(Environment.NewLine, msgs))
    End Sub
End Module

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' Input the tests make with the stand-ins' own API: a model with zones, a weather year, a fresh wizard state.
Public Module Setup

    Public Function NewDir() As String
        Dim dir = Path.Combine(Path.GetTempPath(), "tup-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Return dir
    End Function

    ''' <summary>A saved model with one zone set of n zones ("Zone 1" ...), made the active document.</summary>
    Public Function MakeModel(dir As String, n As Integer) As TAS3D.T3DDocument
        Dim doc As New TAS3D.T3DDocument
        doc.Create()
        doc.Building.AddZoneSet("Floor", "", n)
        doc.Save(Path.Combine(dir, "school.t3d"))
        theApp = New TasUserPeerApp
        T3dActiveDoc = doc
        theApp.WzdData.t3dRootPath = doc.FilePath
        theApp.wzdType = TasPeerWCFComm.TasPeerWCFComm.WorkType.CBDM
        Return doc
    End Function

    ''' <summary>A weather year: days sunny in hours 9 to 17 (global 600, diffuse 130), night 0.</summary>
    Public Function MakeWeatherYear() As GALDAVIA.WeatherYear
        Dim doc As New GALDAVIA.Document
        doc.create(Path.Combine(NewDir(), "w.galdavia"))
        Dim y = doc.weatherRoot.AddWeatherYear()
        y.name = "Test Year"
        y.latitude = 51.5F
        For day = 1 To 365
            Dim d = y.weatherDays(day)
            For h = 9 To 17
                d.globalRadiation(h) = 600
                d.diffuseRadiation(h) = 130
            Next
            For h = 1 To 24
                d.cloudCover(h) = If(day Mod 7 = 0, 0, 5)
            Next
        Next
        Return y
    End Function

    Public Sub LoadWeather(y As GALDAVIA.WeatherYear)
        theApp.WzdData.Weather.Name = y.name
        theApp.WzdData.Weather.GlobalRadiation = ArrayConvert.ConvertToZeroBasedArray(y.GetAnnualParameter(2))
        theApp.WzdData.Weather.DiffuseRadiation = ArrayConvert.ConvertToZeroBasedArray(y.GetAnnualParameter(3))
        theApp.WzdData.Weather.CloudCover = ArrayConvert.ConvertToZeroBasedArray(y.GetAnnualParameter(4))
    End Sub

    Public Function Find(Of T As Control)(parent As Control, name As String) As T
        Return CType(parent.Controls.Find(name, True)(0), T)
    End Function

    ''' <summary>Pumps messages until done() or the time is up.</summary>
    Public Function WaitFor(done As Func(Of Boolean), seconds As Integer) As Boolean
        Dim until = DateTime.Now.AddSeconds(seconds)
        While Not done() AndAlso DateTime.Now < until
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
        Return done()
    End Function

    ''' <summary>Runs act while a timer closes the windows that open, save those that respond takes: each is a message,
    ''' whose title and text go to messages.</summary>
    Public Sub Answer(act As Action, messages As List(Of String), Optional respond As Func(Of Form, Boolean) = Nothing)
        Dim timer As New Timer With {.Interval = 150}
        Dim seen As New HashSet(Of Form)
        AddHandler timer.Tick,
            Sub()
                For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                    If Not f.Visible OrElse (respond IsNot Nothing AndAlso respond(f)) Then Continue For
                    If seen.Add(f) Then messages.Add(f.Text & ": " & String.Join(" ", AllControls(f).Select(Function(c) c.Text)))
                    f.BeginInvoke(New Action(AddressOf f.Close))
                Next
            End Sub
        timer.Start()
        Try
            act()
            WaitFor(Function() False, 1)
        Finally
            timer.Stop()
        End Try
    End Sub

    Public Function AllControls(c As Control) As IEnumerable(Of Control)
        Return c.Controls.Cast(Of Control)().SelectMany(Function(x) {x}.Concat(AllControls(x)))
    End Function
End Module

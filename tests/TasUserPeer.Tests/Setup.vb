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
End Module

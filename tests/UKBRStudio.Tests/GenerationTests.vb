Imports UKBRData
Imports UKBRStudio

''' <summary>The generation panel run from its own Generate button on a project with one imported source TBD.</summary>
Public Class GenerationTests
    Implements IDisposable

    Public Sub Dispose() Implements IDisposable.Dispose
        If frmMain.myProject IsNot Nothing Then frmMain.myProject.CloseProject()
        frmMain.myProject = Nothing
    End Sub

    ''' <summary>Ticking Actual / Results (TBD generation and simulation come with it) and pressing Generate makes a
    ''' new run "New Run": its actual TBD is the source copied into the run folder with the NCM heating design day
    ''' added, simulated into a TSD whose results are read back, with the Criterion 3 check written as pdf and as workbook.</summary>
    <Fact>
    Public Sub Generate_ActualTbdSimulateResults_InNewRun()
        ' the workers report back on this thread, as on the program's UI thread
        Threading.SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext())
        Dim dir = TempDir()
        Dim f = NewProject(dir)
        Dim src = NewSourceTbd(dir)
        Dim doc As New TBD.TBDDocument
        doc.open(src)
        For d = 1 To 365 : doc.Building.AddDaysShade().day = d : Next ' shading calculated for every day
        doc.Building.path3DFile = Path.Combine(dir, "source.t3d")
        IO.File.WriteAllText(doc.Building.path3DFile, "")
        doc.save() : doc.close()
        Dim wiz = Field(Of frmTBDWizard)(f, "UKBRWizField")
        Drive(Sub()
                  wiz.ImportSourceTBD(src, frmMain.myProject, False, False, False)
                  WaitWhile(Function() Not Field(Of Button)(wiz, "_btnSourceTBD").Enabled)
              End Sub)
        Dim hvac = frmMain.myProject.Building.TPDxSource
        Dim sys As New TPDx.sysNatVent
        hvac.Systems.Add(sys)
        sys.AddZone(hvac.Zones(0))

        Dim pnl = Field(Of pnlGeneration)(wiz, "_PnlGeneration1")
        Dim shown = pnl.Handle
        pnl.Init()
        Dim chk = Field(Of CheckBox)(pnl, "_chkActRes")
        chk.GetType().GetMethod("OnClick", Flags).Invoke(chk, {EventArgs.Empty})
        Dim msgs As New List(Of String)
        Drive(Sub()
                  pnl.GetType().GetMethod("btnGenerate_Click", Flags).Invoke(pnl, {Nothing, EventArgs.Empty})
                  WaitWhile(Function() Field(Of Boolean)(pnl, "isRunning"))
              End Sub, messages:=msgs)
        Assert.Empty(msgs)

        Dim actual = Path.Combine(dir, "Runs", "New Run", "source_actual.tbd")
        Dim fs = frmMain.myProject.CurrentRun.ActualFileSet
        Assert.Equal(actual, fs.BuildingSet.Single().TBDFile.FilePath)
        Assert.Equal(Path.ChangeExtension(actual, ".tsd"), fs.BuildingSet.Single().TSDFiles.Single().FilePath)
        Assert.NotNull(fs.ResultSet)
        Assert.True(IO.File.Exists(Path.Combine(dir, "Runs", "New Run", "Reports", "Criterion 3 Check.pdf")))
        Dim xls = IO.File.ReadAllText(Path.Combine(dir, "Runs", "New Run", "Reports", "Criterion 3 Check.xlsx"))
        Assert.StartsWith("Solar Gain Report", xls)
        Assert.Contains(vbCrLf & "Office 1,", xls)
        doc = New TBD.TBDDocument
        Assert.True(doc.openReadOnly(actual))
        Assert.NotNull(doc.Building.GetHeatingDesignDay(0))
        doc.close()
    End Sub

    Private Sub WaitWhile(busy As Func(Of Boolean))
        Dim t = Date.Now
        While busy() AndAlso Date.Now < t.AddSeconds(60)
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
    End Sub
End Class

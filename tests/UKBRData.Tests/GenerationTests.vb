Imports UKBRData

Public Class GenerationTests
    ''' <summary>004's TBD generation task for the actual building: a copy of the source TBD in the run folder,
    ''' set up for the regulations (NCM heating design day).</summary>
    <Fact>
    Public Sub GenerateActual_WritesTheActualTbdIntoTheRun()
        Dim dir As String = Nothing
        Dim p = ImportedProjectWithRun(dir)
        Dim log As New List(Of String)
        Dim ok As Boolean
        Dim msgs = Answering(Sub() ok = p.Building.GenerateActual(p.Building.SourceSets(0), RecordingWorker(log)))
        Assert.True(ok, String.Join(Environment.NewLine, log.Concat(msgs)))
        NoMessages(msgs)
        Dim bs = Assert.Single(p.CurrentRun.ActualFileSet.BuildingSet)
        Assert.True(File.Exists(bs.TBDFile.FilePath))
        Dim doc As New TBD.TBDDocument
        Assert.True(doc.openReadOnly(bs.TBDFile.FilePath))
        Assert.Equal("NCM Design Day", doc.Building.GetHeatingDesignDay(0).name)
        p.CloseProject()
    End Sub
    ''' <summary>004's TBD generation task for the notional building: the notional TBD in the run folder.</summary>
    <Fact>
    Public Sub GenerateNotional_WritesTheNotionalTbdIntoTheRun()
        Dim dir As String = Nothing
        Dim p = ImportedProjectWithRun(dir)
        Dim log As New List(Of String)
        Dim ok As Boolean
        Dim msgs = Answering(Sub() ok = p.Building.GenerateNotional(p.Building.SourceSets(0), RecordingWorker(log), 0, Nothing))
        Assert.True(ok, String.Join(Environment.NewLine, log.Concat(msgs)))
        NoMessages(msgs)
        Dim bs = Assert.Single(p.CurrentRun.NotionalFileSet.BuildingSet)
        Dim doc As New TBD.TBDDocument
        Assert.True(doc.openReadOnly(bs.TBDFile.FilePath))
        Dim names = Enumerable.Range(0, 100).Select(Function(i) doc.Building.GetBuildingElement(i)).TakeWhile(Function(e) e IsNot Nothing).Select(Function(e) e.name)
        Assert.Contains("Notional External Wall 1", names)
        p.CloseProject()
    End Sub

    ''' <summary>A notional generation whose construction library cannot be opened (here: missing) reports the
    ''' failure through its worker (-10 with the library step, 2033), as its other failures are.</summary>
    <Fact>
    Public Sub GenerateNotional_WithTheConstructionLibraryMissing_ReportsTheFailure()
        Dim dir As String = Nothing
        Dim p = ImportedProjectWithRun(dir)
        Dim log As New List(Of String)
        Dim old = p.Building.TCDPath
        p.Building.TCDPath = Path.Combine(dir, "missing.tcd")
        Try
            Answering(Sub() p.Building.GenerateNotional(p.Building.SourceSets(0), RecordingWorker(log), 0, Nothing))
        Finally
            p.Building.TCDPath = old
        End Try
        Assert.Contains("-10: 2033", log)
        p.CloseProject()
    End Sub

    ''' <summary>004's TBD generation task for the reference building: made from the notional TBD.</summary>
    <Fact>
    Public Sub GenerateReference_WritesTheReferenceTbdFromTheNotional()
        Dim dir As String = Nothing
        Dim p = ImportedProjectWithRun(dir)
        Dim log As New List(Of String)
        Dim ok As Boolean
        Dim msgs = Answering(Sub()
                                 ok = p.Building.GenerateNotional(p.Building.SourceSets(0), RecordingWorker(log), 0, Nothing) AndAlso
                                      p.Building.GenerateReference(p.Building.SourceSets(0), RecordingWorker(log))
                             End Sub)
        Assert.True(ok, String.Join(Environment.NewLine, log.Concat(msgs)))
        NoMessages(msgs)
        Dim bs = Assert.Single(p.CurrentRun.ReferenceFileSet.BuildingSet)
        Assert.EndsWith("_reference.tbd", bs.TBDFile.FilePath)
        Dim doc As New TBD.TBDDocument
        Assert.True(doc.openReadOnly(bs.TBDFile.FilePath))
        Assert.Equal("NCM Design Day", doc.Building.GetHeatingDesignDay(0).name)
        p.CloseProject()
    End Sub

    ''' <summary>The generation tasks called without a worker, which their optional parameter allows, still
    ''' write the actual, notional and reference TBDs.</summary>
    <Fact>
    Public Sub Generate_WithoutAWorker_WritesTheTbds()
        Dim dir As String = Nothing
        Dim p = ImportedProjectWithRun(dir)
        Dim ss = p.Building.SourceSets(0)
        Dim oks As New List(Of Boolean)
        Dim msgs = Answering(Sub() oks.AddRange({p.Building.GenerateActual(ss), p.Building.GenerateNotional(ss), p.Building.GenerateReference(ss)}))
        NoMessages(msgs)
        Assert.Equal({True, True, True}, oks)
        For Each fs In {p.CurrentRun.ActualFileSet, p.CurrentRun.NotionalFileSet, p.CurrentRun.ReferenceFileSet}
            Assert.True(File.Exists(Assert.Single(fs.BuildingSet).TBDFile.FilePath))
        Next
        p.CloseProject()
    End Sub
End Class

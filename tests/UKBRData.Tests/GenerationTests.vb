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
        Assert.Empty(msgs)
        Dim bs = Assert.Single(p.CurrentRun.ActualFileSet.BuildingSet)
        Assert.True(File.Exists(bs.TBDFile.FilePath))
        Dim doc As New TBD.TBDDocument
        Assert.True(doc.openReadOnly(bs.TBDFile.FilePath))
        Assert.Equal("NCM Design Day", doc.Building.GetHeatingDesignDay(0).name)
        p.CloseProject()
    End Sub
End Class

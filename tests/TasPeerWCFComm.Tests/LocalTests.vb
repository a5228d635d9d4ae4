' Exercises the parts of the peer library that run on one machine. These are validation of a
' shared directory with the build number read from the machine registry, the per-user encryption
' key, finding the processes that hold a file, an empty document made through automation, and the
' file server with a remote path that downloads from it and pushes back to it. Each test sets up
' its own registry values, temp files or server root before calling the code under test.
Imports TasPeerWCFComm.TasPeerWCFComm.FileTransfers

' What each peer does on its own machine: self-validation, the shared key, files in use, the file server.
Public Class LocalTests

    ''' <summary>
    ''' Runs threadProc on the test thread rather than on a new one, so the callback has already
    ''' stored its result when this returns.
    ''' </summary>
    Private Shared Function Validate(dir As String) As TasPeerWCFComm.validationResult
        Dim result As TasPeerWCFComm.validationResult = Nothing
        Dim v As New TasPeerWCFComm.validationResult(dir, Sub(r) result = r)
        v.threadProc()
        Return result
    End Function

    <Fact>
    Public Sub Validation_ChecksTheSharedDirectoryAndReadsTheBuildNumber()
        Dim key = My.Computer.Registry.LocalMachine.CreateSubKey("Software\EDSL\TasManager")
        key.SetValue("BuildNumber", "9.5.1")
        Dim dir = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())
        Directory.CreateDirectory(dir)

        Dim ok = Validate(dir)
        Assert.True(ok.validUNCdirectory)
        Assert.Equal("9.5.1", ok.tasVersion)
        ' Validation leaves no file behind in the directory it checks. A bare name such as
        ' "stream" passes, while a missing subdirectory or Nothing fails.
        Assert.Empty(Directory.GetFiles(dir))
        Assert.True(Validate("stream").validUNCdirectory)
        Assert.False(Validate(Path.Combine(dir, "missing")).validUNCdirectory)
        Assert.False(Validate(Nothing).validUNCdirectory)
    End Sub

    <Fact>
    Public Sub EncryptionKey_IsMadeOnceAndASetKeyIsReadBackAtOnce()
        ' Deleting the value (without throwing if it is absent) and forcing a reload makes getKey
        ' generate a new key, which is 32 characters long and stays the same on the next read.
        My.Computer.Registry.CurrentUser.CreateSubKey("SOFTWARE\CYDAFEN\TasWorkerPeer").DeleteValue("EncryptionKey", False)   ' a first run
        TasPeerWCFComm.EncryptionKey.ForceUpdate()
        Dim first = TasPeerWCFComm.EncryptionKey.getKey()
        Assert.Equal(32, first.Length)
        Assert.Equal(first, TasPeerWCFComm.EncryptionKey.getKey())
        TasPeerWCFComm.EncryptionKey.setKey("abcdefgh")
        Assert.Equal("abcdefgh", TasPeerWCFComm.EncryptionKey.getKey())
        ' A reload after setKey still returns the set key, so the key was stored and not only
        ' cached.
        TasPeerWCFComm.EncryptionKey.ForceUpdate()
        Assert.Equal("abcdefgh", TasPeerWCFComm.EncryptionKey.getKey())
    End Sub

    <Fact>
    Public Sub InUseDetection_FindsTheProcessHoldingAFile()
        Dim f = Path.GetTempFileName()
        Using fs As New FileStream(f, FileMode.Open)
            Dim procs = TasPeerWCFComm.InUseDetection.GetProcessesUsingFiles(New List(Of String) From {f})
            Assert.Contains(procs, Function(p) p.Id = Process.GetCurrentProcess().Id)
        End Using
        ' Once the stream is disposed, the same query no longer lists this process.
        Assert.DoesNotContain(TasPeerWCFComm.InUseDetection.GetProcessesUsingFiles(New List(Of String) From {f}), Function(p) p.Id = Process.GetCurrentProcess().Id)
    End Sub

    <Fact>
    Public Sub AutomationHelper_MakesAnEmptyDocument()
        Dim doc = TasPeerWCFComm.AutomationHelper.CreateInstanceT3D(10, 50)
        Assert.NotNull(doc)
        Assert.Null(doc.Building)
    End Sub

    <Fact>
    Public Sub FileServer_WorkerDownloadsAJobFileAndPushesItBackUnderTheSameName()
        Dim server As New FileTransferStreamer("localhost")
        server.RootDirectory = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())
        Dim job = Guid.NewGuid().ToString()
        Directory.CreateDirectory(Path.Combine(server.RootDirectory, job))
        File.WriteAllText(Path.Combine(server.RootDirectory, job, "Diffuse.t3d"), "model")

        ' the worker's side: a remote path in its work item, fetched on first use
        Dim p As New DynFilePath(Path.Combine(job, "Diffuse.t3d"), server.EndpointAddress.Replace(Environment.MachineName, "localhost"))
        ' The endpoint's machine name is swapped for localhost. Nothing is fetched at
        ' construction, and reading FilePathToUse downloads the 5-byte file into the local cache.
        Assert.False(File.Exists(p.LocalFilePathWithoutDownloading))
        Assert.Equal("model", File.ReadAllText(p.FilePathToUse))
        Assert.Equal(5, server.GetFileSize(Path.Combine(job, "Diffuse.t3d")))

        ' its results go back under the same name once it is done with the file
        File.WriteAllText(p.LocalFilePathWithoutDownloading, "result")
        ' FinishedWithFile uploads the changed local copy to the same relative path on the server,
        ' replacing the original.
        p.FinishedWithFile()
        Assert.Equal("result", File.ReadAllText(Path.Combine(server.RootDirectory, job, "Diffuse.t3d")))
    End Sub
End Class

' Checks that the peer types survive being sent across the mesh: OverTheWire round-trips a value
' through a DataContractSerializer in memory, and the tests compare fields before and after. Work
' items and worker states are encrypted with a shared string key before sending and decrypted on
' receipt. Worker states are flag values tested bitwise, and a DynFilePath with an endpoint maps
' its relative path into a cache folder under the temp directory.
Imports System.Runtime.Serialization
Imports TasPeerWCFComm.TasPeerWCFComm
Imports TasPeerWCFComm.TasPeerWCFComm.FileTransfers

' What crosses the peer mesh: work items, worker states, file paths, the key they are encrypted with.
Public Class WireTests

    ''' <summary>
    ''' The stream is rewound before ReadObject, which would otherwise start at the end of what was
    ''' just written.
    ''' </summary>
    Private Shared Function OverTheWire(Of T)(value As T) As T
        Dim ser As New DataContractSerializer(GetType(T))
        Using ms As New MemoryStream()
            ser.WriteObject(ms, value)
            ms.Position = 0
            Return CType(ser.ReadObject(ms), T)
        End Using
    End Function

    <Fact>
    Public Sub WorkItem_EncryptedCrossesTheWireAndDecryptsBack()
        Dim item As New WorkItem With {.WorkItemId = Guid.NewGuid(), .WorkType = CInt(WorkType.CBDM),
            .PathT3D = New DynFilePath("/share/job/Day 22 Hour 9.t3d")}
        item.DaylightSetup.SetDaylightSettings(22, 9, TAS3D.DaylightSkyCloudiness.daylightSkyOvercast, TAS3D.DaylightSunSky.daylightWithSun,
                                              TAS3D.DaylightAccuracyType.daDetailed, 0.8, 0.3, 0.25, True)
        item.Zones.Add(New Zone With {.Name = "Classroom 1", .GUID = Guid.NewGuid().ToString()})

        ' Encrypt scrambles the zone names in place and returns True. Only the received copy is
        ' decrypted, with the same key, and it must give back the id, path, zone, daylight
        ' settings and work type.
        Assert.True(item.Encrypt("k3y"))
        Assert.NotEqual("Classroom 1", item.Zones(0).Name)
        Dim received = OverTheWire(item)
        Assert.True(received.Decrypt("k3y"))

        Assert.Equal(item.WorkItemId, received.WorkItemId)
        Assert.Equal("/share/job/Day 22 Hour 9.t3d", received.PathT3D.FilePathToUse)
        Assert.Equal("Classroom 1", received.Zones(0).Name)
        Assert.Equal(item.Zones(0).GUID, received.GetZoneFromGUID(item.Zones(0).GUID).GUID)
        Assert.Equal(22, received.DaylightSetup.iYearDay)
        Assert.Equal(TAS3D.DaylightAccuracyType.daDetailed, received.DaylightSetup.Accuracy)
        Assert.True(received.DaylightSetup.bOmitExternalSurfaces)
        ' WorkType is held as text, so the integer assigned above comes back as its decimal
        ' string.
        Assert.Equal(CStr(CInt(WorkType.CBDM)), received.WorkType)
    End Sub

    <Fact>
    Public Sub WorkItem_CopyIsDeep()
        Dim item As New WorkItem With {.PathT3D = New DynFilePath("/a.t3d")}
        item.Zones.Add(New Zone With {.Name = "A"})
        ' Copy must not share the zone list or the daylight setup: changes to the copy leave the
        ' original's name "A" and its default hour 12 untouched.
        Dim copy = item.Copy()
        copy.Zones(0).Name = "B"
        copy.DaylightSetup.iHour = 15
        Assert.Equal("A", item.Zones(0).Name)
        Assert.Equal(12, item.DaylightSetup.iHour)
    End Sub

    <Fact>
    Public Sub WorkerStatus_StatesWorkersSendAreTheOnesTheUserPeerLooksFor()
        ' the worker reports Ready / Working; the user peer picks Available and skips OutOfDate / UnableToAccessFile
        Dim status = OverTheWire(New WorkerStatus With {.WorkerID = Guid.NewGuid(), .State = WorkerState.Ready Or WorkerState.RegError})
        Assert.True((status.State And WorkerState.Available) = WorkerState.Available)
        Assert.True((status.State And WorkerState.Note) = WorkerState.Note)
        Assert.Equal(WorkerState.Working, WorkerState.Busy)
        Assert.True((WorkerState.OutOfDate And WorkerState.validationFailed) <> 0)
        Assert.True((WorkerState.UnableToAccessFile And WorkerState.validationFailed) <> 0)
        Assert.True((WorkerState.Validating And WorkerState.validationFailed) = 0)
    End Sub

    <Fact>
    Public Sub WorkerStatus_OnlyComputerNameIsEncrypted()
        Dim status As New WorkerStatus With {.ComputerName = "PC1", .NickName = "n", .currentJobName = "job"}
        status.Encrypt("k")
        ' Encrypt changes ComputerName but leaves currentJobName as it was sent.
        Assert.NotEqual("PC1", status.ComputerName)
        Assert.Equal("job", status.currentJobName)
        status.Decrypt("k")
        Assert.Equal("PC1", status.ComputerName)
    End Sub

    <Fact>
    Public Sub DynFilePath_RemotePathLivesUnderTempWithoutDownloading()
        Dim p As New DynFilePath(Path.Combine("model", "Diffuse.t3d"), "net.tcp://server:8733/TasFileTransfer")
        Assert.True(p.IsRemote)
        ' A remote path keeps its relative part under TasPeerFiles in the temp directory, and a
        ' path with no endpoint is local.
        Assert.Equal(Path.Combine(Path.GetTempPath(), "TasPeerFiles", "model", "Diffuse.t3d"), p.LocalFilePathWithoutDownloading)
        Assert.False(New DynFilePath("/x.t3d").IsRemote)
    End Sub

    <Fact>
    Public Sub WorkItemBackupRequest_CrossesTheWire()
        Dim req = OverTheWire(New WorkItemBackupRequest With {.Item = New WorkItem With {.PathT3D = New DynFilePath("/a.t3d")},
                                                              .OriginalWorkerId = Guid.NewGuid(), .RestoreAt = DateTime.MaxValue})
        ' The nested item's path and a RestoreAt of DateTime.MaxValue both survive serialization.
        Assert.Equal("/a.t3d", req.Item.PathT3D.FilePathToUse)
        Assert.Equal(DateTime.MaxValue, req.RestoreAt)
    End Sub
End Class

' Declares the WCF contracts and the shared types passed between the two manager types: work
' categories, worker state flags, a file-transfer service, worker messaging and work backup. Every
' operation on IWorker and IWorkBackup is one-way, so callers get no reply or fault back. Answers
' travel as separate calls, for example WorkerValidatePong answering WorkerValidatePing.
' validationResult is built with a directory and a callback. threadProc runs the local checks and
' hands the instance to the callback. Only its four DataMember fields cross the wire.
Imports EDSL.Controls.Security
Imports System.IO
Imports System.Runtime.Serialization
Imports System.ServiceModel

Namespace TasPeerWCFComm
'defines the communication interfaces between the two manager types

Public Enum WorkType
    Unassigned
    CBDM
    Daylight
    Shading
    Config
    CalcDistribution
    SingleBuilding
    Solar
    Daylight6
    ''' <summary>
    ''' These aliases share CBDM's underlying value, so once a value is stored they cannot be told
    ''' apart from CBDM or from each other.
    ''' </summary>
    CBDMCalculation = CBDM
    Daylighting = CBDM
    DistributedCalculation = CBDM
End Enum

''' <summary>
''' The values are powers of two so that states can be combined. For example, Busy Or Queued = 4 +
''' 2048 = 2052.
''' </summary>
<Flags>
Public Enum WorkerState
    Unknown = 1
    Ready = 2
    Busy = 4
    Offline = 8
    Excluded = 16
    CannotAccessUNCDirectory = 32
    BuildNumberMismatch = 64
    LicensingError = 128
    Validating = 256
    Idle = 512
    RegError = 1024
    Queued = 2048
    Unavailable = 4096
    Quit = 8192
    AbortedByUser = 16384
    ''' <summary>
    ''' Aliases reuse existing bits and add no new states. Testing for Working is the same as
    ''' testing for Busy.
    ''' </summary>
    Available = Ready
    Working = Busy
    Disabled = Excluded
    OutOfDate = BuildNumberMismatch
    UnableToAccessFile = CannotAccessUNCDirectory
    Note = RegError
    ''' <summary>
    ''' This alias equals 32 Or 64 Or 128 = 224. HasFlag(validationFailed) is true only when all
    ''' three bits are set, so a check for any single failure needs (state And validationFailed)
    ''' &lt;&gt; 0.
    ''' </summary>
    validationFailed = CannotAccessUNCDirectory Or BuildNumberMismatch Or LicensingError
End Enum
End Namespace

Namespace TasPeerWCFComm.FileTransfers
<ServiceContract>
Public Interface iFileTransfer

    <OperationContract()>
    Function SayHello(ByVal message As String) As String

    <OperationContract()>
    Function GetFile(ByVal filename As String) As IO.Stream

    ''' <summary>
    ''' The size is returned as an Integer, which caps the reportable size at 2,147,483,647 bytes.
    ''' </summary>
    <OperationContract()>
    Function GetFileSize(ByVal filename As String) As Integer

    <OperationContract()>
    Sub PushFile(message As FileUploadMessage)

End Interface

End Namespace

Namespace TasPeerWCFComm
<ServiceContract>
Public Interface IWorker

    ''' <summary>
    ''' One-way calls return as soon as the message is sent. The caller never learns whether the
    ''' receiver processed it or threw.
    ''' </summary>
    <OperationContract(IsOneWay:=True)>
    Sub Heartbeat(status As WorkerStatus)

    <OperationContract(IsOneWay:=True)>
    Sub DoWork(workerID As Guid, work As WorkItem)

    <OperationContract(IsOneWay:=True)>
    Sub ReturnWork(workerID As Guid, work As WorkItem)

    <OperationContract(IsOneWay:=True)>
    Sub AbortAllWork(filePaths As List(Of FileTransfers.DynFilePath))

    <OperationContract(IsOneWay:=True)>
    Sub RedistributeWork(WhoHasWork As Guid, WhoDoesntHaveWork As Guid)

    ''' <summary>
    ''' The target is expected to run its own validation against the given path and reply with
    ''' WorkerValidatePong, carrying the same path and its validationResult.
    ''' </summary>
    <OperationContract(IsOneWay:=True)>
    Sub WorkerValidatePing(targetWorkerID As Guid, path As SecureString)

    <OperationContract(IsOneWay:=True)>
    Sub WorkerValidatePong(workerID As Guid, path As SecureString, validation As validationResult)

    <OperationContract(IsOneWay:=True)>
    Sub AbandonedWork(workerID As Guid, workItems As List(Of WorkItem))

    <OperationContract(IsOneWay:=True)>
    Sub WorkerSendHeartbeatRequest()

End Interface
End Namespace

Namespace TasPeerWCFComm
<ServiceContract>
Public Interface IWorkBackup


    <OperationContract(IsOneWay:=True)>
    Sub BackupItem(request As WorkItemBackupRequest)

    <OperationContract(IsOneWay:=True)>
    Sub DeleteBackup(workItemId As Guid)

    <OperationContract(IsOneWay:=True)>
    Sub RestoringBackup(workerId As Guid, workItemId As Guid)
End Interface
End Namespace

''' <summary>
''' Only the DataMember fields serialize. When deserialized, directoryField and callbackField are
''' not restored, and the serializer runs no constructor or field initializers, so on the receiving
''' side those fields are Nothing rather than empty.
''' </summary>
<DataContract>
Public Class validationResult
    Implements IDisposable

    <DataMember>
    Private passedAllTestsField As Boolean = False
    <DataMember>
    Private validUNCdirectoryField As Boolean = False
    <DataMember>
    Private tasVersionField As String = ""
    <DataMember>
    Private licenceCheckPassField As Boolean = False

    ''' <summary>
    ''' This field is not a data member, so the directory that was checked does not travel with the
    ''' result.
    ''' </summary>
    Public directoryField As String = ""
    Private callbackField As pingCallback


    Public Sub New(uncDir As String, callback As pingCallback)
        directoryField = uncDir
        callbackField = callback
    End Sub

    ''' <summary>
    ''' Runs every check on the calling thread, then passes this same instance to the callback. The
    ''' result is fully filled in by the time the callback sees it.
    ''' </summary>
    Public Sub threadProc()
        selfValidate(directoryField)
        callbackField.Invoke(Me)

    End Sub

    ''' <summary>
    ''' This is the only settable result. selfValidate never assigns it, so whoever receives the
    ''' result must decide and set the overall verdict.
    ''' </summary>
    Public Property passedAllTests() As Boolean

        Get
            Return passedAllTestsField
        End Get

        Set(value As Boolean)
            passedAllTestsField = value
        End Set

    End Property

    Public ReadOnly Property validUNCdirectory() As Boolean

        Get
            Return validUNCdirectoryField
        End Get

    End Property

    Public ReadOnly Property licenceCheckPass() As Boolean

        Get
            Return licenceCheckPassField
        End Get

    End Property

    Public ReadOnly Property tasVersion() As String

        Get
            Return tasVersionField
        End Get

    End Property

    ''' <summary>
    ''' Each check overwrites its own field independently. A failure in one check does not stop the
    ''' others from running.
    ''' </summary>
    Private Sub selfValidate(uncDir As String)

        validUNCdirectoryField = testUNCdirectory(uncDir)
        tasVersionField = testTasVersionNumber()
        licenceCheckPassField = testTasLicense()

    End Sub

    Private Function testUNCdirectory(path As String) As Boolean

        If path Is Nothing Then
            Return False
        Else
            ' The literal "stream" is treated as valid without touching the file system.
            If path = "stream" Then
                Return True
            End If
            If Not Directory.Exists(path) Then
                Return False
            End If

            ' An existing directory still fails unless a temporary file can actually be created
            ' and deleted in it.
            Return hasWriteAccess(path)
        End If


    End Function

    Private Function testTasVersionNumber() As String

        Dim tasBuildNumber = ""
        Try
            ' If the subkey or value is missing, OpenSubKey or GetValue yields Nothing. The
            ' resulting exception is swallowed, so the version comes back as an empty string.
            tasBuildNumber = My.Computer.Registry.LocalMachine.OpenSubKey("Software\EDSL\TasManager").GetValue("BuildNumber").ToString
        Catch ex As Exception
        End Try

        Return tasBuildNumber

    End Function

    Private Function testTasLicense() As Boolean

        Return True
    End Function

    ''' <summary>
    ''' First, on Windows NT, reading the folder's ACL throws if permissions cannot be viewed. Then
    ''' a GUID-named temp file is created with 1024 bytes and deleted again. An access denial
    ''' returns False quietly; any other error is logged as event 64 + 1 = 65 and also returns
    ''' False.
    ''' </summary>
    Private Function hasWriteAccess(ByVal folderPath As String) As Boolean

        Try
            ' Attempt to get a list of security permissions from the folder.  
            ' This will raise an exception if the path is read only or do not have access to view the permissions.  
            If Environment.OSVersion.Platform = PlatformID.Win32NT Then Directory.GetAccessControl(folderPath)

            Dim tempName = System.IO.Path.Combine(folderPath, System.Guid.NewGuid.ToString + ".tmp")
            Using sw As New FileStream(tempName, FileMode.Create, FileAccess.Write, FileShare.None)
                ' SetLength makes the file take up real space, so a folder that accepts empty
                ' entries but not data still fails.
                sw.SetLength(1024)
            End Using

            File.Delete(tempName)
            Return True


        Catch ex As UnauthorizedAccessException
            Return False
        Catch ex As Exception
            logger.getLog.addEntry("Problem checking read/write UNC: " + ex.Message.ToString, EventLogEntryType.Warning, 64 + 1)
        End Try

        Return False

    End Function

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' Dispose only drops references. A second call, or a call without disposing set, leaves
        ' the fields untouched.
        If Not Me.disposedValue Then
            If disposing Then
                callbackField = Nothing
                directoryField = Nothing
                tasVersionField = Nothing
            End If
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    Private disposedValue As Boolean ' To detect redundant calls

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
    End Sub
#End Region

End Class

''' <summary>
''' Receives the finished validationResult from threadProc.
''' </summary>
Public Delegate Sub pingCallback(result As validationResult)

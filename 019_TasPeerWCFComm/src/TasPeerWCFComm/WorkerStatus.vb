Imports System.Runtime.Serialization
Imports EDSL.Controls.Security.BlowFish

Namespace TasPeerWCFComm
''' <summary>
''' Periodic status message from a worker. Only ComputerName is encrypted. NickName and
''' currentJobName go out as plain text. CurrentWorkItem is a Guid, so "no job" shows up as
''' Guid.Empty, not a null value.
''' </summary>
<DataContract()>
Public Class WorkerStatus
    Inherits EDSL.Controls.Security.Encryptable

    <DataMember()>
    Public WorkerID As Guid

    <DataMember()>
    Public State As WorkerState

    ''' <summary>
    ''' The work item the worker is currently working on.
    ''' If the worker isn't working on a job this value will be Nothing.
    ''' </summary>
    <DataMember()>
    Public CurrentWorkItem As Guid

    ''' <summary>
    ''' The count of work items queued for this worker.
    ''' </summary>
    <DataMember()>
    Public PendingWorkItemCount As Integer

    ''' <summary>
    ''' A NickName which can be assigned to the ItemID ( Multithreading enabled workers could use different names for each thread )
    ''' </summary>
	<DataMember()>
    Public NickName As String

    ''' <summary>
    ''' The Computer Name of the Worker
    ''' </summary>
	<DataMember()>
    Public ComputerName As String

    ''' <summary>
    ''' The per cent of the current Jobs progress
    ''' </summary>
	<DataMember()>
    Public CurrentJobProgress As Integer

    ''' <summary>
    ''' Determines if this WorkerStatus object is compatible to this version.
    ''' </summary>
	<DataMember()>
	Public CompatibilityVersionNumber As Integer

    ''' <summary>
    ''' Gets or sets the time this status has been sent.
    ''' </summary>
	<DataMember()>
	Public TimeSent As DateTime

	<DataMember()>
	Public currentJobName As String

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Field-by-field copy. Strings are shared, which is harmless because they are immutable.
    ''' </summary>
    Public Sub New(ByVal source As WorkerStatus)
        WorkerID = source.WorkerID
        State = source.State
        CurrentWorkItem = source.CurrentWorkItem
        PendingWorkItemCount = source.PendingWorkItemCount
        NickName = source.NickName
        ComputerName = source.ComputerName
        CurrentJobProgress = source.CurrentJobProgress
        CompatibilityVersionNumber = source.CompatibilityVersionNumber
        TimeSent = source.TimeSent
        currentJobName = source.currentJobName
    End Sub

    ''' <summary>
    ''' Creates a new copy of the item.
    ''' </summary>
    Public Function Copy() As WorkerStatus
        Return New WorkerStatus(Me)
    End Function

    ''' <summary>
    ''' Encrypts all Encrypted Variables
    ''' </summary>
    Public Overrides Sub EncryptionImplementation(bfish As BlowFish)
        ' A single field is toggled. isEncrypted decides whether this pass decrypts or encrypts.
        If isEncrypted Then
            ComputerName = bfish.Decrypt_CBC(ComputerName, True)
        Else
            ComputerName = bfish.Encrypt_CBC(ComputerName)
        End If
    End Sub

    'IDisposable
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overrides Sub Dispose(disposing As Boolean)
        ' Nothing resets the Guids to Guid.Empty and TimeSent to DateTime.MinValue.
        If Not Me.disposedValue Then
            If disposing Then
                Me.WorkerID = Nothing
                Me.CurrentWorkItem = Nothing
                Me.ComputerName = Nothing
                Me.TimeSent = Nothing
                Me.currentJobName = Nothing
            End If
        End If
        Me.disposedValue = True
        MyBase.Dispose(disposing)
    End Sub
End Class
End Namespace

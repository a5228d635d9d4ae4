Imports System.Runtime.Serialization

Namespace TasPeerWCFComm
''' <summary>
''' A copy of a work item that another worker keeps, so the item can be restored when the worker
''' that took it stops answering.
''' </summary>
<DataContract>
Public Class WorkItemBackupRequest
    <DataMember> Public Property Item As WorkItem
    <DataMember> Public Property OriginalWorkerId As Guid
    <DataMember> Public Property BackupRequestTimeStamp As DateTime
    <DataMember> Public Property RestoreAt As DateTime
End Class
End Namespace

Imports System.IO
Imports System.Runtime.Serialization
Imports System.ServiceModel
Imports EDSL.Controls.Security.BlowFish

Namespace TasPeerWCFComm.FileTransfers
''' <summary>
''' A work file's path as it travels in a work item: either a path every worker opens itself, or a
''' path relative to a file server (FileTransferStreamer) that the worker downloads on first use.
''' Both paths are encrypted with the item.
''' </summary>
<DataContract>
Public Class DynFilePath
    Inherits EDSL.Controls.Security.Encryptable

    <DataMember> Private localPathField As String
    <DataMember> Private remotePathField As String
    <DataMember> Private endpointField As String

    Public Sub New()
    End Sub

    Public Sub New(ByVal localPath As String)
        localPathField = localPath
    End Sub

    Public Sub New(ByVal remotePath As String, ByVal endpointAddress As String)
        remotePathField = remotePath
        endpointField = endpointAddress
    End Sub

    Public Sub New(ByVal source As DynFilePath)
        localPathField = source.localPathField
        remotePathField = source.remotePathField
        endpointField = source.endpointField
        isEncrypted = source.isEncrypted
    End Sub

    Public ReadOnly Property IsRemote As Boolean
        Get
            Return Not String.IsNullOrEmpty(endpointField)
        End Get
    End Property

    ''' <summary>Where the file is (or will be) on this machine; a remote file is not fetched.</summary>
    Public ReadOnly Property LocalFilePathWithoutDownloading As String
        Get
            If IsRemote Then Return Path.Combine(Path.GetTempPath(), "TasPeerFiles", remotePathField)
            Return localPathField
        End Get
    End Property

    ''' <summary>The local path to open; a remote file is downloaded first when it is not here yet.</summary>
    Public ReadOnly Property FilePathToUse As String
        Get
            Dim local As String = LocalFilePathWithoutDownloading
            If IsRemote AndAlso Not File.Exists(local) Then
                Dim factory As New ChannelFactory(Of iFileTransfer)(FileTransferStreamer.CreateBinding(), New EndpointAddress(endpointField))
                Try
                    Directory.CreateDirectory(Path.GetDirectoryName(local))
                    Using input As Stream = factory.CreateChannel().GetFile(remotePathField), output As New FileStream(local, FileMode.Create, IO.FileAccess.Write)
                        input.CopyTo(output)
                    End Using
                Finally
                    factory.Close()
                End Try
            End If
            Return local
        End Get
    End Property

    Public Overrides Sub EncryptionImplementation(bfish As BlowFish)
        If isEncrypted Then
            If localPathField IsNot Nothing Then localPathField = bfish.Decrypt_CBC(localPathField, True)
            If remotePathField IsNot Nothing Then remotePathField = bfish.Decrypt_CBC(remotePathField, True)
        Else
            If localPathField IsNot Nothing Then localPathField = bfish.Encrypt_CBC(localPathField)
            If remotePathField IsNot Nothing Then remotePathField = bfish.Encrypt_CBC(remotePathField)
        End If
    End Sub
End Class
End Namespace

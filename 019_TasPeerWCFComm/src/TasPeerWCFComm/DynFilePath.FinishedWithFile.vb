Imports System.IO
Imports System.ServiceModel

Namespace TasPeerWCFComm.FileTransfers
Partial Public Class DynFilePath
    ''' <summary>
    ''' Called by a worker when its work on the file is done: a fetched remote file, now holding the results, is
    ''' pushed back to its file server under the same path; a path every worker opens itself needs nothing.
    ''' </summary>
    Public Sub FinishedWithFile()
        Dim local As String = LocalFilePathWithoutDownloading
        If Not IsRemote OrElse Not File.Exists(local) Then Exit Sub
        Dim factory As New ChannelFactory(Of iFileTransfer)(FileTransferStreamer.CreateBinding(), New EndpointAddress(endpointField))
        Try
            Using input As New FileStream(local, FileMode.Open, IO.FileAccess.Read)
                factory.CreateChannel().PushFile(New FileUploadMessage With {.FileName = remotePathField, .FileByteStream = input})
            End Using
        Finally
            factory.Close()
        End Try
    End Sub
End Class
End Namespace

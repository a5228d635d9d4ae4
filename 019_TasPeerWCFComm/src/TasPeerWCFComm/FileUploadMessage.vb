Imports System.ServiceModel

Namespace TasPeerWCFComm.FileTransfers
''' <summary>
''' A file sent to the file server: its path relative to the server's root, and its content.
''' </summary>
<MessageContract>
Public Class FileUploadMessage
    Implements IDisposable

    <MessageHeader(MustUnderstand:=True)>
    Public Property FileName As String

    <MessageBodyMember(Order:=1)>
    Public Property FileByteStream As IO.Stream

    Public Sub Dispose() Implements IDisposable.Dispose
        If FileByteStream IsNot Nothing Then
            FileByteStream.Close()
            FileByteStream = Nothing
        End If
    End Sub
End Class
End Namespace

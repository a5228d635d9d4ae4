Imports System.IO
Imports System.ServiceModel

Namespace TasPeerWCFComm.FileTransfers
''' <summary>
''' Serves the files of this machine's server repository to the workers (iFileTransfer): a file is
''' named by its path relative to the repository. The service is opened when the streamer is made.
''' </summary>
<ServiceBehavior(InstanceContextMode:=InstanceContextMode.Single, IncludeExceptionDetailInFaults:=True)>
Public Class FileTransferStreamer
    Implements iFileTransfer

    Public Const Port As Integer = 8733

    Private _host As ServiceHost

    ''' <summary>The folder the relative file names are resolved against.</summary>
    Public Property RootDirectory As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "CYDAFEN", "TAS", "ServerRepository")

    ''' <summary>The address the workers reach this server at.</summary>
    Public ReadOnly Property EndpointAddress As String

    Public Sub New(ByVal hostName As String)
        EndpointAddress = "net.tcp://" & If(hostName = "localhost", Environment.MachineName, hostName) & ":" & Port & "/TasFileTransfer"
        Try
            _host = New ServiceHost(Me)
            _host.AddServiceEndpoint(GetType(iFileTransfer), CreateBinding(), "net.tcp://" & hostName & ":" & Port & "/TasFileTransfer")
            _host.Open()
        Catch ex As Exception
            _host = Nothing
            logger.getLog.addEntry("Couldn't start the file server: " + ex.Message, EventLogEntryType.Warning, 64 + 30)
        End Try
    End Sub

    Friend Shared Function CreateBinding() As NetTcpBinding
        Dim binding As New NetTcpBinding(SecurityMode.None)
        binding.TransferMode = TransferMode.Streamed
        binding.MaxReceivedMessageSize = Integer.MaxValue
        binding.SendTimeout = New TimeSpan(0, 10, 0)
        binding.ReceiveTimeout = New TimeSpan(0, 10, 0)
        Return binding
    End Function

    Private Function FullPath(ByVal filename As String) As String
        Return Path.Combine(RootDirectory, filename)
    End Function

    Public Function SayHello(ByVal message As String) As String Implements iFileTransfer.SayHello
        Return message
    End Function

    Public Function GetFile(ByVal filename As String) As Stream Implements iFileTransfer.GetFile
        ' the file is closed before the reply goes (Mono's WCF disposes no returned stream), so it can be pushed back
        Using served As New FileStream(FullPath(filename), FileMode.Open, IO.FileAccess.Read, FileShare.ReadWrite)
            Dim copy As New MemoryStream()
            served.CopyTo(copy)
            copy.Position = 0
            Return copy
        End Using
    End Function

    Public Function GetFileSize(ByVal filename As String) As Integer Implements iFileTransfer.GetFileSize
        Return CInt(New FileInfo(FullPath(filename)).Length)
    End Function

    Public Sub PushFile(ByVal message As FileUploadMessage) Implements iFileTransfer.PushFile
        Dim target As String = FullPath(message.FileName)
        Directory.CreateDirectory(Path.GetDirectoryName(target))
        Using output As New FileStream(target, FileMode.Create, IO.FileAccess.Write)
            message.FileByteStream.CopyTo(output)
        End Using
    End Sub
End Class
End Namespace

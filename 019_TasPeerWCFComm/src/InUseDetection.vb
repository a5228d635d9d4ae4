Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text

''' <summary>
''' Finds the processes that hold given files open (the open file handles each process lists under
''' /proc/&lt;pid&gt;/fd).
''' </summary>
Public Class InUseDetection

    <DllImport("libc", SetLastError:=True)>
    Private Shared Function readlink(path As String, buf As Byte(), bufsiz As IntPtr) As IntPtr
    End Function

    Public Shared Function GetProcessesUsingFiles(ByVal filePaths As IList(Of String)) As List(Of Process)
        Dim result As New List(Of Process)
        Dim wanted As New HashSet(Of String)(filePaths.Select(Function(f) Path.GetFullPath(f)))
        If Not Directory.Exists("/proc") Then Return result
        For Each proc As Process In Process.GetProcesses()
            Try
                For Each fd As String In Directory.GetFiles(Path.Combine("/proc", proc.Id.ToString(), "fd"))
                    Dim buf(4095) As Byte
                    Dim n As Integer = CInt(readlink(fd, buf, New IntPtr(buf.Length)))
                    If n > 0 AndAlso wanted.Contains(Encoding.UTF8.GetString(buf, 0, n)) Then
                        result.Add(proc)
                        Exit For
                    End If
                Next
            Catch ex As Exception
                ' a process that ended or that this account cannot look into holds nothing we can see
            End Try
        Next
        Return result
    End Function
End Class

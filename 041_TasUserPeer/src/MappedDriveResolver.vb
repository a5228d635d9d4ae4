''' <summary>
''' Tells whether a folder lies on a network share, and gives its share (UNC) form: a path that already is a
''' share path is kept, a path on a mapped network drive is given as the drive's share plus the rest.
''' </summary>
Public Class MappedDriveResolver
    Public Shared Function isNetworkDrive(ByVal path As String) As Boolean
        If path.StartsWith("\\") OrElse path.StartsWith("//") Then Return True
        Try
            Return New IO.DriveInfo(IO.Path.GetPathRoot(IO.Path.GetFullPath(path))).DriveType = IO.DriveType.Network
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Shared Function ResolveToUNC(ByVal path As String) As String
        If Not isNetworkDrive(path) OrElse path.StartsWith("\\") OrElse path.StartsWith("//") Then Return path
        ' A mapped drive's share is kept per user under Network\<drive letter>, value RemotePath.
        Dim root As String = IO.Path.GetPathRoot(IO.Path.GetFullPath(path))
        Dim drive = My.Computer.Registry.CurrentUser.OpenSubKey("Network\" & root.TrimEnd(":"c, "\"c, "/"c))
        Dim share As String = If(drive Is Nothing, Nothing, CStr(drive.GetValue("RemotePath")))
        If String.IsNullOrEmpty(share) Then Return path
        Return share.TrimEnd("\"c) & "\" & path.Substring(root.Length)
    End Function
End Class

' Records one file as a path relative to the shared ProjectDirectory, together with the file's
' last-write time. Setting FilePath converts a full path to relative form through GetRelativePath,
' and reading it rebuilds an absolute path. ProjectDirectory therefore has to be set before
' either, and changing it later re-roots every stored file. Serialise writes the relative form and
' the stored time.
Imports System.IO
Imports TPDx2021
<ComClass()> _
Public Class FileDetails
    Implements TPDx2021.IXmlSerialise
    Public Sub New()

    End Sub
    Public Sub New(FullFilePath As String)
        ' FilePath is set first because UpdateLastModified reads it back to find the file on disk.
        FilePath = FullFilePath
        UpdateLastModified()
    End Sub

    Public ReadOnly Property FileName As String
        Get
            If FilePathField Is Nothing Then Return ""
            ' Takes the last segment of the stored relative path, so ".\Runs\A.tsd" gives "A.tsd".
            Return FilePathField.Split(Path.DirectorySeparatorChar).Last()
        End Get
    End Property

    Private ModifiedField As Date
    Public Property LastModified As Date
        Get
            Return ModifiedField
        End Get
        Set(value As Date)
            ModifiedField = value
        End Set
    End Property
    Public Sub UpdateLastModified()
        Dim fi As System.IO.FileInfo = New System.IO.FileInfo(FilePath)
        LastModified = fi.LastWriteTime
    End Sub

    Private FilePathField As String
    ''' <summary>
    ''' The paths keep their case (a lower-cased path names another folder on a case-sensitive file
    ''' system). Example: "C:\Proj\Runs\A.tsd" against "C:\Proj\" gives ".\Runs\A.tsd".
    ''' </summary>
    Public Shared Function GetRelativePath(FullPath As String, BasePath As String) As String
        If BasePath.EndsWith(Path.DirectorySeparatorChar) Then BasePath = BasePath.Substring(0, BasePath.Length - 1)
        If FullPath.EndsWith(Path.DirectorySeparatorChar) Then FullPath = FullPath.Substring(0, FullPath.Length - 1)
        ' Same folder or a descendant. For example, "C:\Proj" against "C:\Proj" gives ".".
        If FullPath = BasePath OrElse FullPath.StartsWith(BasePath & Path.DirectorySeparatorChar, StringComparison.Ordinal) Then
            Return "." & FullPath.Substring(BasePath.Length)
        Else
            Dim strStub As String = ""
            Dim strTest As String = BasePath
            Dim lastBackslash = strTest.LastIndexOf(Path.DirectorySeparatorChar)
            ' Walks up one parent of BasePath per pass, adding ..\ each time, until an ancestor
            ' occurs in FullPath. Example: "C:\Other\B.tsd" against "C:\Proj\Runs" misses
            ' "C:\Proj", matches "C:" and gives "..\..\Other\B.tsd". With no match, the absolute
            ' path is returned.
            Do While lastBackslash > 0
                strTest = strTest.Substring(0, lastBackslash)
                strStub = strStub & ".." & Path.DirectorySeparatorChar
                If FullPath.IndexOf(strTest) > -1 Then
                    If FullPath = strTest Then
                        Return FullPath.Replace(strTest, strStub.Substring(0, strStub.Length - 1))
                    Else
                        Return FullPath.Replace(strTest & If(FullPath = strTest, "", Path.DirectorySeparatorChar), strStub)
                    End If
                End If
                lastBackslash = strTest.LastIndexOf(Path.DirectorySeparatorChar, strTest.Length - 1)
            Loop
            Return FullPath
        End If

    End Function

    Public Shared ProjectDirectory As String
    Public Property FilePath As String
        Get
            ' Nothing or an empty string on either side yields "" instead of a path.
            If FilePathField = "" Or ProjectDirectory = "" Then Return ""
            Return System.IO.Path.GetFullPath(System.IO.Path.Combine(ProjectDirectory, FilePathField))
        End Get
        Set(strFullPath As String)
            FilePathField = GetRelativePath(strFullPath, ProjectDirectory)
        End Set
    End Property

    Public Sub Serialise(node As TPDx2021.XmlWrapper) Implements TPDx2021.IXmlSerialise.Serialise
        node.Serialise("Modified", ModifiedField)
        node.Serialise("FilePath", FilePathField)
    End Sub
End Class

Option Explicit On

Imports System.Diagnostics.CodeAnalysis
Imports System.IO
Imports System.Linq
Imports System.Xml.Serialization

<ComClass()>
Public Class FileDetails

    Public Sub New()
    End Sub
    ''' <summary>
    ''' ProjectDirectory must be set first, because the path is made relative to it here.
    ''' </summary>
    Public Sub New(FullFilePath As String)
        Me.FilePath = FullFilePath
    End Sub

    Public ReadOnly Property FileName As String
        Get
            If FilePathField Is Nothing Then Return ""
            Return FilePathField.Split(Path.DirectorySeparatorChar).Last
        End Get
    End Property

    Public ReadOnly Property LastModified As Date
        Get
            ' When FilePath is "", GetLastWriteTime throws. A missing file returns a fixed
            ' placeholder time instead of throwing.
            Return IO.File.GetLastWriteTime(FilePath)
        End Get
    End Property
    Private FilePathField As String
    Public Overloads Property FilePath As String
        Get
            'pseudo readonly property based on project path
            If FilePathField = "" OrElse ProjectDirectory = "" Then Return ""

            ' For example, with ProjectDirectory "C:\proj" and a stored value ".\a\m.tbd",
            ' this gives "C:\proj\a\m.tbd".
            Return Path.GetFullPath(Path.Combine(ProjectDirectory, FilePathField))
        End Get
        Set(value As String)
            ' If ProjectDirectory or value is Nothing, GetRelativePath throws.
            FilePathField = GetRelativePath(value, ProjectDirectory)
        End Set
    End Property
    ''' <summary>
    ''' This is shared, so changing it re-bases every FileDetails at once.
    ''' </summary>
    Public Shared ProjectDirectory As String
    Public Shared Function GetRelativePath(FullPath As String, BasePath As String) As String
        If BasePath.EndsWith(Path.DirectorySeparatorChar) Then BasePath = BasePath.Substring(0, BasePath.Length - 1)
        If FullPath.EndsWith(Path.DirectorySeparatorChar) Then FullPath = FullPath.Substring(0, FullPath.Length - 1)

        ' For example, base "c:\proj" and full path "c:\proj\a\m.tbd" give ".\a\m.tbd".
        If FullPath = BasePath OrElse FullPath.StartsWith(BasePath & Path.DirectorySeparatorChar, StringComparison.Ordinal) Then
            'a simple string substitution should work if we're dealing with files in the project directory or below
            Return FullPath.Replace(BasePath, ".")
        Else
            'checking for cases where the files we're dealing with are "above" project folder.
            'Not a 100% sure i'm doing this right, but my thinking is that I check progressively shorter substrings of BasePath until we
            '(hopefully) we end up dealing with a directory that IS a parent of givenpath.  If that's satisfied, then we can do the sub
            'replacement and finally handle whether or not to prepend another "up one directory" (..\) to the relative path.
            Dim Updir As String = ""
            Dim tempbase As String = BasePath
            Dim subDirIndex As Integer = tempbase.LastIndexOf(Path.DirectorySeparatorChar)
            ' For example, base "c:\proj\sub" and full path "c:\proj\x\m.tbd" give
            ' "..\x\m.tbd". A path on another drive falls through to the full path.
            While subDirIndex > 0
                tempbase = tempbase.Substring(0, subDirIndex)
                Updir += ".." & Path.DirectorySeparatorChar
                If FullPath.IndexOf(tempbase) > -1 Then
                    ' When the full path is the ancestor itself, the trailing "\" is dropped,
                    ' giving "..".
                    If FullPath = tempbase Then
                        Return FullPath.Replace(tempbase, Updir.Substring(0, Updir.Length - 1))
                    End If
                    Return FullPath.Replace(tempbase & If(FullPath = tempbase, "", Path.DirectorySeparatorChar), Updir)
                Else
                    subDirIndex = tempbase.LastIndexOf(Path.DirectorySeparatorChar, tempbase.Length - 1)
                End If
            End While
        End If

        'fallback:  return the fullpath.
        Return FullPath
    End Function

    Public Property NPOType As NPOType

End Class

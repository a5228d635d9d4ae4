Imports System.Runtime.InteropServices
Imports TPDx

''' <summary>
''' Represents a file and contains the necessary logic for updating
''' the model based on changes to the file. E.g. TPD
''' March 2012
''' </summary>
<ClassInterface(ClassInterfaceType.None)> _
Public Class FileDetails : Implements IXmlSerialise

#Region "Public Fields"
    ''' <summary>
    ''' Shared by every FileDetails and Run. Paths are stored relative to it, so it must be set
    ''' before any path is assigned or read. While it is empty, FilePath returns "".
    ''' </summary>
    Public Shared ProjectDirectory As String
#End Region

#Region "Private fields"
    Private ModifiedField As Date  'Used to determine if file requires updating
    Private FilePathField As String 'Storing as a string to maintain object oriented approach
#End Region

#Region "Constructor"
    Public Sub New()
    End Sub

    Public Sub New(ByVal FullFilePath As String)
        ' Stored relative to ProjectDirectory. An empty ProjectDirectory makes FilePath "", and
        ' the FileInfo call in UpdateLastModified then throws.
        Me.FilePath = FullFilePath  'In order to save storage space and allow system portability, save a relative path
        Me.UpdateLastModified()
    End Sub
#End Region

#Region "Public Properties"
    Public ReadOnly Property FileName() As String
        Get
            If FilePathField Is Nothing Then
                Return ""
            Else
                Return FilePathField.Split(IO.Path.DirectorySeparatorChar).Last()
            End If
        End Get
    End Property

    Public Property LastModified() As Date
        Get
            Return ModifiedField
        End Get
        Set(ByVal value As Date)
            ModifiedField = value
        End Set
    End Property

    Public Sub UpdateLastModified()
        ' FileInfo does not throw for a missing file. LastWriteTime then holds the library's
        ' placeholder time, not an error.
        Dim f As New System.IO.FileInfo(FilePath)
        Me.LastModified = f.LastWriteTime
    End Sub

    Public Property FilePath() As String
        Get
            ' In VB, Nothing = "" is True, so a Nothing field or directory also gives "".
            If FilePathField = "" Or ProjectDirectory = "" Then
                Return ""
            Else
                ' GetFullPath folds the "." and "..\" segments written by GetRelativePath back
                ' into an absolute path.
                Return System.IO.Path.GetFullPath(System.IO.Path.Combine(ProjectDirectory, FilePathField))
            End If
        End Get
        Set(ByVal strFullPath As String)
            FilePathField = GetRelativePath(strFullPath, ProjectDirectory)
        End Set
    End Property
#End Region

#Region "Public Methods"
    Public Shared Function GetRelativePath(ByVal FullPath As String, ByVal BasePath As String) As String
        ' Make sure that the specified base path doesn't end with "\" .
        ' If it does, just remove it. We will add it back later.
        If BasePath.EndsWith(IO.Path.DirectorySeparatorChar) Then
            BasePath = BasePath.Substring(0, BasePath.Length - 1)
        End If

        ' Also, make sure that the full path doesn't end with "\" .
        ' If it does, just remove it.
        If FullPath.EndsWith(IO.Path.DirectorySeparatorChar) Then
            FullPath = FullPath.Substring(0, FullPath.Length - 1)
        End If

        'If the full path is the base path or lies inside it, then we know that we
        'only need to make some minor amendments (replacing folder path with "." or ".." as appropriate)
        If FullPath = BasePath OrElse FullPath.StartsWith(BasePath & IO.Path.DirectorySeparatorChar, StringComparison.Ordinal) Then
            ' For example, c:\proj\runs\a.tsd with base c:\proj gives .\runs\a.tsd.
            Return "." & FullPath.Substring(BasePath.Length)
        Else
            'Assume that there is some common path between the two, but that we are ascending
            Dim RelativePath As String = ""
            Dim strCommonPath As String = BasePath
            Dim Index As Integer = strCommonPath.LastIndexOf(IO.Path.DirectorySeparatorChar)

            'Keep rising up the folders until we find one that is part of full path
            'This will add one ".." for every folder that is different in the base path
            While Index > 0
                strCommonPath = strCommonPath.Substring(0, Index)

                RelativePath = RelativePath & ".." & IO.Path.DirectorySeparatorChar

                If FullPath.IndexOf(strCommonPath) > -1 Then

                    ' The full path is itself an ancestor of the base. For example, c:\proj with
                    ' base c:\proj\sub gives "..", with no trailing "\".
                    If FullPath = strCommonPath Then
                        Return FullPath.Replace(strCommonPath, RelativePath.Substring(0, RelativePath.Length - 1))
                    Else
                        ' For example, c:\proj\other\x.tsd with base c:\proj\sub gives
                        ' ..\other\x.tsd.
                        Return FullPath.Replace(strCommonPath & If(FullPath = strCommonPath, "", IO.Path.DirectorySeparatorChar), RelativePath)
                    End If

                End If

                Index = strCommonPath.LastIndexOf(IO.Path.DirectorySeparatorChar, strCommonPath.Length - 1)
            End While

            'No common path. Return the full path.
            Return FullPath
        End If
    End Function
#End Region

#Region "XML Serialisation"
    Public Sub Serialise(node As TPDx.XmlWrapper) Implements IXmlSerialise.Serialise
        node.Serialise("Modified", ModifiedField)
        node.Serialise("FilePath", FilePathField)
    End Sub
#End Region

End Class

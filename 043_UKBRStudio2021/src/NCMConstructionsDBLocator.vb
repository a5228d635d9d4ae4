' Finds the newest constructions database file for one year among the .tcd files in a fixed
' database folder under the shared documents folder. ListAllTCDFiles collects the candidate paths.
' FindLatestNCMConstructionsVersion filters them by a file-name pattern and year, then ranks the
' captured version strings with VersionComparer. GetLatestNCMConstructionsVersion runs this for
' 2021.
Imports System.IO

Public Class NCMConstructionsDBLocator
    Private Const strDatabaseName As String = "NCMConstructions_v6.1e (Part L 2021).tcd"

    Private Shared Function GetPublicFolder() As String
        Return Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments)
    End Function

    Private Shared Function ExpectedTasDatabaseDirectory() As String
        Return Path.Combine(GetPublicFolder(), "Tas Data", "Databases")
    End Function

    Private Shared Function ListAllTCDFiles() As List(Of String)
        Dim databaseDirectory = ExpectedTasDatabaseDirectory()

        ' A missing folder yields an empty list rather than an error, so the search then returns
        ' Nothing.
        If Not Directory.Exists(databaseDirectory) Then Return New List(Of String)

        Dim allFiles = Directory.GetFiles(databaseDirectory, "*.tcd")

        Dim filesList As New List(Of String)
        For Each file In allFiles
            filesList.Add(file)
        Next

        Return filesList
    End Function

    ''' <summary>
    ''' Any exception, including a version string that cannot be parsed, is swallowed and reported
    ''' as Nothing, the same as finding no match.
    ''' </summary>
    Public Shared Function GetLatestNCMConstructionsVersion() As String
        Try
            Return FindLatestNCMConstructionsVersion(ListAllTCDFiles(), 2021)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    Public Shared Function GetExpectedNCMConstructionsName() As String
        Return strDatabaseName
    End Function

    ''' <summary>
    ''' Group 1 captures the version text after "_v" and group 2 the four-digit year. Only paths
    ''' that match and have the requested year remain, and the highest version wins. An empty or
    ''' unmatched list gives Nothing.
    ''' </summary>
    Public Shared Function FindLatestNCMConstructionsVersion(filePaths As List(Of String), year As Integer) As String
        Return filePaths _
            .Select(Function(filePath) New With {.FileName = filePath, .Match = Text.RegularExpressions.Regex.Match(filePath, "NCMConstructions_v([\d\.a-z]+) \(Part L (\d{4})\).tcd")}) _
            .Where(Function(x) x.Match.Success) _
            .Select(Function(x) New VersionInfo(x.FileName, x.Match.Groups(1).Value, Integer.Parse(x.Match.Groups(2).Value))) _
            .ToList() _
            .Where(Function(x) x.Year = year) _
            .OrderByDescending(Function(x) x.Year) _
            .ThenByDescending(Function(x) x.Version, New VersionComparer) _
            .FirstOrDefault()?.FileName
    End Function

    Private Class VersionComparer
        Implements IComparer(Of String)

        ''' <summary>
        ''' A trailing letter becomes an extra numeric component by its position from "a". For
        ''' example, "6.1e" becomes "6.1.5", which ranks above "6.1d" (6.1.4). Strings that
        ''' System.Version cannot parse throw.
        ''' </summary>
        Public Function Compare(x As String, y As String) As Integer Implements IComparer(Of String).Compare
            Dim convertToComparable As Func(Of String, String) = Function(version)
                                                                     If Char.IsLetter(version.Last) Then
                                                                         Dim letterPosition = AscW(version.Last) - AscW("a") + 1
                                                                         version = version.Substring(0, version.Length - 1) & "." & letterPosition.ToString
                                                                     End If

                                                                     Return version
                                                                 End Function
            Dim vX = New Version(convertToComparable(x))
            Dim vY = New Version(convertToComparable(y))

            Return vX.CompareTo(vY)
        End Function
    End Class

    ''' <summary>
    ''' Pairs a matching file's full path with its captured version text and year.
    ''' </summary>
    Private Class VersionInfo
        Public Sub New(fileName As String, version As String, year As Integer)

            Me.FileName = fileName
            Me.Version = version
            Me.Year = year
        End Sub

        Public Property FileName As String
        Public Property Version As String
        Public Property Year As Integer

    End Class

End Class

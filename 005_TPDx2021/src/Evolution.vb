''' <summary>
''' Converts project files with a .tpdx2013 extension into .tpdx2021 files and returns every other
''' path unchanged, except plain .tpdx, which is refused with an exception. EvolveTPDx2013 copies
''' the file and pulls the copy's "database" zip entry into memory. RenameClasses then streams that
''' text line by line into a temporary file, which replaces the entry in the copy. For each line,
''' RenameClasses first retargets TPDx type names and then runs every XMLClassEvolver over it.
''' </summary>
Public Module Evolution

    Public Function NeedsEvolving(fpath As String)
        Dim extension As String = GetExtensionLower(fpath)
        Return (extension = ".tpdx" Or extension = ".tpdx2013")
    End Function

    Public Function EvolveFile(fpath As String) As String

        If Not NeedsEvolving(fpath) Then Return fpath

        Dim extension As String = GetExtensionLower(fpath)

            If extension = ".tpdx" Then
                Throw New Exception("This wizard cannot be used to evolve tpdx files.")
            End If

            If extension = ".tpdx2013" Then
                Return EvolveTPDx2013(fpath)
            End If

            Return fpath
    End Function

    Private Function GetExtensionLower(fpath As String)
        Return IO.Path.GetExtension(fpath).ToLower
    End Function

    ''' <summary>
    ''' Only the copy at the .tpdx2021 path is opened and saved, and the source file is only read.
    ''' On any failure the copy is deleted before the exception is rethrown.
    ''' </summary>
    Private Function EvolveTPDx2013(fpath As String) As String

        Dim newFilePath As String = IO.Path.ChangeExtension(fpath, ".tpdx2021")

        If IO.File.Exists(newFilePath) Then
            Throw New Exception($"The following file:{vbCrLf}{fpath}{vbCrLf}{vbCrLf}Has already been converted to a TPDx2021 file.")
        End If

        IO.File.Copy(fpath, newFilePath)
        fpath = newFilePath

        Dim tempfile = IO.Path.GetTempFileName

        Try
            Using zip = Ionic.Zip.ZipFile.Read(fpath)
                Using stream = New IO.MemoryStream()
                    Using converted = New IO.FileStream(tempfile, IO.FileMode.Open)
                        Dim output = New IO.StreamWriter(converted)

                        zip.Item("database").Extract(stream)
                        stream.Seek(0, IO.SeekOrigin.Begin)

                        RenameClasses(stream, output)
                        ' AddEntry reads the stream from its current position when Save runs, so
                        ' the stream is rewound first. Save also stays inside the Using blocks so
                        ' the temp file is still open at that point.
                        converted.Seek(0, IO.SeekOrigin.Begin)

                        zip.RemoveEntry("database")
                        zip.AddEntry("database", converted)
                        zip.Save()
                    End Using
                End Using
            End Using
        Catch ex As Exception
            MsgBox($"Error Opening File: {ex.Message}")
            IO.File.Delete(newFilePath)
            Throw
        Finally
            IO.File.Delete(tempfile)
        End Try

        Return newFilePath
    End Function

    ''' <summary>
    ''' Lines containing HourlyValues are copied unchanged. Disposing the reader also closes
    ''' inputStream, while outputStream is only flushed and stays with the caller.
    ''' </summary>
    Public Sub RenameClasses(inputStream As IO.MemoryStream, outputStream As IO.StreamWriter)
        Dim classRegex = New Text.RegularExpressions.Regex("__TYPE__=""TPDx\.(.*)""", Text.RegularExpressions.RegexOptions.Compiled)
        Dim evolvers = New List(Of XMLClassEvolver) From {
                New XMLClassEvolver("FuelSource_v1", "FuelSource"),
                New XMLClassEvolver("ResultSet_v1", "ResultSet"),
                New XMLClassEvolver("sysExtractOnly_v1", "sysExtractOnly"),
                New XMLClassEvolver("PVPanel_v1", "PVPanel")
            }

        Using sr = New IO.StreamReader(inputStream)
            Dim line As String
            Do
                line = sr.ReadLine()

                If line IsNot Nothing AndAlso Not line.Contains("HourlyValues") Then

                    If classRegex.IsMatch(line) Then
                        ' Example: __TYPE__="TPDx.Model" becomes __TYPE__="TPDx2021.Model",
                        ' keeping the captured name.
                        line = classRegex.Replace(line, $"__TYPE__=""TPDx2021.{classRegex.Match(line).Groups(1).Value}""")
                    End If

                    For Each evolver In evolvers
                        line = evolver.EvolveLine(line)
                    Next
                End If

                outputStream.WriteLine(line)

            Loop Until line Is Nothing

            outputStream.Flush()

        End Using
    End Sub


End Module

' Collects equivalent SFP results per system, writes them to a CSV file beside the project's TPD
' file, then opens that file with its associated program. WriteFile writes a short header, then
' two blank lines and one block for each SystemData in SystemDataCol order. ClearData empties both
' levels of collection.
Imports TPDx
Imports EDSL.Controls
Imports Karvonite40
Imports System.IO
Imports System.Environment
Imports System.Windows.Forms
Imports System.Collections.ObjectModel


Public Class EquivalentSFP
    Implements IXmlSerialise

    Public Sub WriteFile(fs As FileSet)
        Try

            ' The output path is the TPD path with its file name replaced by Equivalent SFP.csv.
            ' It is stored on the result set, so the open step below uses the same path.
            fs.ResultSet.EquivalentSFPFile.FilePath = Replace(fs.ParentRun.ActualFileSet.TPDFile.FilePath, fs.ParentRun.ActualFileSet.TPDFile.FileName, "Equivalent SFP.csv")
            Using oWrite As StreamWriter = New StreamWriter(fs.ResultSet.EquivalentSFPFile.FilePath)
            Dim oneline As String

            'initial text
            oneline = "This file contains the DSM calculated equivalent SFP values. "
            oWrite.WriteLine(oneline)
            oneline = "These values are required as input for use with the SBEM method"
            oWrite.WriteLine(oneline)
            oneline = "to accurately model fan energy. "
            oWrite.WriteLine(oneline)

            For Each sysData As SystemData In Me.SystemDataCol
                oWrite.WriteLine("")
                oWrite.WriteLine("")
                sysData.WriteData(oWrite)
            Next

            oWrite.Close()
            End Using
        Catch ex As Exception
            ' Write errors are shown in a message box and not rethrown, and the open step below
            ' still runs afterwards.
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "Error")
        End Try
        ' The file is launched only if it exists; any error from starting it is ignored.
        If EDSL.Controls.FileAccess.TryOpenFile(fs.ResultSet.EquivalentSFPFile.FilePath) Then
            Try
                If System.IO.File.Exists(fs.ResultSet.EquivalentSFPFile.FilePath) Then
                    Process.Start(fs.ResultSet.EquivalentSFPFile.FilePath)
                End If
            Catch ex As Exception
            End Try
        End If
    End Sub

    Public Sub ClearData()
        For Each sysData As SystemData In Me.SystemDataCol
            ' Each system's fans are cleared first, so a SystemData still referenced elsewhere is
            ' left empty as well.
            sysData.FanDataCol.Clear()
        Next
        Me.SystemDataCol.Clear()
    End Sub

    Public Property SystemDataCol As New Collection(Of SystemData)

    Public Sub Serialise(node As XmlWrapper) Implements IXmlSerialise.Serialise
        node.Serialise(Of SystemData)("SystemDataCol", SystemDataCol)

    End Sub
End Class

''' <summary>
''' Saves zone data as zone data files: each a zip holding one spreadsheet (.xlsx) per zone, either all zones
''' in one file or one file per zone named after the zone.
''' </summary>
Public Class CBDMDataSaver
    Public Shared Sub SaveData(ByVal args As CBDMDataSaveArgs)
        Dim tempDir As String = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString())
        IO.Directory.CreateDirectory(tempDir)
        Try
            Dim sheets As New List(Of String)
            For Each zone As CBDMZone In args.Zones
                Dim sheet As String = IO.Path.Combine(tempDir, zone.GUID & ".xlsx")
                zone.Save(sheet, args.WzdData)
                sheets.Add(sheet)
            Next
            If args.SingleFileName IsNot Nothing Then
                WriteZip(IO.Path.Combine(args.DirectoryName, args.SingleFileName), sheets)
            Else
                For i As Integer = 0 To args.Zones.Count - 1
                    Dim name As String = String.Join("_", args.Zones(i).Name.Split(IO.Path.GetInvalidFileNameChars()))
                    WriteZip(IO.Path.Combine(args.DirectoryName, name & My.Resources.defaultCBDMFileExtension), {sheets(i)})
                Next
            End If
        Finally
            IO.Directory.Delete(tempDir, True)
        End Try
    End Sub

    Private Shared Sub WriteZip(ByVal path As String, ByVal sheets As IEnumerable(Of String))
        Using zip As New Ionic.Zip.ZipFile()
            For Each sheet In sheets
                zip.AddFile(sheet, "")
            Next
            zip.Save(path)
        End Using
    End Sub
End Class

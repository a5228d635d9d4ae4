' Round-trips zone lighting through the Excel export and import. Exported values land back on the
' zone with the matching name, the NCM maximum illuminance is written to row 2, column 13, and a
' sheet lacking the zone-name column yields a single critical feedback.
Imports UKBRData2021

Public Class LightingExcelTests
    <Fact>
    Public Sub ExportedSheetImportsBackIntoTheZones()
        Dim z As New Zone() With {.Name = "Office 1"}
        z.CurrentLights.MaintenanceFactor = 0.8
        z.CurrentLights.DesignIlluminance = 500
        ' The export returns the path of the workbook it wrote; each test deletes that file in
        ' Finally.
        Dim path = New ExportLightingToExcel().ExportLightingDataToExcel(New List(Of Zone) From {z})
        Try
            Assert.True(File.Exists(path))
            Dim other As New Zone() With {.Name = "Office 1"}
            Dim stranger As New Zone() With {.Name = "Store"}
            ' The unmatched zone comes first, so a match by position instead of by name would fill
            ' the wrong zone; its missing row must not produce critical feedback.
            Dim zones As New List(Of Zone) From {stranger, other}
            Dim feedback = New ImportLightingFromExcel().ImportLightingDataFromExcel(path, zones).ToList()

            Assert.Equal(0.8, other.CurrentLights.MaintenanceFactor, 6)
            Assert.Equal(500, other.CurrentLights.DesignIlluminance, 6)
            Assert.DoesNotContain(feedback, Function(f) f.Severity = FeedbackType.Critical)
        Finally
            File.Delete(path)
        End Try
    End Sub

    <Fact>
    Public Sub ExportKeepsTheNcmMaxIlluminanceInItsColumn()
        Dim z As New Zone() With {.Name = "Office 1"}
        z.CurrentLights.NCMMaxIlluminance = 750
        Dim path = New ExportLightingToExcel().ExportLightingDataToExcel(New List(Of Zone) From {z})
        Try
            Using doc As New SpreadsheetLight.SLDocument(path)
                ' Row 1 holds the headers, so row 2 is the one zone's row; the value is compared
                ' as the string "750".
                Assert.Equal("750", doc.GetCellValueAsString(2, 13))
            End Using
        Finally
            File.Delete(path)
        End Try
    End Sub

    <Fact>
    Public Sub SheetWithoutZoneNameColumnIsRefused()
        Dim path = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".xlsx")
        Dim doc As New SpreadsheetLight.SLDocument()
        ' The only header is "Room", so no column carries the zone name.
        doc.SetCellValue(1, 1, "Room")
        doc.SetCellValue(2, 1, "Office 1")
        doc.SaveAs(path)
        Try
            Dim z As New Zone() With {.Name = "Office 1"}
            Dim feedback = New ImportLightingFromExcel().ImportLightingDataFromExcel(path, New List(Of Zone) From {z}).ToList()
            ' The refusal is exactly one critical message, not one per row.
            Assert.Single(feedback)
            Assert.Equal(FeedbackType.Critical, feedback(0).Severity)
        Finally
            File.Delete(path)
        End Try
    End Sub
End Class

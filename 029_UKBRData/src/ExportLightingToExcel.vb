' Writes one spreadsheet row per zone's lighting settings into a temporary .xlsx file and returns
' that file's path. ExportLightingDataToExcel gets a file name first, then SetColumnHeaders writes
' row 1. It fills rows from 2 downward with each zone's display strings, wraps the filled block in
' a styled table and saves it. Every helper writes into the shared doc field, so the helpers must
' run within one export, between a fresh document and the save.
Imports SpreadsheetLight

Public Class ExportLightingToExcel
    ''' <summary>
    ''' The workbook shared by all helpers. It is replaced by a new empty one after each save, so
    ''' one instance can export again without carrying over earlier rows.
    ''' </summary>
    Private doc As New SLDocument()

    Public Function ExportLightingDataToExcel(zonesList As List(Of Zone)) As String
        Dim ExportFileName As String
        ' Row 1 holds the headers, so zone data starts at row 2. After the loop, RowCount is one
        ' past the last row written.
        Dim RowCount As Integer = 2

        ExportFileName = GenerateTempExcelFile()

        SetColumnHeaders()

        ' These columns must stay in the same order as the headers in SetColumnHeaders. Most
        ' values are preformatted strings from the zone's CurrentLights, so placeholders such as
        ' "-" land in the sheet as text.
        For Each currentZone In zonesList
            doc.SetCellValue(RowCount, 1, currentZone.Name)
            doc.SetCellValue(RowCount, 2, currentZone.CurrentLights.APDFullStr)
            doc.SetCellValue(RowCount, 3, currentZone.CurrentLights.DLCFullStr)
            doc.SetCellValue(RowCount, 4, currentZone.CurrentLights.ConstantIlluminanceControlStr)
            doc.SetCellValue(RowCount, 5, currentZone.EffStr)
            doc.SetCellValue(RowCount, 6, currentZone.CurrentLights.MaintenanceFactorStr)
            doc.SetCellValue(RowCount, 7, currentZone.CurrentLights.GeneralLightingGainStr)
            ' MinimumPercentage is passed as a number rather than a string, so this cell holds a
            ' numeric value whatever the daylight control setting.
            doc.SetCellValue(RowCount, 8, currentZone.CurrentLights.MinimumPercentage)
            doc.SetCellValue(RowCount, 9, currentZone.CurrentLights.DLFStr)
            doc.SetCellValue(RowCount, 10, currentZone.CurrentLights.DesignIlluminance.ToString)
            doc.SetCellValue(RowCount, 11, currentZone.CurrentLights.TargetIlluminance.ToString)
            doc.SetCellValue(RowCount, 12, currentZone.CurrentLights.ParaPwrStr)
            doc.SetCellValue(RowCount, 13, currentZone.CurrentLights.SensorTimerFullStr)
            doc.SetCellValue(RowCount, 14, currentZone.CurrentLights.AreaCutStr)
            doc.SetCellValue(RowCount, 15, currentZone.CurrentLights.DispEffStr)
            doc.SetCellValue(RowCount, 16, currentZone.CurrentLights.DispATSFullStr)

            RowCount += 1
        Next

        ' The table spans the header plus every data row. With three zones, rows 2 to 4 are
        ' filled, RowCount ends at 5, and the table covers rows 1 to 4 across 16 columns. With an
        ' empty list it covers the header row alone.
        AddStyle21TableToSpreadsheet(1, 1, RowCount - 1, 16)

        Try
            doc.SaveAs(ExportFileName)
        Finally
            doc.Dispose()
            doc = New SLDocument()
        End Try

        Return ExportFileName
    End Function

    ''' <summary>
    ''' GetTempFileName creates an empty .tmp file. That file is deleted and only its name is reused
    ''' with the .xlsx extension, so nothing exists at the returned path until SaveAs writes it.
    ''' </summary>
    Private Function GenerateTempExcelFile() As String
        Dim TempFileName As String = System.IO.Path.GetTempFileName
        System.IO.File.Delete(TempFileName)
        Return TempFileName.Replace(".tmp", ".xlsx")
    End Function

    ''' <summary>
    ''' Marks the given cell range as a table with the Light21 style and a highlighted first column,
    ''' then auto-fits the widths of every column in that range.
    ''' </summary>
    Private Sub AddStyle21TableToSpreadsheet(StartRowIndex As Integer, StartColumnIndex As Integer, EndRowIndex As Integer, EndColumnIndex As Integer)
        Dim tbl As SLTable

        tbl = doc.CreateTable(StartRowIndex, StartColumnIndex, EndRowIndex, EndColumnIndex)
        tbl.SetTableStyle(SLTableStyleTypeValues.Light21)
        tbl.HasFirstColumnStyled = True
        doc.InsertTable(tbl)

        doc.AutoFitColumn(StartColumnIndex, EndColumnIndex)
    End Sub

    ''' <summary>
    ''' Writes the row 1 titles. Each column number here matches one SetCellValue call in
    ''' ExportLightingDataToExcel.
    ''' </summary>
    Private Sub SetColumnHeaders()
        doc.SetCellValue(1, 1, "Zone Name")
        doc.SetCellValue(1, 2, "APD")
        doc.SetCellValue(1, 3, "Daylight Control")
        doc.SetCellValue(1, 4, "Constant Illuminance Control")
        doc.SetCellValue(1, 5, "Lighting Efficacy")
        doc.SetCellValue(1, 6, "Maintenance Factor")
        doc.SetCellValue(1, 7, "General Lighting Gain (W/m2)")
        doc.SetCellValue(1, 8, "Minimum Percentage Gain (%)")
        doc.SetCellValue(1, 9, "Daylight Factor (%)")
        doc.SetCellValue(1, 10, "Design Illuminance (Lux)")
        doc.SetCellValue(1, 11, "NCM Activity Room Illuminance (Lux)")
        doc.SetCellValue(1, 12, "Parasitic Power (W/m2)")
        doc.SetCellValue(1, 13, "Photocell on Timer Clock")
        doc.SetCellValue(1, 14, "Area Cut Off (m)")
        doc.SetCellValue(1, 15, "Display Lighting Efficacy")
        doc.SetCellValue(1, 16, "Automatic time Switching Control on Display Lighting")
    End Sub
End Class

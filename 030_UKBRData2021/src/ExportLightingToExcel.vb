Imports SpreadsheetLight

''' <summary>
''' Writes one header row and one row per zone, then formats the range as a table.
''' </summary>
Public Class ExportLightingToExcel
	''' <summary>
	''' Disposed after each save and replaced by a fresh document for the next call.
	''' </summary>
	Private doc As New SLDocument()
	''' <summary>
	''' Exports all the lighting data for every zone in the passed list
	''' to excel, and returns the path of the excel document
	''' </summary>
	''' <param name="zonesList"></param>
	''' <returns>The path of the temporary excel document</returns>
	Public Function ExportLightingDataToExcel(zonesList As List(Of Zone)) As String

		Dim fpath = GenerateTempExcelFile()

		SetColumnHeaders()

		' Row 1 holds the headers, so zone data starts at row 2.
		Dim rowIndex = 2
		For Each currentZone In zonesList
			doc.SetCellValue(rowIndex, 1, currentZone.Name)

			doc.SetCellValue(rowIndex, 2, currentZone.CurrentLights.APDFullStr)
			doc.SetCellValue(rowIndex, 3, currentZone.CurrentLights.DLCFullStr)
			doc.SetCellValue(rowIndex, 4, currentZone.CurrentLights.ConstantIlluminanceControlStr)
			doc.WriteNumericIfNumeric(rowIndex, 5, currentZone.EffStr)
			doc.SetCellValueNumeric(rowIndex, 6, currentZone.CurrentLights.MaintenanceFactorStr)
			doc.WriteNumericIfNumeric(rowIndex, 7, currentZone.CurrentLights.GeneralLightingGainStr)
			doc.WriteNumericIfNumeric(rowIndex, 8, CStr(currentZone.CurrentLights.MinimumPercentage))
			doc.WriteNumericIfNumeric(rowIndex, 9, currentZone.CurrentLights.DLFStr)
			doc.WriteNumericIfNumeric(rowIndex, 10, currentZone.CurrentLights.DesignIlluminance.ToString())
			doc.WriteNumericIfNumeric(rowIndex, 11, currentZone.CurrentLights.NCMTargetIlluminance.ToString)
			doc.WriteNumericIfNumeric(rowIndex, 12, currentZone.CurrentLights.NCMMinIlluminance.ToString())
			doc.WriteNumericIfNumeric(rowIndex, 13, currentZone.CurrentLights.NCMMaxIlluminance.ToString())
			doc.WriteNumericIfNumeric(rowIndex, 14, currentZone.CurrentLights.ParaPwrStr)
			doc.WriteNumericIfNumeric(rowIndex, 15, currentZone.CurrentLights.SensorTimerFullStr)
			doc.WriteNumericIfNumeric(rowIndex, 16, currentZone.CurrentLights.AreaCutStr)
			doc.WriteNumericIfNumeric(rowIndex, 17, currentZone.CurrentLights.DispEffStr)
			doc.WriteNumericIfNumeric(rowIndex, 18, currentZone.CurrentLights.DispATSFullStr)
			rowIndex += 1
		Next

		' Covers the headers plus every zone row. With 3 zones rowIndex ends at 5, so rows 1 to 4
		' are included. An empty list gives the header row only.
		AddStyle21TableToSpreadsheet(1, 1, rowIndex - 1, 18)

		Try
			doc.SaveAs(fpath)
		Finally
			doc.Dispose()
			doc = New SLDocument()
		End Try
		Return fpath
	End Function
	Private Function GenerateTempExcelFile() As String
		' The temp name is reused with an .xlsx extension, e.g. "tmp1A2B.tmp" -> "tmp1A2B.xlsx";
		' the empty .tmp file that GetTempFileName creates is deleted.
		Dim TempFileName As String = IO.Path.GetTempFileName
		IO.File.Delete(TempFileName)
		Return TempFileName.Replace(".tmp", ".xlsx")
	End Function

	Private Sub AddStyle21TableToSpreadsheet(StartRowIndex As Integer, StartColumnIndex As Integer, EndRowIndex As Integer, EndColumnIndex As Integer)
		Dim tbl As SLTable = doc.CreateTable(StartRowIndex, StartColumnIndex, EndRowIndex, EndColumnIndex)
		tbl.SetTableStyle(SLTableStyleTypeValues.Light21)
		tbl.HasFirstColumnStyled = True
		doc.InsertTable(tbl)
		doc.AutoFitColumn(StartColumnIndex, EndColumnIndex)
	End Sub

	''' <summary>
	''' Sets the column headers for the exported excel table
	''' </summary>
	Private Sub SetColumnHeaders()
		' ImportLightingFromExcel finds its columns by text in these headers, so rewording a
		' header can stop that column from being imported.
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
		doc.SetCellValue(1, 12, "NCM Activity Min Illuminance (Lux)")
		doc.SetCellValue(1, 13, "NCM Activity Max Illuminance (Lux)")
		doc.SetCellValue(1, 14, "Parasitic Power (W/m2)")
		doc.SetCellValue(1, 15, "Photocell on Timer Clock")
		doc.SetCellValue(1, 16, "Area Cut Off (m)")
		doc.SetCellValue(1, 17, "Display Lighting Efficacy")
		doc.SetCellValue(1, 18, "Automatic time Switching Control on Display Lighting")

	End Sub

End Class

Imports System.Linq.Expressions
Imports System.Reflection

Imports SpreadsheetLight

''' <summary>
''' Reads a sheet laid out like the export and writes the values into each matching zone's
''' CurrentLights. Problems are collected as feedback rather than thrown.
''' </summary>
Public Class ImportLightingFromExcel
	Private feedbackField As List(Of ImportLightingFromExcelFeedback) = New List(Of ImportLightingFromExcelFeedback)
	Private infoReaders As New List(Of ILightingInfoReader)
	''' <summary>
	''' Attempt to import lighting data from the spreadsheet
	''' specified by filepath through the given zonesList.
	''' Returns feedback on the import process, including normal info
	''' messages like: 
	''' 'Checking zone with name [ZoneName]'
	''' as well as warnings/errors, specifying any properties
	''' that failed to import.
	''' </summary>
	Public Function ImportLightingDataFromExcel(filepath As String, ByRef zonesList As List(Of Zone)) As IEnumerable(Of ImportLightingFromExcelFeedback)
		' Feedback from an earlier call is dropped. The returned list is this same field.
		feedbackField.Clear()
		infoReaders.Clear()
		If Not IO.File.Exists(filepath) Then
			feedbackField.Add(New ImportLightingFromExcelFeedback($"Excel document does not exist: {filepath}", FeedbackType.Critical))
			Return feedbackField
		End If

		Using doc As New SLDocument(filepath)
		Dim ZoneNameCell = doc.LocateCell("Zone Name")
		' Without a Zone Name column no row can be matched, so the import stops with a single
		' Critical entry.
		If ZoneNameCell Is Nothing Then
			feedbackField.Add(New ImportLightingFromExcelFeedback("Could not find the 'Zone Name' column; is this spreadsheet in the correct format?", FeedbackType.Critical))
			Return feedbackField
		End If

		'read in column reader objects that can parse the values in each 
		'column into the correct types
		SetupInfoReader(Function(x As ZoneLightingDetails) x.APD, doc, "APD", feedbackField)
		SetupInfoReader(Function(x As ZoneLightingDetails) x.DaylightControl, doc, "Daylight Control", feedbackField)
		SetupInfoReader(Function(x As ZoneLightingDetails) x.bConstantIlluminanceControl, doc, "Constant Illuminance Control", feedbackField)
		SetupInfoReader(Function(x As ZoneLightingDetails) x.LampEfficacy, doc, "Lighting Efficacy", feedbackField)
		SetupInfoReader(Function(x As ZoneLightingDetails) x.MaintenanceFactor, doc, "Maintenance Factor", feedbackField)
		SetupInfoReader(Function(x As ZoneLightingDetails) x.LampGeneralPowerDensity, doc, "General Lighting Gain", feedbackField)
		SetupInfoReader(Function(x As ZoneLightingDetails) x.MinimumPercentage, doc, "Minimum Percentage Gain", feedbackField)
		SetupInfoReader(Function(x As ZoneLightingDetails) x.DesignIlluminance, doc, "Design Illuminance", feedbackField)
		SetupInfoReader(Function(x As ZoneLightingDetails) x.ParasiticPower, doc, "Parasitic Power", feedbackField)
		SetupInfoReader(Function(x As ZoneLightingDetails) x.PhotocellOnTimerClock, doc, "Timer Clock", feedbackField)
		SetupInfoReader(Function(x As ZoneLightingDetails) x.AreaCutOff, doc, "Area Cut Off", feedbackField)
		SetupInfoReader(Function(x As ZoneLightingDetails) x.DisplayLightingLampEfficacy, doc, "Display Lighting Efficacy", feedbackField)
		SetupInfoReader(Function(x As ZoneLightingDetails) x.DisplayLightingATS, doc, "Automatic time Switching", feedbackField)

		'enumerate all the zones in the spreadsheet
		Dim AllZoneRows = getAllZones(ZoneNameCell, doc)
		For Each excelZone In AllZoneRows
			' Zones match on exact name, and the first project zone with that name wins.
			Dim ProjectZone = (From x In zonesList Where x.Name = excelZone.ZoneName).FirstOrDefault
			If ProjectZone Is Nothing Then
				feedbackField.Add(New ImportLightingFromExcelFeedback($"Zone with name: {excelZone.ZoneName} is in the excel sheet but could not be found in the project.",
										FeedbackType.Warning, excelZone.ZoneName))
				Continue For
			End If

			Dim LightingDetails = ProjectZone.CurrentLights
			For Each infoReader As ILightingInfoReader In infoReaders
				' A bad cell skips only that property, so the other columns and zones still
				' import.
				Try
					infoReader.ReadAndSetValue(doc, excelZone.row, LightingDetails)
				Catch ex As Exception
					feedbackField.Add(New ImportLightingFromExcelFeedback($"Error setting value for zone {excelZone.ZoneName}: {ex.Message}",
											FeedbackType.Warning, excelZone.ZoneName))
				End Try

			Next

		Next
		End Using

		Return feedbackField
	End Function

	''' <summary>
	''' Locates the column with the passed column header in the spreadsheet,
	''' and sets up an ILightingInfoReader to read values from that column 
	''' and set the corresponding property on a ZoneLightingDetail object.
	''' </summary>
	Private Sub SetupInfoReader(Of T, K)(prop As Expression(Of Func(Of K, T)), doc As SLDocument, columnHeader As String, ByRef feedback As List(Of ImportLightingFromExcelFeedback))
		Dim cell = doc.LocateCell(columnHeader)
		' A missing column gets a warning and no reader, so it is skipped for every zone.
		If cell Is Nothing Then
			feedback.Add(New ImportLightingFromExcelFeedback($"Failed to locate column: {columnHeader}. No data will be imported for this column, for any zone.",
									FeedbackType.Warning))
			Return
		End If

		infoReaders.Add(New BitOfLightingInfoReader(Of T, K)(cell.column, prop))
	End Sub

	''' <summary>
	''' Gets all the zones from the document, starting with the first row
	''' after ZoneNameCell, and skipping/ignoring zones that do not have
	''' names (or are blank)
	''' </summary>
	''' <param name="ZoneNameCell">The cell that contains the corresponding "Zone Name" column header</param>
	Private Function getAllZones(ZoneNameCell As ExcelCellReference, doc As SLDocument) As List(Of ZoneRow)
		Dim res As New List(Of ZoneRow)
		' Scanning starts on the row below the header, in the same column.
		Dim rowIndex = ZoneNameCell.row + 1
		Dim blankCount As Integer = 0
		Do
			Dim zoneName = doc.GetCellValueAsString(rowIndex, ZoneNameCell.column)
			' blankCount counts every blank since the header, not just a consecutive run. The 11th
			' blank ends the scan.
			If String.IsNullOrEmpty(zoneName) Then
				'if more than 10 blanks, assume end of zone rows
				blankCount += 1
				If blankCount > 10 Then
					Exit Do
				End If
			Else
				res.Add(New ZoneRow(rowIndex, ZoneNameCell.column, zoneName))
			End If
			rowIndex += 1
		Loop
		Return res
	End Function
End Class
Public Class ImportLightingFromExcelFeedback
	Public Property Message As String
	Public Property Severity As FeedbackType
	Public Property Zone As String
	Public Sub New(message As String, severity As FeedbackType, Optional Zone As String = "")
		Me.Message = message
		Me.Severity = severity
		Me.Zone = Zone
	End Sub
End Class
''' <summary>
''' Position of a zone's name cell plus the name itself. Its row is used to read the other columns.
''' </summary>
Public Class ZoneRow
	Inherits ExcelCellReference
	Public ZoneName As String
	Sub New(row As Integer, column As Integer, ZoneName As String)
		MyBase.New(row, column)
		Me.ZoneName = ZoneName
	End Sub
End Class

''' <summary>
''' One reader per located column. It reads the cell in a given row and sets the property named by
''' the lambda.
''' </summary>
Public Class BitOfLightingInfoReader(Of T, K)
	Implements ILightingInfoReader
	Private columnIndex As Integer
	Private propertyField As Expression(Of Func(Of K, T))

	Public Sub New(Column As Integer, [property] As Expression(Of Func(Of K, T)))
		columnIndex = Column
		propertyField = [property]
	End Sub
	Public Sub ReadAndSetValue(Of T0)(doc As SLDocument, rowIndex As Integer, target As T0) Implements ILightingInfoReader.ReadAndSetValue
		'gets the object that was sent to the constructor as property, and the corresponding PropertyInfo
		Dim propInfo As PropertyInfo
		' When the property access is wrapped in a conversion, the body is a UnaryExpression whose
		' operand holds the member.
		If TypeOf propertyField.Body Is MemberExpression Then
			propInfo = TryCast(CType(propertyField.Body, MemberExpression).Member, PropertyInfo)
		Else
			propInfo = TryCast(CType(CType(propertyField.Body, UnaryExpression).Operand, MemberExpression).Member, PropertyInfo)
		End If

		If GetType(T) Is GetType(Single) OrElse GetType(T) Is GetType(Double) Then
			'number
			Dim isEfficacy = propInfo.Name.Equals("LampEfficacy")
			Dim sval = doc.GetCellValueAsString(rowIndex, columnIndex)
			' For LampEfficacy only, "-" turns bEfficacyLightingFunc off and leaves the value
			' unchanged. Any other text turns it on.
			If isEfficacy Then CType(CObj(target), ZoneLightingDetails).bEfficacyLightingFunc = (sval <> "-")
			' "-" leaves the property as it was.
			If sval = "-" Then Return
			Dim dval As Double = 0
			' TryParse uses the current culture, so whether "1,5" or "1.5" parses depends on the
			' machine's locale.
			If Not Double.TryParse(sval, dval) Then
				Throw New Exception($"Not a number:  {sval} in row {rowIndex}, column {columnIndex}")
			End If

			Dim originalValue = propInfo.GetValue(target)
			propInfo.SetValue(target, dval)
			' Any property whose name contains "efficacy", the display one included, marks the
			' lamp UserDefined only when the value changes. For example, 60 -> 65 marks it, but 60
			' -> 60 does not.
			If propInfo.Name.ToLower.Contains("efficacy") AndAlso originalValue <> dval Then
				CType(CObj(target), ZoneLightingDetails).LampType = ZoneLampType.UserDefined
			End If
		ElseIf GetType(T) Is GetType(Boolean) Then
			'boolean
			Dim bval As Boolean = False
			' Lower-cased, so "Yes" and "TRUE" are accepted.
			Dim s = doc.GetCellValueAsString(rowIndex, columnIndex).ToLower
			If s.Equals("-") Then Return
			If s.Equals("yes") OrElse s.Equals("true") OrElse s.Equals("1") Then
				bval = True
			ElseIf s.Equals("no") OrElse s.Equals("false") OrElse s.Equals("0") Then
				bval = False
			Else
				Throw New Exception($"Unexpected value: {s} when setting {propInfo.Name}")
			End If
			propInfo.SetValue(target, bval)
		ElseIf GetType(T).IsEnum Then
			Dim sVal = doc.GetCellValueAsString(rowIndex, columnIndex)
			' Only these two enum types are handled. A column of any other enum type sets nothing.
			If GetType(T) Is GetType(APDType) Then
				Dim aval As APDType = APDTypeHelperMethods.APDTypeFromString(sVal)
				propInfo.SetValue(target, aval)
			ElseIf GetType(T) Is GetType(DaylightControlType) Then
				Dim dval As DaylightControlType = APDTypeHelperMethods.DaylightControlTypeFromString(sVal)
				propInfo.SetValue(target, dval)
			End If
		End If
	End Sub
End Class

' Loads each internal condition of the active document into a clsLCTIC row, binds the rows to
' dgvMain, and greys the cells that do not apply to each row's control type and calculation
' method. Users edit the rows by hand or by pasting clipboard text, can export the visible columns
' as CSV, and on Apply the rows are written back into profile 9 of each condition's internal gain.
' ICDataList is the shared state: the grid, sorting, validation and Apply all work on it. The
' global noConvert flag is set while profiles are read or written. ReadyToGo stays False until
' loading succeeds, so cell edits are not handled before then.
Option Explicit On

Imports TBD
Imports TasConv

Friend Class frmMain

	''' <summary>
	''' Backs dgvMain. Sorting replaces it with a new sorted list and rebinds it, so code that reads
	''' it later sees the same objects in the new order.
	''' </summary>
	Dim ICDataList As List(Of clsLCTIC)
	''' <summary>
	''' Blocks CellValueChanged handling until the load has finished and the rows have had their
	''' first styling.
	''' </summary>
	Dim ReadyToGo As Boolean = False
	''' <summary>
	''' Holds the direction the next header click will apply. It starts at Descending, so the first
	''' click on column 0 sorts by Name from Z to A and then flips this to Ascending.
	''' </summary>
	Dim sortOrder As System.ComponentModel.ListSortDirection = System.ComponentModel.ListSortDirection.Descending


	''' <summary>
	''' The form stays disabled unless ImportAllICs succeeds. A failed import leaves it unusable,
	''' and the import's own error path closes the tool.
	''' </summary>
	Private Sub frmMain_Load(eventSender As Object, eventArgs As EventArgs) Handles MyBase.Load

		Me.Enabled = False


		' If the converter fails, the exception is swallowed and myUnitsSystem keeps whatever
		' value it held before.
		Try
			Dim TasCnv As TasConverter
			TasCnv = New TasConverter
			myUnitsSystem = TasCnv.GetGeneralSystem()
		Catch ex As Exception

		End Try

		NameDataGridViewTextBoxColumn.HeaderText = FmtStr("LBL_InternalCondition")
		ControlTypeDataGridViewTextBoxColumn.HeaderText = FmtStr("LBL_ControlType")
		CalculationMethodDataGridViewTextBoxColumn.HeaderText = FmtStr("LBL_CalculationMethod")
		PIRFactorDataGridViewTextBoxColumn.HeaderText = FmtStr("LBL_PIRFactor01")
		MaintenanceFactorDataGridViewTextBoxColumn.HeaderText = FmtStr("LBL_MaintenanceFactor01")
		TimerClockDataGridViewCheckBoxColumn.HeaderText = FmtStr("LBL_TimerClock")
		MinPercentageGainDataGridViewTextBoxColumn.HeaderText = FmtStr("LBL_MinimumPercentageGainPC")
		SkipDataGridViewCheckBoxColumn.HeaderText = FmtStr("LBL_Skip")
		EfficacyDataGridViewTextBoxColumn.HeaderText = FmtStr("LBL_EfficacyLMW")

		' A units value of 1 picks the FC/FT2 header labels, and any other value picks LX/M2. The
		' same test chooses between the two description dialogs when a Details button is clicked.
		If myUnitsSystem = 1 Then
			MinIlluminanceDataGridViewTextBoxColumn.HeaderText = FmtStr("LBL_MinimumIlluminanceFC")
			TargetIlluminanceDataGridViewTextBoxColumn.HeaderText = FmtStr("LBL_TargetIlluminanceFC")
			AreaCutOffDataGridViewTextBoxColumn.HeaderText = FmtStr("LBL_AreaCutoffFT2")
			MaxGainDataGridViewTextBoxColumn.HeaderText = FmtStr("LBL_MaximumGainWFT2")
			MinGainDataGridViewTextBoxColumn.HeaderText = FmtStr("LBL_MinimumGainWFT2")
			EfficiencyDataGridViewTextBoxColumn.HeaderText = FmtStr("LBL_EfficiencyWFT2100FC")
			DisplayLightingGainDataGridViewTextBoxColumn.HeaderText = FmtStr("LBL_DisplayLightingGainWFT2")
			ParasiticPowerDataGridViewTextBoxColumn.HeaderText = FmtStr("LBL_ParasiticPowerWFT2")
			UnoccupiedGainDataGridViewTextBoxColumn.HeaderText = FmtStr("LBL_UnoccupiedGainWFT2")
		Else
			MinIlluminanceDataGridViewTextBoxColumn.HeaderText = FmtStr("LBL_MinimumIlluminanceLX")
			TargetIlluminanceDataGridViewTextBoxColumn.HeaderText = FmtStr("LBL_TargetIlluminanceLX")
			AreaCutOffDataGridViewTextBoxColumn.HeaderText = FmtStr("LBL_AreaCutoffM2")
			MaxGainDataGridViewTextBoxColumn.HeaderText = FmtStr("LBL_MaximumGainWM2")
			MinGainDataGridViewTextBoxColumn.HeaderText = FmtStr("LBL_MinimumGainWM2")
			EfficiencyDataGridViewTextBoxColumn.HeaderText = FmtStr("LBL_EfficiencyWM2100LX")
			DisplayLightingGainDataGridViewTextBoxColumn.HeaderText = FmtStr("LBL_DisplayLightingGainWM2")
			ParasiticPowerDataGridViewTextBoxColumn.HeaderText = FmtStr("LBL_ParasiticPowerWM2")
			UnoccupiedGainDataGridViewTextBoxColumn.HeaderText = FmtStr("LBL_UnoccupiedGainWM2")
		End If

		DetailButton.HeaderText = FmtStr("LBL_ShowDetails")
		DetailButton.Text = FmtStr("LBL_Details")
		DetailButton.UseColumnTextForButtonValue = True

		Me.Text = FmtStr("LBL_LightingControlTool")
		btnApply.Text = FmtStr("LBL_ApplyToTBD")
		btnExcelOutput.Text = FmtStr("LBL_CSVExport")

		' The combo item texts are the same localised labels that ImportAllICs assigns and that
		' GreyArrayFromControlAndCalc and SanityCheckInputs compare against, so the text of any
		' label must match everywhere it is used. Clearing first avoids duplicate entries.
		Dim col As DataGridViewComboBoxColumn = dgvMain.Columns(1)
		col.Items.Clear()
		col.Items.Add(FmtStr("LBL_NoControl"))
		col.Items.Add(FmtStr("LBL_ManualControl"))
		col.Items.Add(FmtStr("LBL_PhotocellControl"))

		Dim col2 As DataGridViewComboBoxColumn = dgvMain.Columns(2)
		col2.Items.Clear()
		col2.Items.Add(FmtStr("LBL_GainMethod"))
		col2.Items.Add(FmtStr("LBL_EfficiencyMethod"))
		col2.Items.Add(FmtStr("LBL_EfficacyNCM2010"))
		col2.Items.Add(FmtStr("LBL_EfficacyNCMEng2013"))
		col2.Items.Add(FmtStr("LBL_EfficacyNCMWal2014"))
		col2.Items.Add(FmtStr("LBL_EfficacyNCM2021"))

		' UpdateAllMnemonics runs before RefreshAllRows, and ReadyToGo is set last, so value
		' changes raised while the rows are bound and styled do not trigger RefreshRow.
		If ImportAllICs() Then
			UpdateAllMnemonics()
			RefreshAllRows()
			Me.Enabled = True
			ReadyToGo = True
		End If

	End Sub
	''' <summary>
	''' Uses the culture's list separator as the field delimiter. For example, under a culture whose
	''' separator is ";", every field is followed by ";" and a different filter label is shown.
	''' </summary>
	Private Sub btnExcelOutput_Click(eventSender As Object, eventArgs As EventArgs) Handles btnExcelOutput.Click

		Try
			Dim SysSeparator As String = System.Globalization.CultureInfo.CurrentCulture.TextInfo.ListSeparator

			If (SysSeparator = ",") Then
				dlgCSVOutput.Filter = FmtStr("FMT_CSVFilter", "(*.CSV)|*.CSV")
			Else
				dlgCSVOutput.Filter = FmtStr("FMT_CSVFilterSC", "(*.CSV)|*.CSV")
			End If
			' Clearing FileName makes a cancelled dialog leave it empty, which the test below
			' treats as "do nothing".
			dlgCSVOutput.FileName = ""
			dlgCSVOutput.InitialDirectory = CurDir()
			dlgCSVOutput.ShowDialog()


			If (Not dlgCSVOutput.FileName = "") Then
				Dim output As System.IO.StreamWriter

				output = New System.IO.StreamWriter(dlgCSVOutput.FileName)

				' Writes the header line from the visible columns, skipping index 18. Every field,
				' the last one included, is followed by the separator.
				For Each column As DataGridViewColumn In dgvMain.Columns
					If (column.Index <> 18) Then
						If column.Visible Then
							output.Write(column.HeaderText)
							output.Write(SysSeparator)
						End If
					End If

				Next

				' Each data row starts with a CRLF rather than ending with one, so the file has no
				' trailing newline. Cells use the same column filter as the header, so fields stay
				' aligned with it.
				For Each row As DataGridViewRow In dgvMain.Rows
					output.Write(vbCrLf)
					For Each column As DataGridViewColumn In dgvMain.Columns
						If (column.Index <> 18) Then
							If column.Visible Then
								' Values are written as their text. A value holding the separator or a quote
								' is enclosed in quotes, with its quotes doubled.
								Dim fieldText As String = Convert.ToString(row.Cells(column.Index).Value)
								' Example with separator ";": the text a;b becomes "a;b", and 5"x
								' becomes "5""x".
								If fieldText.Contains(SysSeparator) OrElse fieldText.Contains("""") Then
									fieldText = """" & fieldText.Replace("""", """""") & """"
								End If
								output.Write(fieldText)
								output.Write(SysSeparator)
							End If
						End If
					Next
				Next
				output.Close()
			End If


		Catch
			' Any failure while opening or writing the file lands here and shows one generic
			' message.
			MsgBox(FmtStr("STR_CSVFail"), MsgBoxStyle.Exclamation, FmtStr("LBL_LightingControlTool"))
			Exit Sub
		End Try

	End Sub

	''' <summary>
	''' Two cases are handled. A click on a button-column cell in a data row opens the description
	''' for that row in the current units. A click on the header of column 0 (RowIndex -1) re-sorts
	''' ICDataList by Name.
	''' </summary>
	Private Sub dgvMain_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvMain.CellContentClick

		If TypeOf CType(sender, DataGridView).Columns(e.ColumnIndex) Is DataGridViewButtonColumn AndAlso e.RowIndex >= 0 Then
			If (myUnitsSystem = 1) Then
				ShowFunctionDescriptionUS(e.RowIndex)
			Else
				ShowFunctionDescription(e.RowIndex)
			End If
		End If

		If (e.RowIndex = -1 AndAlso e.ColumnIndex = 0) Then
			If sortOrder = ComponentModel.ListSortDirection.Ascending Then
				' OrderBy returns a new list, so ICDataList is reassigned and rebound.
				' RefreshAllRows then reapplies the grey styling to the rebound rows.
				ICDataList = ICDataList.OrderBy(Function(x) x.Name).ToList()
				sortOrder = ComponentModel.ListSortDirection.Descending
			Else
				ICDataList = ICDataList.OrderByDescending(Function(x) x.Name).ToList()
				sortOrder = ComponentModel.ListSortDirection.Ascending
			End If

			dgvMain.DataSource = ICDataList
			RefreshAllRows()
		End If

	End Sub

	''' <summary>
	''' Re-greys only the edited row. A change of control type, method or the skip box therefore
	''' updates that row's styling at once.
	''' </summary>
	Private Sub dgvMain_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles dgvMain.CellValueChanged
		If ReadyToGo Then
			RefreshRow(e.RowIndex)
		End If


	End Sub

	''' <summary>
	''' Copies the grid's clipboard content for the current selection. Any exception, for example
	''' from an empty selection, is ignored.
	''' </summary>
	Private Sub CopyItem_Click(sender As Object, e As EventArgs) Handles CopyItem.Click
		Try
			Clipboard.SetDataObject(dgvMain.GetClipboardContent)
		Catch ex As Exception

		End Try
	End Sub

	Private Sub PasteItem_Click(sender As Object, e As EventArgs) Handles PasteItem.Click
		PasteClipboard()
	End Sub

	''' <summary>
	''' Any runtime error jumps to L1 and ends the tool through ErrorAndExit. Validation and the
	''' all-skipped check run before anything is written, so a rejected Apply leaves the document
	''' unchanged.
	''' </summary>
	Private Sub btnApply_Click(sender As Object, e As EventArgs) Handles btnApply.Click
		On Error GoTo L1
		If Not SanityCheckInputs() Then
			Exit Sub
		End If


		' The loop stops at the first row that is not skipped. An empty list leaves the flag True
		' and gives the all-skipped message.
		Dim allcouldbeskipped As Boolean = True
		For Each elt As clsLCTIC In ICDataList
			If elt.Skip = False Then
				allcouldbeskipped = False
				Exit For
			End If
		Next
		If allcouldbeskipped Then
			MsgBox(FmtStr("STR_AllSetToSkip"), MsgBoxStyle.OkOnly, FmtStr("LBL_LightingControlTool"))
			Exit Sub
		End If

		Dim prof As TBD.profile
		Dim mainfactor As Single

		For Each elt As clsLCTIC In ICDataList

			' The mnemonic and function string are rebuilt for every row, skipped ones included.
			' Only rows with Skip False use them below, and that code depends on them being
			' current.
			elt.UpdateMnemonic()
			elt.GenerateFunctionString()

			If elt.Skip = False Then

				noConvert = True

				' Finds the condition by its Name, so names must resolve in the document. It edits
				' the same profile 9 that ImportAllICs read.
				prof = tbdActiveDoc.Building.GetICByName(elt.Name).GetInternalGain.GetProfile(9)
				'Finds whether the internal condition is time scheduled or not and assigns profile type accordingly.
				If elt.Mnemonic = "aaaaa" Then
					Select Case prof.type
						Case TBD.ProfileTypes.Hourly, TBD.ProfileTypes.HourlyChangeToKeepValue
							prof.type = TBD.ProfileTypes.Hourly
						Case TBD.ProfileTypes.Monthly, TBD.ProfileTypes.MonthlyChangeToKeepValue
							prof.type = TBD.ProfileTypes.Monthly
						Case TBD.ProfileTypes.DailyChangeToKeepValue, TBD.ProfileTypes.Daily
							prof.type = TBD.ProfileTypes.Daily
					End Select
					prof.factor = 1
					prof.setbackValue = 0
					' mainfactor is the wanted maximum divided by the profile's current maximum.
					' For example, MaxGain 12 over a peak of 8 gives 1.5, which becomes the factor
					' for Monthly and Daily profiles. An Hourly profile instead takes MaxGain
					' directly as its value.
					mainfactor = elt.MaxGain / prof.GetExtremeValue(True)
					' When the profile's maximum is 0, the type is forced to Hourly and the value
					' set to MaxGain, so scaling is not used.
					If prof.GetExtremeValue(True) = 0 Then
						prof.type = TBD.ProfileTypes.Hourly
						prof.value = elt.MaxGain 'need for case where profile is schedule.
					Else
						Select Case prof.type
							Case TBD.ProfileTypes.Hourly
								prof.value = elt.MaxGain
							Case TBD.ProfileTypes.Monthly
								prof.factor = mainfactor
							Case TBD.ProfileTypes.Daily
								prof.factor = mainfactor
						End Select
					End If
				Else
					' Every other mnemonic switches the profile to the ChangeToKeepValue form of
					' its type and stores the function string built by GenerateFunctionString
					' above. The factor is reset to 1 so the function output is not scaled.
					Select Case prof.type
						Case TBD.ProfileTypes.Hourly, TBD.ProfileTypes.HourlyChangeToKeepValue
							prof.type = TBD.ProfileTypes.HourlyChangeToKeepValue
						Case TBD.ProfileTypes.Monthly, TBD.ProfileTypes.MonthlyChangeToKeepValue
							prof.type = TBD.ProfileTypes.MonthlyChangeToKeepValue
						Case TBD.ProfileTypes.Daily, TBD.ProfileTypes.DailyChangeToKeepValue
							prof.type = TBD.ProfileTypes.DailyChangeToKeepValue
					End Select
					prof.factor = 1
					prof.setbackValue = 0
					prof.[function] = elt.LFuncString
				End If

				' Cleared for each written row, so noConvert is False again once a row's profile
				' has been changed.
				noConvert = False
			End If
		Next

		' On success the tool reports and closes, so the grid is not used again after Apply.
		MsgBox(FmtStr("STR_ICSuccess"), MsgBoxStyle.OkOnly, FmtStr("LBL_LightingControlTool"))
		ExitLCT()

		Exit Sub

L1:
		ErrorAndExit()

	End Sub

	''' <summary>
	''' Builds one clsLCTIC for each internal condition by parsing profile 9's function string. It
	''' returns True only after binding the list. It returns False when there are no conditions,
	''' when a method code is unknown, or (by the default value) after a runtime error sends control
	''' to L21.
	''' </summary>
	Private Function ImportAllICs() As Boolean
		On Error GoTo L21

		' Kept True while profile values are read and set back to False just before returning
		' True.
		noConvert = True

		ICDataList = New List(Of clsLCTIC)

		' If the condition at index 0 is missing, the document has no conditions, so the tool says
		' so and exits.
		If tbdActiveDoc.Building.GetIC(0) Is Nothing Then
			MsgBox(FmtStr("STR_NoICs"), MsgBoxStyle.OkOnly, FmtStr("LBL_LightingControlTool"))
			ExitLCT()
			Return False

		End If

		Dim i As Long
		i = 0
		' Walks the indices from 0 until GetIC returns Nothing, so a gap in the indices ends the
		' import there.
		Do Until tbdActiveDoc.Building.GetIC(i) Is Nothing

			Dim myCls As New clsLCTIC

			Dim myIC As TBD.InternalCondition
			myIC = tbdActiveDoc.Building.GetIC(i)

			Dim internalgain As TBD.InternalGain
			internalgain = myIC.GetInternalGain

			Dim prof As TBD.profile

			Dim functionsplit() As String
			Dim val1 As String

			prof = internalgain.GetProfile(9)

			' Only the three ChangeToKeepValue types carry a comma-separated function string.
			' Field 0 selects the layout, and each case below reads its own field positions.
			Select Case prof.type
				Case ProfileTypes.HourlyChangeToKeepValue, ProfileTypes.DailyChangeToKeepValue, ProfileTypes.MonthlyChangeToKeepValue
					functionsplit = CType(prof.[function], String).Split(CType(",", Char))
					val1 = functionsplit(0)

					myCls.Name = myIC.name

					Select Case val1

						' In the "nlcle" layout, fields 2–5 hold the PIR factor, efficacy, target
						' illuminance and display-lighting gain. Fields 6 and 7 hold the
						' maintenance factor and the method code. A string with fewer than eight
						' fields (UBound below 7) gets NCM2010 and a maintenance factor of 1.
						Case "nlcle"
							myCls.ControlType = FmtStr("LBL_NoControl")
							If UBound(functionsplit) < 7 Then
								myCls.CalculationMethod = FmtStr("LBL_EfficacyNCM2010")
								myCls.MaintenanceFactor = "1"
							Else
								' Method codes "0" to "3" map, in order, to the four efficacy
								' methods. Any other code ends the tool and returns False.
								Select Case functionsplit(7)
									Case "0"
										myCls.CalculationMethod = FmtStr("LBL_EfficacyNCM2010")
									Case "1"
										myCls.CalculationMethod = FmtStr("LBL_EfficacyNCMEng2013")
									Case "2"
										myCls.CalculationMethod = FmtStr("LBL_EfficacyNCMWal2014")
									Case "3"
										myCls.CalculationMethod = FmtStr("LBL_EfficacyNCM2021")
									Case Else
										ErrorAndExit()
										Return False
								End Select
								myCls.MaintenanceFactor = functionsplit(6)
							End If

							' Gains come from the profile's extremes rather than from the string.
							' Efficiency is MaxGain×100/Target; for example, 10 and 500 give 2.
							' MinPercentageGain is MinGain×100/MaxGain; for example, 3 and 12 give
							' 25. It is left unset when MaxGain is 0.
							myCls.MinIlluminance = 0
							myCls.TargetIlluminance = functionsplit(4)
							myCls.Efficacy = functionsplit(3)
							myCls.AreaCutOff = 30
							myCls.PIRFactor = functionsplit(2)
							myCls.MaxGain = prof.GetExtremeValue(True)
							myCls.MinGain = prof.GetExtremeValue(False)
							If (CType(myCls.TargetIlluminance, Double) <> 0) Then
								myCls.Efficiency = CType(myCls.MaxGain, Double) * 100 / CType(myCls.TargetIlluminance, Double)
							Else
								myCls.Efficiency = 0
							End If
							myCls.TimerClock = False
							If (CType(myCls.MaxGain, Double) <> 0) Then
								myCls.MinPercentageGain = CType(myCls.MinGain, Double) * 100 / CType(myCls.MaxGain, Double)
							End If
							myCls.DisplayLightingGain = functionsplit(5)
							myCls.ParasiticPower = "0"
							myCls.UnoccupiedGain = "0"

						' In the "mlclg" layout, fields 2–6 hold the minimum illuminance, target
						' illuminance, maximum gain, minimum gain and area cut-off. Here the gains
						' come from the string, not the profile.
						Case "mlclg"

							myCls.ControlType = FmtStr("LBL_ManualControl")
							myCls.CalculationMethod = FmtStr("LBL_GainMethod")
							myCls.MinIlluminance = functionsplit(2)
							myCls.TargetIlluminance = functionsplit(3)
							myCls.Efficacy = "60"
							myCls.AreaCutOff = functionsplit(6)
							myCls.PIRFactor = "1"
							myCls.MaintenanceFactor = "1"
							myCls.MaxGain = functionsplit(4)
							myCls.MinGain = functionsplit(5)

							If Not (CType(myCls.TargetIlluminance, Double) = 0) Then
								myCls.Efficiency = CType(myCls.MaxGain, Double) * 100 / CType(myCls.TargetIlluminance, Double)
							Else
								myCls.Efficiency = 0
							End If

							myCls.TimerClock = False
							If Not (CType(myCls.MaxGain, Double) = 0) Then
								myCls.MinPercentageGain = CType(myCls.MinGain, Double) * 100 / CType(myCls.MaxGain, Double)
							End If
							myCls.DisplayLightingGain = "0"
							myCls.ParasiticPower = "0"
							myCls.UnoccupiedGain = "0"

						' In the "mlcle" layout, fields 2–10 hold the PIR factor, efficacy,
						' minimum percentage gain, target, area cut-off, display gain, parasitic
						' power, maintenance factor and method code. A string with fewer than
						' eleven fields gets NCM2010 and a maintenance factor of 1.
						Case "mlcle"
							myCls.ControlType = FmtStr("LBL_ManualControl")
							If UBound(functionsplit) < 10 Then
								myCls.CalculationMethod = FmtStr("LBL_EfficacyNCM2010")
								myCls.MaintenanceFactor = "1"
							Else
								Select Case functionsplit(10)
									Case "0"
										myCls.CalculationMethod = FmtStr("LBL_EfficacyNCM2010")
									Case "1"
										myCls.CalculationMethod = FmtStr("LBL_EfficacyNCMEng2013")
									Case "2"
										myCls.CalculationMethod = FmtStr("LBL_EfficacyNCMWal2014")
									Case "3"
										myCls.CalculationMethod = FmtStr("LBL_EfficacyNCM2021")
									Case Else
										ErrorAndExit()
										Return False
								End Select
								myCls.MaintenanceFactor = functionsplit(9)
							End If
							myCls.MinIlluminance = 0
							myCls.TargetIlluminance = functionsplit(5)
							myCls.Efficacy = functionsplit(3)
							myCls.AreaCutOff = functionsplit(6)
							myCls.PIRFactor = functionsplit(2)

							myCls.MaxGain = prof.GetExtremeValue(True)
							myCls.MinGain = prof.GetExtremeValue(False)

							If (CType(myCls.TargetIlluminance, Double) <> 0) Then
								myCls.Efficiency = CType(myCls.MaxGain, Double) * 100 / CType(myCls.TargetIlluminance, Double)
							Else
								myCls.Efficiency = 0
							End If

							myCls.TimerClock = False
							' Unlike the gain layouts, the minimum percentage is read straight
							' from the string, not derived from the gains.
							myCls.MinPercentageGain = functionsplit(4)
							myCls.DisplayLightingGain = functionsplit(7)
							myCls.ParasiticPower = functionsplit(8)
							myCls.UnoccupiedGain = "0"

						' In the "plclg" layout, fields 2–6 hold the minimum illuminance, target,
						' maximum gain, minimum gain and unoccupied gain. The area cut-off is
						' fixed at 30.
						Case "plclg"
							myCls.ControlType = FmtStr("LBL_PhotocellControl")
							myCls.CalculationMethod = FmtStr("LBL_GainMethod")
							myCls.MinIlluminance = functionsplit(2)
							myCls.TargetIlluminance = functionsplit(3)
							myCls.Efficacy = "60"
							myCls.AreaCutOff = "30"
							myCls.PIRFactor = "1"
							myCls.MaintenanceFactor = "1"
							myCls.MaxGain = functionsplit(4)
							myCls.MinGain = functionsplit(5)
							If Not (CType(myCls.TargetIlluminance, Double) = 0) Then
								myCls.Efficiency = CType(myCls.MaxGain, Double) * 100 / CType(myCls.TargetIlluminance, Double)
							Else
								myCls.Efficiency = 0
							End If
							myCls.TimerClock = False
							If Not (CType(myCls.MaxGain, Double) = 0) Then
								myCls.MinPercentageGain = CType(myCls.MinGain, Double) * 100 / CType(myCls.MaxGain, Double)
							End If
							myCls.DisplayLightingGain = "0"
							myCls.ParasiticPower = "0"
							myCls.UnoccupiedGain = functionsplit(6)

						' In the "plcle" layout, fields 2–11 hold the PIR factor, efficacy,
						' minimum percentage gain, target, minimum illuminance, parasitic power,
						' timer flag, display gain, maintenance factor and method code. A string
						' with fewer than twelve fields gets NCM2010 and a maintenance factor of
						' 1.
						Case "plcle"
							myCls.ControlType = FmtStr("LBL_PhotocellControl")
							If UBound(functionsplit) < 11 Then
								myCls.CalculationMethod = FmtStr("LBL_EfficacyNCM2010")
								myCls.MaintenanceFactor = "1"
							Else
								Select Case functionsplit(11)
									Case "0"
										myCls.CalculationMethod = FmtStr("LBL_EfficacyNCM2010")
									Case "1"
										myCls.CalculationMethod = FmtStr("LBL_EfficacyNCMEng2013")
									Case "2"
										myCls.CalculationMethod = FmtStr("LBL_EfficacyNCMWal2014")
									Case "3"
										myCls.CalculationMethod = FmtStr("LBL_EfficacyNCM2021")
									Case Else
										ErrorAndExit()
										Return False
								End Select
								myCls.MaintenanceFactor = functionsplit(10)
							End If
							myCls.MinIlluminance = functionsplit(6)
							myCls.TargetIlluminance = functionsplit(5)
							myCls.Efficacy = functionsplit(3)
							myCls.AreaCutOff = "30"
							myCls.PIRFactor = functionsplit(2)
							myCls.MaxGain = prof.GetExtremeValue(True)
							myCls.MinGain = prof.GetExtremeValue(False)
							If Not (CType(myCls.TargetIlluminance, Double) = 0) Then
								myCls.Efficiency = CType(myCls.MaxGain, Double) * 100 / CType(myCls.TargetIlluminance, Double)
							Else
								myCls.Efficiency = 0
							End If
							' Any non-zero numeric text in field 8 turns the timer clock on. For
							' example, "0" gives False and "1" gives True.
							If CType(functionsplit(8), Double) = 0 Then
								myCls.TimerClock = False
							Else
								myCls.TimerClock = True
							End If
							myCls.MinPercentageGain = functionsplit(4)
							myCls.DisplayLightingGain = functionsplit(9)
							myCls.ParasiticPower = functionsplit(7)
							myCls.UnoccupiedGain = "0"

						' An unrecognised layout is reported by condition name and the row is
						' marked Skip, so Apply leaves it alone. It is filled with the same
						' defaults as a condition without a function.
						Case Else
							MsgBox(FmtStr("FMT_BadFunctionString", myIC.name), MsgBoxStyle.OkOnly, FmtStr("LBL_LightingControlTool"))
							myCls.Skip = True

							myCls.Name = myIC.name
							myCls.ControlType = FmtStr("LBL_NoControl")
							myCls.CalculationMethod = FmtStr("LBL_GainMethod")
							myCls.MinIlluminance = 0
							myCls.TargetIlluminance = internalgain.targetIlluminance
							myCls.Efficacy = "60"
							myCls.AreaCutOff = "30"
							myCls.PIRFactor = "1"
							myCls.MaintenanceFactor = "1"
							myCls.MaxGain = prof.GetExtremeValue(True)
							myCls.MinGain = prof.GetExtremeValue(False)
							If Not (CType(myCls.TargetIlluminance, Double) = 0) Then
								myCls.Efficiency = CType(myCls.MaxGain, Double) * 100 / CType(myCls.TargetIlluminance, Double)
							Else
								myCls.Efficiency = 0
							End If
							myCls.TimerClock = False
							If Not (CType(myCls.MaxGain, Double) = 0) Then
								myCls.MinPercentageGain = CType(myCls.MinGain, Double) * 100 / CType(myCls.MaxGain, Double)
							End If
							myCls.DisplayLightingGain = "0"
							myCls.ParasiticPower = "0"
							myCls.UnoccupiedGain = "0"

					End Select
				' Profiles with no function get no control and the gain method. Their target comes
				' from the internal gain, and their gains come from the profile's extremes.
				Case Else ' no schedule or different profile type: no function
					myCls.Name = myIC.name
					myCls.ControlType = FmtStr("LBL_NoControl")
					myCls.CalculationMethod = FmtStr("LBL_GainMethod")
					myCls.MinIlluminance = 0
					myCls.TargetIlluminance = internalgain.targetIlluminance
					myCls.Efficacy = "60"
					myCls.AreaCutOff = "30"
					myCls.PIRFactor = "1"
					myCls.MaintenanceFactor = "1"
					myCls.MaxGain = prof.GetExtremeValue(True)
					myCls.MinGain = prof.GetExtremeValue(False)
					If Not (CType(myCls.TargetIlluminance, Double) = 0) Then
						myCls.Efficiency = CType(myCls.MaxGain, Double) * 100 / CType(myCls.TargetIlluminance, Double)
					Else
						myCls.Efficiency = 0
					End If
					myCls.TimerClock = False
					If Not (CType(myCls.MaxGain, Double) = 0) Then
						myCls.MinPercentageGain = CType(myCls.MinGain, Double) * 100 / CType(myCls.MaxGain, Double)
					End If

					myCls.DisplayLightingGain = "0"
					myCls.ParasiticPower = "0"
					myCls.UnoccupiedGain = "0"
			End Select

			ICDataList.Add(myCls)

			i = i + 1

		Loop

		' The list is bound only after it is complete, so the grid gets every row at once.
		dgvMain.DataSource = ICDataList

		noConvert = False

		Return True

L21:
		ErrorAndExit()

	End Function

	''' <summary>
	''' Styling only: cells are greyed or whitened, and ReadOnly is not changed. The casts assume
	''' column 12 is a check box, columns 1 and 2 are combo boxes, and columns 0–16 are otherwise
	''' text cells. The check box in column 17 decides between greying the whole row and greying by
	''' control type and method.
	''' </summary>
	Sub RefreshRow(RowIndex As Integer)
		Dim greyarray() As Long
		Dim index As Integer
		Dim controltype As String
		Dim calcmethod As String

		If (CType(dgvMain.Rows(RowIndex).Cells(17), System.Windows.Forms.DataGridViewCheckBoxCell).Value = True) Then
			For i = 0 To 16
				If (i = 12) Then
					Dim cell = CType(dgvMain.Rows(RowIndex).Cells(12), System.Windows.Forms.DataGridViewCheckBoxCell)
					cell.Style.BackColor = Color.LightGray
					cell.Style.ForeColor = Color.Gray
				ElseIf i = 2 Or i = 1 Then
					Dim cell2 = CType(dgvMain.Rows(RowIndex).Cells(i), System.Windows.Forms.DataGridViewComboBoxCell)
					cell2.Style.BackColor = Color.LightGray
					cell2.Style.ForeColor = Color.Gray
				Else
					Dim cell = CType(dgvMain.Rows(RowIndex).Cells(i), System.Windows.Forms.DataGridViewTextBoxCell)
					cell.Style.BackColor = Color.LightGray
					cell.Style.ForeColor = Color.Gray
				End If
			Next
		Else
			' The row is whitened first, then the cells listed by GreyArrayFromControlAndCalc are
			' greyed. None of the shown lists contains 0, 1 or 2, so the combo cells keep their
			' white style.
			For i = 0 To 16
				If (i = 12) Then
					Dim cell = CType(dgvMain.Rows(RowIndex).Cells(12), System.Windows.Forms.DataGridViewCheckBoxCell)
					cell.Style.BackColor = Color.White
					cell.Style.ForeColor = Color.Black
				ElseIf i = 2 Or i = 1 Then
					Dim cell2 = CType(dgvMain.Rows(RowIndex).Cells(i), System.Windows.Forms.DataGridViewComboBoxCell)
					cell2.Style.BackColor = Color.White
					cell2.Style.ForeColor = Color.Black
				Else
					Dim cell = CType(dgvMain.Rows(RowIndex).Cells(i), System.Windows.Forms.DataGridViewTextBoxCell)
					cell.Style.BackColor = Color.White
					cell.Style.ForeColor = Color.Black
				End If
			Next

			controltype = dgvMain.Rows(RowIndex).Cells(1).Value
			calcmethod = dgvMain.Rows(RowIndex).Cells(2).Value
			greyarray = GreyArrayFromControlAndCalc(controltype, calcmethod)
			For i = 0 To UBound(greyarray)
				index = greyarray(i)
				If (index = 12) Then
					Dim cell = CType(dgvMain.Rows(RowIndex).Cells(12), System.Windows.Forms.DataGridViewCheckBoxCell)
					cell.Style.BackColor = Color.LightGray
					cell.Style.ForeColor = Color.Gray
				Else
					Dim cell = CType(dgvMain.Rows(RowIndex).Cells(index), System.Windows.Forms.DataGridViewTextBoxCell)
					cell.Style.BackColor = Color.LightGray
					cell.Style.ForeColor = Color.Gray
				End If

			Next
		End If

	End Sub
	Sub RefreshAllRows()

		For i = 0 To dgvMain.RowCount - 1
			RefreshRow(i)
		Next

	End Sub

	''' <summary>
	''' Select Case compares the cell text with the current localised labels, so a row whose text
	''' matches none of them ends the tool.
	''' </summary>
	Function GreyArrayFromControlAndCalc(controltype As String, calcmethod As String) As Long()
		Select Case controltype
			Case FmtStr("LBL_NoControl")
				Return NoControlGreyArray(calcmethod)
			Case FmtStr("LBL_ManualControl")
				Return ManualControlGreyArray(calcmethod)
			Case FmtStr("LBL_PhotocellControl")
				Return PhotocellControlGreyArray(calcmethod)
			Case Else
				ErrorAndExit()
				Return Nothing
		End Select
	End Function

	''' <summary>
	''' With no control and the gain method, column 9 is the only one from 3 to 16 left white. The
	''' three later efficacy methods share one list that differs from NCM2010 only by leaving column
	''' 8 white.
	''' </summary>
	Function NoControlGreyArray(calcmethod As String) As Long()
		Select Case calcmethod
			Case FmtStr("LBL_GainMethod")
				Return {3, 4, 5, 6, 7, 8, 10, 11, 12, 13, 14, 15, 16}
			Case FmtStr("LBL_EfficiencyMethod")
				Return {3, 5, 6, 7, 8, 9, 10, 12, 13, 14, 15, 16}
			Case FmtStr("LBL_EfficacyNCM2010")
				Return {3, 6, 8, 9, 10, 11, 12, 13, 15, 16}
			Case FmtStr("LBL_EfficacyNCMEng2013"), FmtStr("LBL_EfficacyNCMWal2014"), FmtStr("LBL_EfficacyNCM2021")
				Return {3, 6, 9, 10, 11, 12, 13, 15, 16}
			Case Else
				ErrorAndExit()
				Return Nothing
		End Select
	End Function

	''' <summary>
	''' Under manual control, the later efficacy methods leave columns 8 and 15 white, which NCM2010
	''' greys. The gain and efficiency methods swap columns 9 and 10 against 11 and 13.
	''' </summary>
	Function ManualControlGreyArray(calcmethod As String) As Long()
		Select Case calcmethod
			Case FmtStr("LBL_GainMethod")
				Return {5, 7, 8, 11, 12, 13, 14, 15, 16}
			Case FmtStr("LBL_EfficiencyMethod")
				Return {5, 7, 8, 9, 10, 12, 14, 15, 16}
			Case FmtStr("LBL_EfficacyNCM2010")
				Return {3, 8, 9, 10, 11, 12, 15, 16}
			Case FmtStr("LBL_EfficacyNCMEng2013"), FmtStr("LBL_EfficacyNCMWal2014"), FmtStr("LBL_EfficacyNCM2021")
				Return {3, 9, 10, 11, 12, 16}
			Case Else
				ErrorAndExit()
				Return Nothing
		End Select
	End Function
	''' <summary>
	''' Under photocell control, the gain method frees columns 9 and 10 and greys 11 and 13, and the
	''' efficiency method does the reverse. The later efficacy methods leave column 8 white, which
	''' NCM2010 greys.
	''' </summary>
	Function PhotocellControlGreyArray(calcmethod As String) As Long()
		Select Case calcmethod
			Case FmtStr("LBL_GainMethod")
				Return {5, 6, 7, 8, 11, 12, 13, 14, 15}
			Case FmtStr("LBL_EfficiencyMethod")
				Return {5, 6, 7, 8, 9, 10, 12, 14, 15}
			Case FmtStr("LBL_EfficacyNCM2010")
				Return {6, 8, 9, 10, 11, 16}
			Case FmtStr("LBL_EfficacyNCMEng2013"), FmtStr("LBL_EfficacyNCMWal2014"), FmtStr("LBL_EfficacyNCM2021")
				Return {6, 9, 10, 11, 16}
			Case Else
				ErrorAndExit()
				Return Nothing
		End Select
	End Function
	''' <summary>
	''' Brings each row's Mnemonic up to date with its current settings. RefreshAllRows at load and
	''' the description dialogs rely on it.
	''' </summary>
	Sub UpdateAllMnemonics()

		For Each elt As clsLCTIC In ICDataList
			elt.UpdateMnemonic()

		Next

	End Sub
	''' <summary>
	''' Refreshes the bound row's mnemonic, then builds the text from the sections that apply to it,
	''' rounding values through Rnd3. The cases match the layouts ImportAllICs parses, plus "aaaaa"
	''' for no function. Any other mnemonic or any exception ends the tool.
	''' </summary>
	Private Sub ShowFunctionDescription(ByVal rowIndex As Integer)
		Dim message As String

		Try
			Dim LCTCls As clsLCTIC
			LCTCls = dgvMain.Rows(rowIndex).DataBoundItem

			LCTCls.UpdateMnemonic()

			message = LCTCls.Name

			Select Case LCTCls.Mnemonic
				Case "aaaaa"
					message = message & vbCrLf & vbCrLf
					message = message & FmtStr("FMT_DescrNoFunction", Rnd3(LCTCls.MaxGain))
					message = message & vbCrLf & vbCrLf
					message = message & FmtStr("FMT_Mnemonic", FmtStr("LBL_NotApplicable"))

				Case "nlcle"
					message = message & vbCrLf & vbCrLf
					message = message & FmtStr("FMT_NLCLEDescr", Rnd3(LCTCls.TargetIlluminance), Rnd3(LCTCls.Efficacy))
					message = message & vbCrLf & vbCrLf
					message = message & FmtStr("FMT_PIRDescr", Rnd3(LCTCls.PIRFactor))
					message = message & vbCrLf & vbCrLf
					message = message & FmtStr("FMT_DisplayLightingDescr", Rnd3(LCTCls.DisplayLightingGain))
					message = message & vbCrLf & vbCrLf
					message = message & FmtStr("STR_PIRFootnote")
					message = message & vbCrLf & vbCrLf
					message = message & FmtStr("FMT_Mnemonic", LCTCls.Mnemonic)

				Case "mlclg"
					message = message & vbCrLf & vbCrLf
					message = message & FmtStr("FMT_MLCLGDescr", Rnd3(LCTCls.TargetIlluminance), Rnd3(LCTCls.MinGain), Rnd3(LCTCls.MinIlluminance), Rnd3(LCTCls.MaxGain))
					message = message & vbCrLf & vbCrLf
					message = message & FmtStr("FMT_AreaCutOffDescr", Rnd3(LCTCls.AreaCutOff))
					message = message & vbCrLf & vbCrLf
					message = message & FmtStr("FMT_Mnemonic", LCTCls.Mnemonic)

				Case "mlcle"
					message = message & vbCrLf & vbCrLf
					message = message & FmtStr("FMT_MLCLEDescr", Rnd3(LCTCls.TargetIlluminance), Rnd3(LCTCls.Efficacy))
					message = message & vbCrLf & vbCrLf
					message = message & FmtStr("FMT_GainWillNotDropBelow", Rnd3(LCTCls.MinPercentageGain), Rnd3(LCTCls.TargetIlluminance))
					message = message & vbCrLf & vbCrLf
					message = message & FmtStr("FMT_PIRDescr", Rnd3(LCTCls.PIRFactor))
					message = message & vbCrLf & vbCrLf
					message = message & FmtStr("FMT_AreaCutOffDescr", Rnd3(LCTCls.AreaCutOff))
					message = message & vbCrLf & vbCrLf
					If LCTCls.TimerClock Then
						message = message & FmtStr("FMT_ParasiticTimerClock", Rnd3(LCTCls.ParasiticPower))
					Else
						message = message & FmtStr("FMT_ParasiticAllHours", Rnd3(LCTCls.ParasiticPower))
					End If
					message = message & vbCrLf & vbCrLf
					message = message & FmtStr("FMT_DisplayLightingDescr", Rnd3(LCTCls.DisplayLightingGain))
					message = message & vbCrLf & vbCrLf
					message = message & FmtStr("STR_PIRFootnote")
					message = message & vbCrLf & vbCrLf
					message = message & FmtStr("FMT_Mnemonic", LCTCls.Mnemonic)

				Case "plclg"
					message = message & vbCrLf & vbCrLf
					message = message & FmtStr("FMT_PLCLGDescr", Rnd3(LCTCls.TargetIlluminance), Rnd3(LCTCls.MinGain), Rnd3(LCTCls.MinIlluminance), Rnd3(LCTCls.MaxGain))
					message = message & vbCrLf & vbCrLf
					message = message & FmtStr("FMT_UnnocGain", Rnd3(LCTCls.UnoccupiedGain))
					message = message & vbCrLf & vbCrLf
					message = message & FmtStr("FMT_Mnemonic", LCTCls.Mnemonic)

				Case "plcle"
					message = message & vbCrLf & vbCrLf
					message = message & FmtStr("FMT_PLCLEDescr", Rnd3(LCTCls.TargetIlluminance), Rnd3(LCTCls.Efficacy), Rnd3(LCTCls.MinIlluminance))
					message = message & vbCrLf & vbCrLf
					message = message & FmtStr("FMT_GainWillNotDropBelow", Rnd3(LCTCls.MinPercentageGain), Rnd3(LCTCls.TargetIlluminance))
					message = message & vbCrLf & vbCrLf
					message = message & FmtStr("FMT_PIRDescr", Rnd3(LCTCls.PIRFactor))
					message = message & vbCrLf & vbCrLf
					If LCTCls.TimerClock Then
						message = message & FmtStr("FMT_ParasiticTimerClock", Rnd3(LCTCls.ParasiticPower))
					Else
						message = message & FmtStr("FMT_ParasiticAllHours", Rnd3(LCTCls.ParasiticPower))
					End If
					message = message & vbCrLf & vbCrLf
					message = message & FmtStr("FMT_DisplayLightingDescr", Rnd3(LCTCls.DisplayLightingGain))
					message = message & vbCrLf & vbCrLf
					message = message & FmtStr("STR_PIRFootnote")
					message = message & vbCrLf & vbCrLf
					message = message & FmtStr("FMT_Mnemonic", LCTCls.Mnemonic)

				Case Else
					ErrorAndExit()
			End Select

			MsgBox(message, MsgBoxStyle.OkOnly, FmtStr("LBL_LightingControlTool"))
		Catch
			ErrorAndExit()
		End Try

	End Sub

	''' <summary>
	''' Has the same structure as ShowFunctionDescription, but uses the US format keys for values
	''' that carry units. The PIR text and footnote keys are shared with the metric version.
	''' </summary>
	Private Sub ShowFunctionDescriptionUS(ByVal rowIndex As Integer)
		Dim message As String

		Try
			Dim LCTCls As clsLCTIC
			LCTCls = dgvMain.Rows(rowIndex).DataBoundItem

			LCTCls.UpdateMnemonic()

			message = LCTCls.Name

			Select Case LCTCls.Mnemonic
				Case "aaaaa"
					message = message & vbCrLf & vbCrLf
					message = message & FmtStr("FMT_DescrNoFunctionUS", Rnd3(LCTCls.MaxGain))
					message = message & vbCrLf & vbCrLf
					message = message & FmtStr("FMT_Mnemonic", FmtStr("LBL_NotApplicable"))

				Case "nlcle"
					message = message & vbCrLf & vbCrLf
					message = message & FmtStr("FMT_NLCLEDescrUS", Rnd3(LCTCls.TargetIlluminance), Rnd3(LCTCls.Efficacy))
					message = message & vbCrLf & vbCrLf
					message = message & FmtStr("FMT_PIRDescr", Rnd3(LCTCls.PIRFactor))
					message = message & vbCrLf & vbCrLf
					message = message & FmtStr("FMT_DisplayLightingDescrUS", Rnd3(LCTCls.DisplayLightingGain))
					message = message & vbCrLf & vbCrLf
					message = message & FmtStr("STR_PIRFootnote")
					message = message & vbCrLf & vbCrLf
					message = message & FmtStr("FMT_Mnemonic", LCTCls.Mnemonic)

				Case "mlclg"
					message = message & vbCrLf & vbCrLf
					message = message & FmtStr("FMT_MLCLGDescrUS", Rnd3(LCTCls.TargetIlluminance), Rnd3(LCTCls.MinGain), Rnd3(LCTCls.MinIlluminance), Rnd3(LCTCls.MaxGain))
					message = message & vbCrLf & vbCrLf
					message = message & FmtStr("FMT_AreaCutOffDescrUS", Rnd3(LCTCls.AreaCutOff))
					message = message & vbCrLf & vbCrLf
					message = message & FmtStr("FMT_Mnemonic", LCTCls.Mnemonic)

				Case "mlcle"
					message = message & vbCrLf & vbCrLf
					message = message & FmtStr("FMT_MLCLEDescrUS", Rnd3(LCTCls.TargetIlluminance), Rnd3(LCTCls.Efficacy))
					message = message & vbCrLf & vbCrLf
					message = message & FmtStr("FMT_GainWillNotDropBelowUS", Rnd3(LCTCls.MinPercentageGain), Rnd3(LCTCls.TargetIlluminance))
					message = message & vbCrLf & vbCrLf
					message = message & FmtStr("FMT_PIRDescr", Rnd3(LCTCls.PIRFactor))
					message = message & vbCrLf & vbCrLf
					message = message & FmtStr("FMT_AreaCutOffDescrUS", Rnd3(LCTCls.AreaCutOff))
					message = message & vbCrLf & vbCrLf
					If LCTCls.TimerClock Then
						message = message & FmtStr("FMT_ParasiticTimerClockUS", Rnd3(LCTCls.ParasiticPower))
					Else
						message = message & FmtStr("FMT_ParasiticAllHoursUS", Rnd3(LCTCls.ParasiticPower))
					End If
					message = message & vbCrLf & vbCrLf
					message = message & FmtStr("FMT_DisplayLightingDescrUS", Rnd3(LCTCls.DisplayLightingGain))
					message = message & vbCrLf & vbCrLf
					message = message & FmtStr("STR_PIRFootnote")
					message = message & vbCrLf & vbCrLf
					message = message & FmtStr("FMT_Mnemonic", LCTCls.Mnemonic)

				Case "plclg"
					message = message & vbCrLf & vbCrLf
					message = message & FmtStr("FMT_PLCLGDescrUS", Rnd3(LCTCls.TargetIlluminance), Rnd3(LCTCls.MinGain), Rnd3(LCTCls.MinIlluminance), Rnd3(LCTCls.MaxGain))
					message = message & vbCrLf & vbCrLf
					message = message & FmtStr("FMT_UnnocGainUS", Rnd3(LCTCls.UnoccupiedGain))
					message = message & vbCrLf & vbCrLf
					message = message & FmtStr("FMT_Mnemonic", LCTCls.Mnemonic)

				Case "plcle"
					message = message & vbCrLf & vbCrLf
					message = message & FmtStr("FMT_PLCLEDescrUS", Rnd3(LCTCls.TargetIlluminance), Rnd3(LCTCls.Efficacy), Rnd3(LCTCls.MinIlluminance))
					message = message & vbCrLf & vbCrLf
					message = message & FmtStr("FMT_GainWillNotDropBelowUS", Rnd3(LCTCls.MinPercentageGain), Rnd3(LCTCls.TargetIlluminance))
					message = message & vbCrLf & vbCrLf
					message = message & FmtStr("FMT_PIRDescr", Rnd3(LCTCls.PIRFactor))
					message = message & vbCrLf & vbCrLf
					If LCTCls.TimerClock Then
						message = message & FmtStr("FMT_ParasiticTimerClockUS", Rnd3(LCTCls.ParasiticPower))
					Else
						message = message & FmtStr("FMT_ParasiticAllHoursUS", Rnd3(LCTCls.ParasiticPower))
					End If
					message = message & vbCrLf & vbCrLf
					message = message & FmtStr("FMT_DisplayLightingDescrUS", Rnd3(LCTCls.DisplayLightingGain))
					message = message & vbCrLf & vbCrLf
					message = message & FmtStr("STR_PIRFootnote")
					message = message & vbCrLf & vbCrLf
					message = message & FmtStr("FMT_Mnemonic", LCTCls.Mnemonic)

				Case Else
					ErrorAndExit()
			End Select

			MsgBox(message, MsgBoxStyle.OkOnly, FmtStr("LBL_LightingControlTool"))
		Catch
			ErrorAndExit()
		End Try

	End Sub


	''' <summary>
	''' Works in three modes. Several lines fill successive rows from the current cell. One line
	''' with tabs is repeated on each row of the selection's row span. A single value goes to each
	''' visible cell of the selection's bounding rectangle. Only a FormatException is caught here.
	''' </summary>
	Private Sub PasteClipboard()

		Try
			'get text in Clipboard
			Dim pasteString As String = Clipboard.GetText()

			'remove any whitespace from end of string
			pasteString = pasteString.Trim()
			'do nothing if no text
			If (pasteString = "") Then
				Exit Sub
			End If
			'split rows by newline character
			Dim rowsplit() As String = pasteString.Split(vbLf)
			'if only one line and more than one row is selected, handle separately
			RemoveBlankEntriesFromArray(rowsplit)
			' Lines are counted after blank entries are removed, while the value count comes from
			' the first line only.
			Dim numpastelines As Integer = UBound(rowsplit) + 1
			Dim numpastevalues As Integer = UBound(rowsplit(0).Split(vbTab)) + 1

			If (numpastelines > 1) Then
				Dim row0 As Integer = dgvMain.CurrentCell.RowIndex
				Dim columnindex As Integer = dgvMain.CurrentCell.ColumnIndex
				For Each line As String In rowsplit

					' delta counts the hidden columns skipped so far on this line. For example, if
					' the paste starts at column 3 and column 4 is hidden, value 0 goes to column
					' 3 and value 1 goes to column 5.
					Dim delta As Integer = 0

					' Lines beyond the last grid row are dropped.
					If row0 >= dgvMain.RowCount Then
						Exit For
					End If
					If line.Length > 0 Then
						Dim cellvalue() As String = line.Split(vbTab)
						For i As Integer = 0 To cellvalue.GetLength(0) - 1

							Dim ivalue As String = cellvalue(i).Trim()

							While (columnindex + i + delta) < dgvMain.ColumnCount AndAlso (Not dgvMain.Columns(columnindex + i + delta).Visible)
								delta += 1
							End While

							' Values beyond the last column are dropped.
							If (columnindex + i + delta) >= dgvMain.ColumnCount Then
								Exit For
							End If

							Dim cell As DataGridViewCell = dgvMain(columnindex + i + delta, row0)

							' A read-only cell stops the whole paste, and cells already written
							' keep their new values.
							If (cell.ReadOnly) Then
								MsgBox(FmtStr("STR_DataCannotBePastedHere"), MsgBoxStyle.OkOnly, FmtStr("LBL_LightingControlTool"))

								Exit Sub
							End If
							' Cells already holding the text are left alone, so they do not raise
							' CellValueChanged.
							If (cell.Value.ToString <> ivalue) Then


								If cell.ColumnIndex = 1 Then
									If Not isValidControlType(ivalue.Trim()) Then
										MessageBox.Show(FmtStr("STR_PastedDataWrongFormat"), FmtStr("LBL_LightingControlTool"))
										Exit Sub
									End If
								ElseIf cell.ColumnIndex = 2 Then
									If Not isValidCalcMethod(ivalue.Trim()) Then
										MessageBox.Show(FmtStr("STR_PastedDataWrongFormat"), FmtStr("LBL_LightingControlTool"))
										Exit Sub
									End If
								End If

								' Converts the text to the column's value type. Text that cannot
								' be converted throws the FormatException handled at the end. Each
								' assignment raises CellValueChanged, which re-greys the row.
								cell.Value = Convert.ChangeType(ivalue, cell.ValueType)
							End If

						Next i
					Else
						' An empty line ends the paste at that row.
						Exit For
					End If

					row0 = row0 + 1

				Next line

			ElseIf (numpastevalues > 1) Then
				'text with more than one value in a row, and one line of text.
				Dim minColumn = 9999
				Dim minRow = 9999
				Dim maxRow = -9999

				' Finds the selection's row span and leftmost column. With nothing selected, the
				' 9999/-9999 starting values make the row loop run zero times.
				For Each selection As DataGridViewCell In dgvMain.SelectedCells
					If (selection.RowIndex > maxRow) Then
						maxRow = selection.RowIndex
					End If
					If (selection.RowIndex < minRow) Then
						minRow = selection.RowIndex
					End If
					If (selection.ColumnIndex < minColumn) Then
						minColumn = selection.ColumnIndex
					End If
				Next

				' The same tab-separated values are written on each row from minRow to maxRow,
				' starting at minColumn.
				Dim cellvalue() As String = pasteString.Split(vbTab)
				For row0 As Integer = minRow To maxRow
					' Reset per row so that hidden columns are skipped the same way on each row.
					Dim delta As Integer = 0
					For i As Integer = 0 To cellvalue.GetLength(0) - 1

						Dim ivalue As String = cellvalue(i).Trim()
						While (minColumn + i + delta) < dgvMain.ColumnCount AndAlso (Not dgvMain.Columns(minColumn + i + delta).Visible)
							delta += 1
						End While
						If (minColumn + i + delta) >= dgvMain.ColumnCount Then
							Exit For
						End If
						Dim cell As DataGridViewCell = dgvMain(minColumn + i + delta, row0)
						If (cell.ReadOnly) Then
							MsgBox(FmtStr("STR_DataCannotBePastedHere"), MsgBoxStyle.OkOnly, FmtStr("LBL_LightingControlTool"))

							Exit Sub
						End If
						If (cell.Value.ToString <> ivalue) Then

							If cell.ColumnIndex = 1 Then
								If Not isValidControlType(ivalue) Then
									MessageBox.Show(FmtStr("STR_PastedDataWrongFormat"), FmtStr("LBL_LightingControlTool"))
									Exit Sub
								End If
							ElseIf cell.ColumnIndex = 2 Then
								If Not isValidCalcMethod(ivalue) Then
									MessageBox.Show(FmtStr("STR_PastedDataWrongFormat"), FmtStr("LBL_LightingControlTool"))
									Exit Sub
								End If
							End If
							cell.Value = Convert.ChangeType(ivalue, cell.ValueType)
						End If

					Next i

				Next row0
			Else
				' Fills the bounding rectangle, not just the selected cells. For example,
				' selecting (row 2, column 3) and (row 4, column 5) fills rows 2–4 in columns 3–5.
				Dim minColumn = 9999
				Dim maxColumn = -9999
				Dim minRow = 9999
				Dim maxRow = -9999

				For Each selection As DataGridViewCell In dgvMain.SelectedCells
					If (selection.RowIndex > maxRow) Then
						maxRow = selection.RowIndex
					End If
					If (selection.RowIndex < minRow) Then
						minRow = selection.RowIndex
					End If

					If (selection.ColumnIndex > maxColumn) Then
						maxColumn = selection.ColumnIndex
					End If
					If (selection.ColumnIndex < minColumn) Then
						minColumn = selection.ColumnIndex
					End If
				Next

				For row0 As Integer = minRow To maxRow

					For i As Integer = minColumn To maxColumn

						' Hidden columns inside the rectangle are passed over instead of being
						' filled.
						If dgvMain.Columns(i).Visible Then

							Dim cell As DataGridViewCell = dgvMain(i, row0)
							If (cell.ReadOnly) Then
								MsgBox(FmtStr("STR_DataCannotBePastedHere"), MsgBoxStyle.OkOnly, FmtStr("LBL_LightingControlTool"))

								Exit Sub
							End If
							If (cell.Value.ToString <> pasteString) Then

								If cell.ColumnIndex = 1 Then
									If Not isValidControlType(pasteString) Then
										MessageBox.Show(FmtStr("STR_PastedDataWrongFormat"), FmtStr("LBL_LightingControlTool"))
										Exit Sub
									End If
								ElseIf cell.ColumnIndex = 2 Then
									If Not isValidCalcMethod(pasteString) Then
										MessageBox.Show(FmtStr("STR_PastedDataWrongFormat"), FmtStr("LBL_LightingControlTool"))
										Exit Sub
									End If
								End If
								cell.Value = Convert.ChangeType(pasteString, cell.ValueType)
							End If

						End If

					Next i

				Next row0
			End If

		Catch ex As System.FormatException
			MessageBox.Show(FmtStr("STR_PastedDataWrongFormat"), FmtStr("LBL_LightingControlTool"))
		End Try

	End Sub

	''' <summary>
	''' Checks only rows not marked Skip, and stops at the first failure with a message naming the
	''' condition. Illuminance is checked for photocell rows and for manual rows using the gain or
	''' efficiency method. Gains are checked for manual and photocell rows using the gain method.
	''' </summary>
	Private Function SanityCheckInputs() As Boolean

		For Each elt As clsLCTIC In ICDataList

			If elt.Skip = False Then

				Dim isphotocell As Boolean = False
				Dim ismanualgain As Boolean = False

				If elt.ControlType = FmtStr("LBL_PhotocellControl") Then

					isphotocell = True
				ElseIf elt.ControlType = FmtStr("LBL_ManualControl") Then
					If elt.CalculationMethod = FmtStr("LBL_GainMethod") Or elt.CalculationMethod = FmtStr("LBL_EfficiencyMethod") Then
						isphotocell = True
					End If
				End If

				If elt.ControlType = FmtStr("LBL_ManualControl") Or elt.ControlType = FmtStr("LBL_PhotocellControl") Then
					If elt.CalculationMethod = FmtStr("LBL_GainMethod") Then
						ismanualgain = True
					End If
				End If

				If (isphotocell) Then
					' For example, a target of 300 with a minimum of 400 fails. Equal values pass.
					If elt.TargetIlluminanceValue() < elt.MinIlluminanceValue() Then
						MsgBox(FmtStr("FMT_MinExceedsTargetIlluminance", elt.Name), MsgBoxStyle.OkOnly, FmtStr("LBL_LightingControlTool"))
						Return False
					End If
				End If

				If (ismanualgain) Then
					' For example, a maximum gain of 8 with a minimum of 10 fails. Equal values
					' pass.
					If elt.MaxGainValue() < elt.MinGainValue() Then
						MsgBox(FmtStr("FMT_MinExceedsMaxGain", elt.Name), MsgBoxStyle.OkOnly, FmtStr("LBL_LightingControlTool"))
						Return False
					End If
				End If
			End If
		Next

		Return True

	End Function

End Class

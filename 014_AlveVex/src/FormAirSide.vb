''' <summary>
''' Two-page wizard with fan and exchanger pages and localized titles; Finish validates inputs,
''' applies the airside data store, fan changes and exchanger changes in turn, confirms, then exits,
''' as closing the form also does.
''' </summary>
Public Class FormAirSide

	Private Sub FormAirSide_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
		' Clears the shared form reference so it no longer points at this closed form.
		theAirSideForm = Nothing
		ExitAlveVex()
	End Sub

	Private Sub FormAirSide_Load(sender As Object, e As EventArgs) Handles MyBase.Load
		Me.Text = FmtStr("LBL_NPOAirsideEfficiencyTool")
		wizPageFans.Title = FmtStr("LBL_12Fans")
		wizPageExch.Title = FmtStr("LBL_22Exchangers")
	End Sub

	Private Sub wizform_Finish(sender As Object, e As EDSL.Controls.Wizard.WizardForm.EventNextArgs) Handles wizform.Finish
		' On failed validation nothing is applied and the wizard stays open.
		If Not CheckInputsGood() Then Return

		' Everything is OK!
		ApplyAirsideDataStore()
		ApplyFanChangesToTPD()
		ApplyExchangerChangesToTPD()
		MsgBox(FmtStr("STR_AirsideSuccessfullyApplied"), MsgBoxStyle.OkOnly, FmtStr("LBL_NPOAirsideEfficiencyTool"))
		ExitAlveVex()
	End Sub

End Class

''' <summary>
''' Extension helper giving display names for result time steps.
''' </summary>
Public Module ResultTimeStepTypeHelperMethods
	''' <summary>
	''' Converts a <see cref="ResultTimeStepType"/> value to a formatted string e.g. <see cref="ResultTimeStepType.Hourly"/> -> "Hourly"
	''' </summary>
	''' <param name="value"></param>
	''' <returns></returns>
	<System.Runtime.CompilerServices.Extension()>
	Public Function ToFullString(value As ResultTimeStepType) As String
		Dim res As String = ""
		' Values with no case leave the result as an empty string.
		Select Case value
			Case ResultTimeStepType.Annual : res = "Annual"
			Case ResultTimeStepType.Monthly : res = "Monthly"
			Case ResultTimeStepType.Weekly : res = "Weekly"
			Case ResultTimeStepType.Daily : res = "Daily"
			Case ResultTimeStepType.Hourly : res = "Hourly"
		End Select
		Return res
	End Function
End Module

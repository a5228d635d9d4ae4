''' <summary>
''' Offers custom print-able names for the enum.
''' </summary>
Public Module EnumPumpConfigHelperMethods
	''' <summary>
	''' Converts the enum value to its full display name.
	''' </summary>
	<System.Runtime.CompilerServices.Extension> Public Function ToFullString(ByVal value As EnumPumpConfig) As String
		' A value with no Case below, such as an integer cast to the enum, yields an empty string.
		Dim result As String = ""
		' A new enum member needs a Case here, or its label shows blank.
		Select Case value
			Case EnumPumpConfig.CSP
				result = "Constant speed pumping"
			Case EnumPumpConfig.VSPSensorAcrossPump
				result = "Variable speed pumping with differential sensor across pump"
			Case EnumPumpConfig.VSPSensorInSystem
				result = "Variable speed pumping with differential sensor in the system"
			Case EnumPumpConfig.VSPMultipleSensorsInSystem
				result = "Variable speed pumping with multiple pressure sensors in the system"
		End Select
		Return result
	End Function

End Module

Imports SpreadsheetLight

''' <summary>
''' Extension helpers for ModularADL3_T3 regulation periods, used for display text and target
''' multiplying factors.
''' </summary>
Module ModularADL3_T3HelperMethods
	''' <summary>
	''' Returns a <see cref="ModularADL3_T3"/> as a full string
	''' </summary>
	''' <param name="value"></param>
	''' <returns></returns>
	<System.Runtime.CompilerServices.Extension()>
	Public Function ToFullString(value As ModularADL3_T3) As String
		' Values with no case, including any added to the enum later, give "Unknown Date" rather
		' than throwing.
		Select Case value
			Case ModularADL3_T3.PostJune2022 : Return "15th June 2022 or later"
			Case ModularADL3_T3.April2014ToJune2022 : Return "6th April 2014 - 15th June 2022"
			Case ModularADL3_T3.October2010ToApril2014 : Return "1st October 2010 - 5th April 2014"
			Case ModularADL3_T3.April2006ToSeptember2010 : Return "6th April 2006 - 30th September 2010"
			Case ModularADL3_T3.PreApril2006 : Return "Pre 6th April 2006"
			Case ModularADL3_T3.PreDec2022 : Return "Pre 1st December 2022"
			Case ModularADL3_T3.PostDec2022 : Return "1st December 2022 or later"
			Case Else : Return "Unknown Date"
		End Select
	End Function

	''' <summary>
	''' Gets the multiplying factor (from the Notional Building) for a given ADLT Assessment
	''' </summary>
	''' <param name="value">THe Building Regulations type to assess</param>
	''' <param name="country">The building regulations process to use - in England and Wales this refers to the date standard, in Scotland it refers to the Section</param>
	''' <param name="plannedUseTime">THe number of years planned use time - for old buildings this determines the </param>
	''' <returns></returns>
	<Runtime.CompilerServices.Extension()>
	Public Function GetTERMultiplyingFactor(ByVal value As ModularADL3_T3, country As BuildingRegulationType, plannedUseTime As enumModularYears) As Double
		Dim multFactor As Double = 1
		' England and Wales share the Part L table and Scotland uses the Section 6 table. Any
		' other country throws, so the starting value of 1 is never returned.
		Select Case country
			Case BuildingRegulationType.EnglandBuildingRegulationsPartL, BuildingRegulationType.WalesBuildingRegulationsPartL
				multFactor = GetTERFactorPartL(value, plannedUseTime)
			Case BuildingRegulationType.ScottishBuildingRegulations
				multFactor = GetTERFactorSection6(value, plannedUseTime)
			Case Else
				Throw New NotImplementedException
		End Select
		Return multFactor
	End Function

	''' <summary>
	''' Gets the multiplying factor (from the Notional Building) for a given ADLT Assessment
	''' </summary>
	''' <param name="value">THe Building Regulations type to assess</param>
	''' <param name="country">The building regulations process to use - in England and Wales this refers to the date standard, in Scotland it refers to the Section</param>
	''' <param name="plannedUseTime">THe number of years planned use time - for old buildings this determines the </param>
	''' <returns></returns>
	<Runtime.CompilerServices.Extension()>
	Public Function GetTPERMultiplyingFactor(ByVal value As ModularADL3_T3, country As BuildingRegulationType, plannedUseTime As enumModularYears) As Double
		Dim multFactor As Double = 1
		' Same country routing as the TER factor, but using the primary energy tables.
		Select Case country
			Case BuildingRegulationType.EnglandBuildingRegulationsPartL, BuildingRegulationType.WalesBuildingRegulationsPartL
				multFactor = GetTPERFactorPartL(value, plannedUseTime)
			Case BuildingRegulationType.ScottishBuildingRegulations
				multFactor = GetTDERFactorSection6(value, plannedUseTime)
			Case Else
				Throw New NotImplementedException
		End Select
		Return multFactor
	End Function

	Private Function GetTERFactorSection6(ByVal value As ModularADL3_T3, plannedUseTime As enumModularYears) As Double
		' Only the two December 2022 periods are valid here. Passing a Part L period with Scottish
		' regulations throws ArgumentException. The plannedUseTime argument does not change the
		' result.
		If value = ModularADL3_T3.PreDec2022 Then
			Return 1.25
		ElseIf value = ModularADL3_T3.PostDec2022 Then
			Return 1
		End If
		Throw New ArgumentException
	End Function
	Private Function GetTDERFactorSection6(ByVal value As ModularADL3_T3, plannedUseTime As enumModularYears) As Double
		If value = ModularADL3_T3.PreDec2022 Then
			Return 1.25
		ElseIf value = ModularADL3_T3.PostDec2022 Then
			Return 1
		End If
		Throw New ArgumentException
	End Function
	Private Function GetTERFactorPartL(ByVal value As ModularADL3_T3, plannedUseTime As enumModularYears) As Double
		' The December 2022 periods have no case here and fall through to ArgumentException. A
		' factor of 1.3 scales a notional value of 10 to 13.
		Select Case value
			Case ModularADL3_T3.PostJune2022
				Return 1
			Case ModularADL3_T3.April2014ToJune2022
				Return 1.3
			Case ModularADL3_T3.October2010ToApril2014
				Return 1.4
			Case ModularADL3_T3.April2006ToSeptember2010
				Return 1.67
			Case ModularADL3_T3.PreApril2006
				' Only moreThanTwoYears gets 1.67, the same as the 2006-2010 period. Every other
				' planned use time gets 2.03.
				If plannedUseTime = enumModularYears.moreThanTwoYears Then
					Return 1.67
				Else
					Return 2.03
				End If
		End Select
		Throw New ArgumentException
	End Function
	Private Function GetTPERFactorPartL(ByVal value As ModularADL3_T3, plannedUseTime As enumModularYears) As Double
		' These values match the TER table line for line. This table is separate, so editing one
		' does not change the other.
		Select Case value
			Case ModularADL3_T3.PostJune2022
				Return 1
			Case ModularADL3_T3.April2014ToJune2022
				Return 1.3
			Case ModularADL3_T3.October2010ToApril2014
				Return 1.4
			Case ModularADL3_T3.April2006ToSeptember2010
				Return 1.67
			Case ModularADL3_T3.PreApril2006
				If plannedUseTime = enumModularYears.moreThanTwoYears Then
					Return 1.67
				Else
					Return 2.03
				End If
		End Select
		Throw New ArgumentException
	End Function
End Module

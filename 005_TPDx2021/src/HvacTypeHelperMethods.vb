''' <summary>
''' Offers custom print-able names for the enum.
''' </summary>
Public Module HvacTypeHelperMethods
	''' <summary>
	''' Converts the enum value to its full display name.
	''' </summary>
	<System.Runtime.CompilerServices.Extension> Public Function ToFullString(ByVal value As HvacType) As String
		' Starting empty means any value without a case below, including an integer cast to
		' HvacType that names no member, returns an empty string instead of throwing.
		Dim result As String = ""
		' Each case maps one member to a fixed English label. The labels are not looked up through
		' RM.GetString, as GroupConverter's property names are, so they do not change with
		' culture.
		Select Case value
			' Capitalised differently from the other labels, which use sentence case after the
			' first word.
			Case HvacType.NoHeatingOrCooling
				result = "No Heating or Cooling"
			Case HvacType.CentralHeatingUsingWaterRadiators
				result = "Central heating using water: radiators"
			Case HvacType.CentralHeatingUsingWaterConvectors
				result = "Central heating using water: convectors"
			Case HvacType.CentralHeatingUsingWaterFloorHeating
				result = "Central heating using water: floor heating"
			Case HvacType.CentralHeatingUsingAirDistribution
				result = "Central heating using air distribution"
			Case HvacType.OtherLocalRoomHeaterFanned
				result = "Other local room heater - fanned"
			Case HvacType.OtherLocalRoomHeaterUnfanned
				result = "Other local room heater - unfanned"
			Case HvacType.UnfluedRadiantHeater
				result = "Unflued radiant heater"
			Case HvacType.FluedRadiantHeater
				result = "Flued radiant heater"
			Case HvacType.MultiburnerRadiantHeaters
				result = "Multiburner radiant heaters"
			Case HvacType.FluedForcedConvectionAirHeaters
				result = "Flued forced-convection air heaters"
			Case HvacType.UnfluedForcedConvectionAirHeaters
				result = "Unflued forced-convection air heaters"
			Case HvacType.SingleDuctVAV
				result = "Single-duct VAV"
			Case HvacType.DualDuctVAV
				result = "Dual-duct VAV"
			Case HvacType.IndoorPackagedCabinetVAV
				result = "Indoor packaged cabinet (VAV)"
			Case HvacType.Fancoil
				result = "Fan coil systems"
			Case HvacType.InductionSystem
				result = "Induction system"
			Case HvacType.ConstantVolumeSystemFixedFreshAirRate
				result = "Constant volume system (fixed fresh air rate)"
			Case HvacType.ConstantVolumeSystemVariableFreshAirRate
				result = "Constant volume system (variable fresh air rate)"
			Case HvacType.MultizoneHotDeckColdDeck
				result = "Multizone (hot deck/cold deck)"
			Case HvacType.TerminalReheatConstantVolume
				result = "Terminal reheat (constant volume)"
			Case HvacType.DualDuctConstantVolume
				result = "Dual duct (constant volume)"
			' This label and the one for ChilledCeilingOrPassiveChilledBeamsMixingVent share their
			' wording up to the final ventilation type. Only "displacement" or "mixing" tells them
			' apart in displayed text.
			Case HvacType.ChilledCeilingOrPassiveChilledBeamsDisplacementVent
				result = "Chilled ceilings or passive chilled beams and displacement ventilation"
			Case HvacType.ActiveChilledBeams
				result = "Active chilled beams"
			Case HvacType.WaterLoopHeatPump
				result = "Water loop heat pump"
			Case HvacType.SplitOrMultiSplitSystem
				result = "Split or multi-split system"
			Case HvacType.SingleRoomCoolingSystem
				result = "Single room cooling system"
			Case HvacType.VariableRefrigerantFlow
				result = "Variable refrigerant flow"
			' This case comes last in the Select rather than next to its displacement twin. Order
			' has no effect because each value matches at most one case.
			Case HvacType.ChilledCeilingOrPassiveChilledBeamsMixingVent
				result = "Chilled ceilings or passive chilled beams and mixing ventilation"
		End Select
		' This is an extension method, so callers write value.ToFullString(). The same name exists
		' for EnumPumpConfig, and the argument's type picks which overload runs.
		Return result
	End Function

End Module

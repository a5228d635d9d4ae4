' Supplies the choice lists for property-grid cells: each combo class below overrides two hooks of
' GridComboBox. RetrieveDataList fills DataList with strings fetched by resource key through
' RM.GetString, and GetDataObjectSelected hands back whatever item is selected in ListBox. The
' value a property receives is therefore the display text itself, not an index, so the order of
' Add calls only decides display position. EmptyEditor and ListAttribute are standalone helpers
' for editor and attribute plumbing, and ComVisible(False) keeps every type here out of COM type
' export.
Imports System.Collections.Generic
Imports System.Drawing.Design
Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.Runtime.InteropServices

''' <summary>
''' A UITypeEditor that reports no edit style, so a property using it gets neither a drop-down arrow
''' nor a "..." button in the property grid, leaving only the text cell.
''' </summary>
<ComVisible(False)> Public Class EmptyEditor
	Inherits UITypeEditor

	''' <summary>
	''' Returning None for every context means any overrides of EditValue would never be invoked by
	''' the grid.
	''' </summary>
	Public Overloads Overrides Function GetEditStyle(ByVal context As System.ComponentModel.ITypeDescriptorContext) As UITypeEditorEditStyle
		Return UITypeEditorEditStyle.None
	End Function
End Class


''' <summary>
''' Abstract, memberless attribute restricted to fields and properties; it carries no data, so
''' derived attributes define what they mean and code can find them by testing against this base
''' type.
''' </summary>
<AttributeUsage(AttributeTargets.Field Or AttributeTargets.Property)> _
<ComVisible(False)> Public MustInherit Class ListAttribute
	Inherits Attribute
End Class


''' <summary>
''' Option list whose contents depend on LaunchClient rather than being fixed like the other combos
''' in this file.
''' </summary>
<ComVisible(False)> Public Class SizedCombo
	Inherits GridComboBox

	''' <summary>
	''' Returns the selected item as an Object, which is one of the strings placed in DataList, or
	''' Nothing when no row is selected.
	''' </summary>
	Protected Overrides Function GetDataObjectSelected(ByVal context As ITypeDescriptorContext) As Object
		Return ListBox.SelectedItem
	End Function
	''' <summary>
	''' A new list is built and assigned each time, so the options reflect the current LaunchClient
	''' value at the moment the list is retrieved.
	''' </summary>
	Protected Overrides Sub RetrieveDataList(ByVal context As ITypeDescriptorContext)
		Dim list As New List(Of String)()
		' Systems and NPOStudio both get two entries (Sized, Value); UKBRStudio gets only Sized.
		' Any other LaunchClient value matches no Case, so DataList is set to an empty list.
		Select Case LaunchClient
			Case tpdxEnums.LaunchClientType.Systems, tpdxEnums.LaunchClientType.NPOStudio
				list.Add(RM.GetString("LBL_Sized"))
				list.Add(RM.GetString("LBL_Value"))
			' With one entry here, "Sized" is the only value a UKBRStudio user can pick from the
			' drop-down.
			Case tpdxEnums.LaunchClientType.UKBRStudio
				list.Add(RM.GetString("LBL_Sized"))
		End Select
		' Replaces DataList outright instead of appending, so repeated retrievals never accumulate
		' duplicates.
		Me.DataList = list
	End Sub
End Class

<ComVisible(False)> Public Class TerminalFanSizeTypeCombo
	Inherits GridComboBox

	Protected Overrides Function GetDataObjectSelected(ByVal context As ITypeDescriptorContext) As Object
		Return ListBox.SelectedItem
	End Function
	''' <summary>
	''' Fixed two-entry list; the same pattern of build-then-assign repeats in every combo below.
	''' </summary>
	Protected Overrides Sub RetrieveDataList(ByVal context As ITypeDescriptorContext)
		Dim list As New List(Of String)()
		list.Add(RM.GetString("LBL_MinimumFreshAir"))
		list.Add(RM.GetString("LBL_DeltaT"))
		Me.DataList = list
	End Sub
End Class

<ComVisible(False)> Public Class OutdoorAirtempCombo
	Inherits GridComboBox

	Protected Overrides Function GetDataObjectSelected(ByVal context As ITypeDescriptorContext) As Object
		Return ListBox.SelectedItem
	End Function
	''' <summary>
	''' The "Value" label uses the same key as other combos here, so a selection from this list and
	''' from ValueNotUsedCombo yields identical text for that option.
	''' </summary>
	Protected Overrides Sub RetrieveDataList(ByVal context As ITypeDescriptorContext)
		Dim list As New List(Of String)()
		list.Add(RM.GetString("LBL_AsGroundWaterTemperature"))
		list.Add(RM.GetString("LBL_Value"))
		Me.DataList = list
	End Sub
End Class

<ComVisible(False)> Public Class CoolingTowerFlowMethodCombo
	Inherits GridComboBox

	Protected Overrides Function GetDataObjectSelected(ByVal context As ITypeDescriptorContext) As Object
		Return ListBox.SelectedItem
	End Function
	''' <summary>
	''' Three fixed options; the selected text is returned as-is, so the label for the chosen key is
	''' what reaches the property.
	''' </summary>
	Protected Overrides Sub RetrieveDataList(ByVal context As ITypeDescriptorContext)
		Dim list As New List(Of String)()
		list.Add(RM.GetString("LBL_DesignFlowRate"))
		list.Add(RM.GetString("LBL_AllLoadAllAttached"))
		list.Add(RM.GetString("LBL_AllLoadLocal"))
		Me.DataList = list
	End Sub
End Class

<ComVisible(False)> Public Class CoolingTowerOffFlowMethodCombo
	Inherits GridComboBox

	Protected Overrides Function GetDataObjectSelected(ByVal context As ITypeDescriptorContext) As Object
		Return ListBox.SelectedItem
	End Function
	''' <summary>
	''' Two options; the first listed is the one shown at the top of the drop-down.
	''' </summary>
	Protected Overrides Sub RetrieveDataList(ByVal context As ITypeDescriptorContext)
		Dim list As New List(Of String)()
		list.Add(RM.GetString("LBL_Bypass"))
		list.Add(RM.GetString("LBL_On"))
		Me.DataList = list
	End Sub
End Class

<ComVisible(False)> Public Class CoolingTowerExternalWetBulbCombo
	Inherits GridComboBox

	Protected Overrides Function GetDataObjectSelected(ByVal context As ITypeDescriptorContext) As Object
		Return ListBox.SelectedItem
	End Function
	''' <summary>
	''' Three options ending with the shared "Value" label.
	''' </summary>
	Protected Overrides Sub RetrieveDataList(ByVal context As ITypeDescriptorContext)
		Dim list As New List(Of String)()
		list.Add(RM.GetString("LBL_PeakExternal"))
		list.Add(RM.GetString("LBL_MaxOperating"))
		list.Add(RM.GetString("LBL_Value"))
		Me.DataList = list
	End Sub
End Class

<ComVisible(False)> Public Class HeatPumpRatioCombo
	Inherits GridComboBox

	Protected Overrides Function GetDataObjectSelected(ByVal context As ITypeDescriptorContext) As Object
		Return ListBox.SelectedItem
	End Function
	''' <summary>
	''' Four options; LBL_NotUsed and LBL_Value are the same keys ValueNotUsedCombo uses, so those
	''' two choices produce matching text across both lists.
	''' </summary>
	Protected Overrides Sub RetrieveDataList(ByVal context As ITypeDescriptorContext)
		Dim list As New List(Of String)()
		list.Add(RM.GetString("LBL_CoolingOnly"))
		list.Add(RM.GetString("LBL_HeatingOnly"))
		list.Add(RM.GetString("LBL_NotUsed"))
		list.Add(RM.GetString("LBL_Value"))
		Me.DataList = list
	End Sub
End Class

<ComVisible(False)> Public Class ZoneHeatingTypeCombo
	Inherits GridComboBox

	Protected Overrides Function GetDataObjectSelected(ByVal context As ITypeDescriptorContext) As Object
		Return ListBox.SelectedItem
	End Function
	Protected Overrides Sub RetrieveDataList(ByVal context As ITypeDescriptorContext)
		Dim list As New List(Of String)()
		list.Add(RM.GetString("LBL_RadiatorOrAnyOther"))
		list.Add(RM.GetString("LBL_ElectricResistance"))
		Me.DataList = list
	End Sub
End Class

<ComVisible(False)> Public Class ChilledBeamTypeCombo
	Inherits GridComboBox

	Protected Overrides Function GetDataObjectSelected(ByVal context As ITypeDescriptorContext) As Object
		Return ListBox.SelectedItem
	End Function
	''' <summary>
	''' Three fixed options, with no dependence on LaunchClient.
	''' </summary>
	Protected Overrides Sub RetrieveDataList(ByVal context As ITypeDescriptorContext)
		Dim list As New List(Of String)()
		list.Add(RM.GetString("LBL_Passive"))
		list.Add(RM.GetString("LBL_Active"))
		list.Add(RM.GetString("LBL_ActiveWithHeating"))
		Me.DataList = list
	End Sub
End Class

<ComVisible(False)> Public Class ValueNotUsedCombo
	Inherits GridComboBox

	Protected Overrides Function GetDataObjectSelected(ByVal context As ITypeDescriptorContext) As Object
		Return ListBox.SelectedItem
	End Function
	''' <summary>
	''' Two-entry list that is a subset of HeatPumpRatioCombo's entries.
	''' </summary>
	Protected Overrides Sub RetrieveDataList(ByVal context As ITypeDescriptorContext)
		Dim list As New List(Of String)()
		list.Add(RM.GetString("LBL_NotUsed"))
		list.Add(RM.GetString("LBL_Value"))
		Me.DataList = list
	End Sub
End Class

<ComVisible(False)> Public Class ValuePumpDFRCombo
	Inherits GridComboBox

	Protected Overrides Function GetDataObjectSelected(ByVal context As ITypeDescriptorContext) As Object
		Return ListBox.SelectedItem
	End Function
	''' <summary>
	''' Two options, the second being the shared "Value" label.
	''' </summary>
	Protected Overrides Sub RetrieveDataList(ByVal context As ITypeDescriptorContext)
		Dim list As New List(Of String)()
		list.Add(RM.GetString("LBL_AsPumpDesignFlowRate"))
		list.Add(RM.GetString("LBL_Value"))
		Me.DataList = list
	End Sub
End Class


<ComVisible(False)> Public Class TankInsulationSizeTypeCombo
	Inherits GridComboBox

	Protected Overrides Function GetDataObjectSelected(ByVal context As ITypeDescriptorContext) As Object
		Return ListBox.SelectedItem
	End Function
	Protected Overrides Sub RetrieveDataList(ByVal context As ITypeDescriptorContext)
		Dim list As New List(Of String)()
		list.Add(RM.GetString("LBL_SpecifyLossRate"))
		list.Add(RM.GetString("LBL_SpecifyInsulation"))
		Me.DataList = list
	End Sub
End Class

<ComVisible(False)> Public Class PanelCalcTypeCombo
	Inherits GridComboBox

	Protected Overrides Function GetDataObjectSelected(ByVal context As ITypeDescriptorContext) As Object
		Return ListBox.SelectedItem
	End Function
	Protected Overrides Sub RetrieveDataList(ByVal context As ITypeDescriptorContext)
		Dim list As New List(Of String)()
		list.Add(RM.GetString("LBL_UseZoneSurface"))
		list.Add(RM.GetString("LBL_SpecifyValues"))
		Me.DataList = list
	End Sub
End Class

<ComVisible(False)> Public Class PanelEfficiencyMethodCombo
	Inherits GridComboBox

	Protected Overrides Function GetDataObjectSelected(ByVal context As ITypeDescriptorContext) As Object
		Return ListBox.SelectedItem
	End Function
	Protected Overrides Sub RetrieveDataList(ByVal context As ITypeDescriptorContext)
		Dim list As New List(Of String)()
		list.Add(RM.GetString("LBL_StandardTestConditions"))
		list.Add(RM.GetString("LBL_Detailed"))
		Me.DataList = list
	End Sub
End Class

<ComVisible(False)> Public Class PVPanelModuleTypeCombo
	Inherits GridComboBox

	Protected Overrides Function GetDataObjectSelected(ByVal context As ITypeDescriptorContext) As Object
		Return ListBox.SelectedItem
	End Function
	''' <summary>
	''' Six fixed entries, the longest list in this file alongside NPOVersionCombo's seven; each is
	''' a separate resource key.
	''' </summary>
	Protected Overrides Sub RetrieveDataList(ByVal context As ITypeDescriptorContext)
		Dim list As New List(Of String)()
		list.Add(RM.GetString("LBL_MonoCrystallineSilicon"))
		list.Add(RM.GetString("LBL_MultiCrystallineSilicon"))
		list.Add(RM.GetString("LBL_MultiLayerThinFilmAmorphousSi"))
		list.Add(RM.GetString("LBL_OtherThinFilmLayers"))
		list.Add(RM.GetString("LBL_ThinFilmCuInGaSe2"))
		list.Add(RM.GetString("LBL_ThinFilmCdTe"))
		Me.DataList = list
	End Sub
End Class

<ComVisible(False)> Public Class PVPanelOverShadingCombo
	Inherits GridComboBox

	Protected Overrides Function GetDataObjectSelected(ByVal context As ITypeDescriptorContext) As Object
		Return ListBox.SelectedItem
	End Function
	''' <summary>
	''' Four fixed options, listed in the order the keys are added.
	''' </summary>
	Protected Overrides Sub RetrieveDataList(ByVal context As ITypeDescriptorContext)
		Dim list As New List(Of String)()
		list.Add(RM.GetString("LBL_PVShadingNoneLittle"))
		list.Add(RM.GetString("LBL_PVShadingModest"))
		list.Add(RM.GetString("LBL_PVShadingSignificant"))
		list.Add(RM.GetString("LBL_PVShadingHeavy"))
		Me.DataList = list
	End Sub
End Class

<ComVisible(False)> Public Class PVPanelVentStrategyCombo
	Inherits GridComboBox

	Protected Overrides Function GetDataObjectSelected(ByVal context As ITypeDescriptorContext) As Object
		Return ListBox.SelectedItem
	End Function
	''' <summary>
	''' Three fixed options.
	''' </summary>
	Protected Overrides Sub RetrieveDataList(ByVal context As ITypeDescriptorContext)
		Dim list As New List(Of String)()
		list.Add(RM.GetString("LBL_PVStrongForceVentModules"))
		list.Add(RM.GetString("LBL_PVModerateVentModules"))
		list.Add(RM.GetString("LBL_PVUnventilatedModules"))
		Me.DataList = list
	End Sub
End Class

<ComVisible(False)> Public Class PanelTrackingValueCombo
	Inherits GridComboBox

	Protected Overrides Function GetDataObjectSelected(ByVal context As ITypeDescriptorContext) As Object
		Return ListBox.SelectedItem
	End Function
	''' <summary>
	''' The option set varies with LCUKBR(): when it returns False the list is SunTracking then
	''' Value; when True only Value remains.
	''' </summary>
	Protected Overrides Sub RetrieveDataList(ByVal context As ITypeDescriptorContext)
		Dim list As New List(Of String)()
		' Because entries are skipped rather than disabled, "Value" sits at position 0 when
		' LCUKBR() is True and at position 1 otherwise, so code must not rely on position here.
		If Not LCUKBR() Then list.Add(RM.GetString("LBL_SunTracking"))
		list.Add(RM.GetString("LBL_Value"))
		Me.DataList = list
	End Sub
End Class

<ComVisible(False)> Public Class YesNoCombo
	Inherits GridComboBox

	Protected Overrides Function GetDataObjectSelected(ByVal context As ITypeDescriptorContext) As Object
		Return ListBox.SelectedItem
	End Function
	''' <summary>
	''' Yes comes first, No second; the selected result is the localized text, not a Boolean.
	''' </summary>
	Protected Overrides Sub RetrieveDataList(ByVal context As ITypeDescriptorContext)
		Dim list As New List(Of String)()
		list.Add(RM.GetString("LBL_Yes"))
		list.Add(RM.GetString("LBL_No"))
		Me.DataList = list
	End Sub
End Class

<ComVisible(False)> Public Class NewDHCombo
	Inherits GridComboBox

	Protected Overrides Function GetDataObjectSelected(ByVal context As ITypeDescriptorContext) As Object
		Return ListBox.SelectedItem
	End Function
	Protected Overrides Sub RetrieveDataList(ByVal context As ITypeDescriptorContext)
		Dim list As New List(Of String)()
		list.Add(RM.GetString("LBL_NewDHSystem"))
		list.Add(RM.GetString("LBL_ExistingOrNotDH"))
		Me.DataList = list
	End Sub
End Class

<ComVisible(False)> Public Class NPOVersionCombo
	Inherits GridComboBox

	Protected Overrides Function GetDataObjectSelected(ByVal context As ITypeDescriptorContext) As Object
		Return ListBox.SelectedItem
	End Function
	''' <summary>
	''' Seven entries: a not-applicable choice followed by one key per listed edition, added in the
	''' order shown.
	''' </summary>
	Protected Overrides Sub RetrieveDataList(ByVal context As ITypeDescriptorContext)
		Dim list As New List(Of String)()
		list.Add(RM.GetString("LBL_NotApplicable"))
		list.Add(RM.GetString("LBL_NPO2007"))
		list.Add(RM.GetString("LBL_NPO2010"))
		list.Add(RM.GetString("LBL_NPO2013"))
		list.Add(RM.GetString("LBL_NPO2016"))
		list.Add(RM.GetString("LBL_NPO2019"))
		list.Add(RM.GetString("LBL_NPO2022"))
		Me.DataList = list
	End Sub
End Class

<ComVisible(False)> Public Class MixingBoxShutoffCombo
	Inherits GridComboBox

	Protected Overrides Function GetDataObjectSelected(ByVal context As ITypeDescriptorContext) As Object
		Return ListBox.SelectedItem
	End Function
	''' <summary>
	''' Two fixed options.
	''' </summary>
	Protected Overrides Sub RetrieveDataList(ByVal context As ITypeDescriptorContext)
		Dim list As New List(Of String)()
		list.Add(RM.GetString("LBL_Drybulb"))
		list.Add(RM.GetString("LBL_Enthalpy"))
		Me.DataList = list
	End Sub
End Class

<ComVisible(False)> Public Class DistributionEfficiencyMethodCombo
	Inherits GridComboBox

	Protected Overrides Function GetDataObjectSelected(ByVal context As ITypeDescriptorContext) As Object
		Return ListBox.SelectedItem
	End Function
	''' <summary>
	''' Two fixed options; as with every combo here, selecting one returns its display string via
	''' ListBox.SelectedItem.
	''' </summary>
	Protected Overrides Sub RetrieveDataList(ByVal context As ITypeDescriptorContext)
		Dim list As New List(Of String)()
		list.Add(RM.GetString("LBL_Percentage"))
		list.Add(RM.GetString("LBL_Watts"))
		Me.DataList = list
	End Sub
End Class

' Filters the properties a property grid shows for a group object. The base expandable converter
' supplies the descriptors, and each one is matched by display name against the strings
' RM.GetString returns for the label keys. Name, pipe length and method always pass.
' ShowDistributionEfficiency picks either the efficiency entry or the heat loss/gain entries.
Imports System.ComponentModel
Public Class GroupConverter
	Inherits ExpandableObjectConverter

	Sub New()
	End Sub

	Public Overloads Overrides Function GetProperties(ByVal context As ITypeDescriptorContext, ByVal value As Object,
																										ByVal attributes As Attribute()) As PropertyDescriptorCollection
		Dim col As PropertyDescriptorCollection = MyBase.GetProperties(context, value, attributes)
		Dim sorted As New List(Of System.ComponentModel.PropertyDescriptor)(col.Count)
		' Computed once per call. True keeps the efficiency entry and False keeps heat loss and
		' heat gain, so the two alternatives never appear together.
		Dim show As Boolean = ShowDistributionEfficiency(value)
		For Each desc As PropertyDescriptor In col
			Select Case desc.DisplayName
				Case RM.GetString("LBL_Name"), RM.GetString("LBL_PipeLength"), RM.GetString("LBL_DistributionEfficiencyMethod")
					sorted.Add(desc)
				Case RM.GetString("LBL_DistributionEfficiency")
					If show Then sorted.Add(desc)
				Case RM.GetString("LBL_DistributionHeatLoss"), RM.GetString("LBL_DistributionHeatGain")
					If Not show Then sorted.Add(desc)
			End Select
		Next
		' Descriptors matching no label are dropped, and True makes the returned collection
		' read-only.
		Return New PropertyDescriptorCollection(sorted.ToArray, True)
	End Function

	Private Function ShowDistributionEfficiency(value As Object) As Boolean
		Dim result As Boolean = True
		' Exact type comparison means subclasses and any other type fall through and keep the
		' default True. A Nothing value makes GetType throw.
		Dim type As Type = value.GetType
		If type Is GetType(DHWGroup) Then
			If DirectCast(value, DHWGroup).UseDistributionHeatLossProfile Then
				result = False
			End If
		ElseIf type Is GetType(HeatGroup) Then
			If DirectCast(value, HeatGroup).UseDistributionHeatLossProfile Then
				result = False
			End If
		ElseIf type Is GetType(CoolGroup) Then
			If DirectCast(value, CoolGroup).UseDistributionHeatGainProfile Then
				result = False
			End If
		End If
		Return result
	End Function

End Class

' Holds a damper's capacity and minimum and maximum flow rates, then exports and serialises them.
' Each numeric setter ignores negative input. On export, capacity reaches the TPD damper only
' under LCUKBR, where the flow type is none, and otherwise the min/max flow type is set.
Option Strict Off
Option Explicit On
Imports System.Drawing.Design

Public Class compDamper
	Inherits sysCompBase

	Private CapacityField As Double = 100
	Private MinFlowRateField As Double = 0
	Private MaxFlowRateField As Double = 0

	Public Sub New(ByVal sys As HVACBase)
		MyBase.New(sys)
		Init()
	End Sub

	Protected Overrides Sub Init()
		MyBase.Name = tpdxGlobals.RM.GetString("LBL_Damper")
	End Sub

	''' <summary>
	''' No special setup for any InitType, so the damper keeps its constructor defaults.
	''' </summary>
	Public Overrides Sub InitSpecial(ByVal type As tpdxEnums.InitType)

	End Sub

	<System.ComponentModel.Browsable(False)> Public Overrides ReadOnly Property ComponentType() As tpdxEnums.ComponentType
		Get
			ComponentType = tpdxEnums.ComponentType.Damper
		End Get
	End Property

    <System.ComponentModel.Browsable(False)>
    Public Property Capacity() As Double
		Get
			Return CapacityField
		End Get
		Set(ByVal Value As Double)
			' A negative value is ignored and the previous value is kept, while 0 is accepted. The
			' two flow-rate setters follow the same rule.
			If Value >= 0 Then
				CapacityField = Value
			End If
		End Set
	End Property

    <System.ComponentModel.Browsable(False)>
    Public Property MinFlowRate() As Double
		Get
			Return MinFlowRateField
		End Get
		Set(ByVal Value As Double)
			If Value >= 0 Then
				MinFlowRateField = Value
			End If
		End Set
	End Property

    <System.ComponentModel.Browsable(False)>
    Public Property MaxFlowRate() As Double
		Get
			Return MaxFlowRateField
		End Get
		Set(ByVal Value As Double)
			If Value >= 0 Then
				MaxFlowRateField = Value
			End If
		End Set
	End Property


    Public Overrides Function Clone(ByVal sys As HVACBase, ByVal dcs As Dictionary(Of DesignCondition, DesignCondition), ByVal grps As Dictionary(Of BaseGroup, BaseGroup)) As compBase
        ' The object initialiser runs the property setters, so the copied values pass the same
        ' non-negative checks.
        Return New compDamper(sys) With {.GroupType = Me.GroupType, .Name = Me.Name, .Capacity = Me.Capacity, .MinFlowRate = Me.MinFlowRate, .MaxFlowRate = Me.MaxFlowRate}
    End Function

    Public Overrides Function Export(ByVal schematic As Object, ByVal bAdd As Boolean) As Object

		Dim d As TPD.Damper
		If bAdd = True Then
			d = CType(schematic, TPD.System).AddDamper
		Else
			d = CType(schematic, TPD.Damper)
		End If

		' The min and max flow fields are not written to TPD in either branch.
		If tpdxMisc.LCUKBR = True Then
			d.Capacity = Capacity
			d.DesignFlowType = TPD.tpdFlowRateType.SI_FlowNone
		Else
			d.DesignFlowType = TPD.tpdFlowRateType.SI_FlowMinMax
		End If

		GUID = d.GUID
		TPDObject = d
		Return d
	End Function

    Public Overrides Sub Serialise(ByVal node As XmlWrapper)
		MyBase.Serialise(node)
		node.Serialise("Capacity", CapacityField)
		node.Serialise("MinFlow", MinFlowRateField)
		node.Serialise("MaxFlow", MaxFlowRateField)
	End Sub

End Class

' compDryCooler models a dry cooler on a circuit. It keeps its settings as raw numbers, exposes
' unit-converted string properties for the grid, and writes the settings into a TPD.DryCooler on
' Export. A maximum flow rate of -1 means sized: Export then marks the TPD flow rate as sized,
' applies the size fraction and links the design condition, and otherwise writes the fixed value.
' The fuel source and design condition point into the plant room's lists: Clone remaps them
' through the dictionaries it is given, and Serialise records them against those lists with setter
' callbacks.
Option Explicit On

Imports System.ComponentModel
Imports System.Drawing.Design
Imports TPD

''' <exclude />
Public Class compDryCooler
	Inherits plantCompBase

	Public Sub New(ByVal parent As BaseCircuit)
		MyBase.New(parent)
		Name = RM.GetString("LBL_DryCooler")
		Init()
	End Sub

	''' <summary>
	''' The constructor calls this after the field initialisers have run, so its values win; for
	''' example, the maximum flow rate starts at 1500, not 0. The design condition is left as it is.
	''' </summary>
	Protected Overrides Sub Init()
		pFuelSource = Nothing
		pMaxFlowRate = 1500
		pSFP = 0.4
		pSetpoint = 10
		pEfficiency = 0.7
		pSizeFraction = 1
	End Sub

	<Browsable(False)> _
	Public Overrides ReadOnly Property ComponentType() As tpdxEnums.ComponentType
		Get
			Return tpdxEnums.ComponentType.DryCooler
		End Get
	End Property

	Dim pFuelSource As FuelSource = Nothing
	Public Property FuelSource() As FuelSource
		Get
			Return pFuelSource
		End Get
		Set(ByVal Value As FuelSource)
			pFuelSource = Value
		End Set
	End Property

	Dim pDesignCondition As DesignCondition = Nothing
	Public Property DesignCondition() As DesignCondition
		Get
			Return pDesignCondition
		End Get
		Set(ByVal Value As DesignCondition)
			pDesignCondition = Value
		End Set
	End Property

	Dim pSetpoint As Double = 0
	Public Property Setpoint() As Double
		Get
			Return pSetpoint
		End Get
		Set(ByVal Value As Double)
			pSetpoint = Value
		End Set
	End Property

	<OurDisplayName("LBL_DesignSupplyTemperature")> _
	Public Property SetpointConv() As String
		Get
			Return Converter.GetStringByValue(pSetpoint, 21, 0, -1)
		End Get
		Set(ByVal value As String)
			pSetpoint = Converter.GetValueByString(value, 21, -1, 0)
		End Set
	End Property

	Private pMaxFlowRate As Double = 0
	Public Property MaxFlowRate() As Double
		Get
			Return pMaxFlowRate
		End Get
		Set(ByVal Value As Double)
			pMaxFlowRate = Value
		End Set
	End Property

	''' <summary>
	''' A value of -1 shows as the localised Sized label, picking Value stores 0 so a number can
	''' then be typed, and any other text is parsed by Converter. The active grid is refreshed after
	''' any change.
	''' </summary>
	<OurDisplayName("LBL_MaxAirFlowRate"), Editor(GetType(SizedCombo), GetType(UITypeEditor))> _
	Public Property MaxFlowRateConv() As String
		Get
			Dim str As String = ""
			If pMaxFlowRate = -1 Then
				' Not a value
				str = RM.GetString("LBL_Sized")
			Else
				str = Converter.GetStringByValue(pMaxFlowRate, 153, 0, -1)
			End If
			Return str
		End Get
		Set(ByVal value As String)
			If value = RM.GetString("LBL_Sized") Then
				pMaxFlowRate = -1 ' Not a value
			ElseIf value = RM.GetString("LBL_Value") Then
				pMaxFlowRate = 0
			Else
				pMaxFlowRate = Converter.GetValueByString(value, 153, -1, 0)
			End If

      If (ActiveGrid IsNot Nothing) Then
        ActiveGrid.Refresh()
      End If
		End Set
	End Property

	Dim pSizeFraction As Double = 0
	Public Property SizeFraction() As Double
		Get
			Return pSizeFraction
		End Get
		Set(ByVal value As Double)
			pSizeFraction = value
		End Set
	End Property

	<OurDisplayName("LBL_MaxAirFlowRateSizeFraction")> _
	Public Property FanModeOneSizeFractionConv() As String
		Get
			Return Converter.GetStringByValue(pSizeFraction, 213, 0, -1)
		End Get
		Set(ByVal value As String)
			pSizeFraction = Converter.GetValueByString(value, 213, -1, 0)
		End Set
	End Property

	Dim pEfficiency As Double
	<Browsable(False)> _
	Public Property Efficiency() As Double
		Get
			Return pEfficiency
		End Get
		Set(ByVal Value As Double)
			pEfficiency = Value
		End Set
	End Property
	<OurDisplayName("LBL_Efficiency")> _
	Public Property EfficiencyConv() As String
		Get
			Return Converter.GetStringByValue(pEfficiency, 213, 0, -1)
		End Get
		Set(ByVal value As String)
			pEfficiency = Converter.GetValueByString(value, 213, -1, 0)
		End Set
	End Property

	Private pSFP As Double
  ''' <summary>
  ''' SFP
  ''' </summary>
	<Browsable(False)> _
	Public Property SFP() As Double
		Get
			Return pSFP
		End Get
		Set(ByVal Value As Double)
			pSFP = Value
		End Set
	End Property
	<OurDisplayName("LBL_SFP")> _
	Public Property SFPConv() As String
		Get
			Return Converter.GetStringByValue(pSFP, 151, 0, -1)
		End Get
		Set(ByVal value As String)
			pSFP = Converter.GetValueByString(value, 151, -1, 0)
		End Set
	End Property

	''' <summary>
	''' Each non-Nothing fuel source and design condition must be a key in its dictionary, because
	''' an indexed Dictionary lookup of a missing key throws KeyNotFoundException.
	''' </summary>
	Public Overrides Function Clone(ByVal parent As BaseCircuit, ByVal srcs As Dictionary(Of FuelSource, FuelSource), ByVal dcs As Dictionary(Of DesignCondition, DesignCondition)) As compBase
		Dim newCoolGen As New compDryCooler(parent)
		newCoolGen.Name = Name
		newCoolGen.GroupType = GroupType

		If pFuelSource IsNot Nothing Then
			newCoolGen.pFuelSource = srcs(pFuelSource)
		End If

		If pDesignCondition IsNot Nothing Then
			newCoolGen.pDesignCondition = dcs(pDesignCondition)
		End If
		newCoolGen.pEfficiency = pEfficiency
		newCoolGen.pSetpoint = pSetpoint
		newCoolGen.pMaxFlowRate = pMaxFlowRate
		newCoolGen.pSizeFraction = pSizeFraction
		newCoolGen.pSFP = pSFP
		Return newCoolGen
	End Function

	''' <summary>
	''' When bAdd is true, obj must be the plant room and a new dry cooler is added to it; when
	''' false, obj must be an existing DryCooler, which is updated in place.
	''' </summary>
	Public Overrides Function Export(ByVal obj As Object, ByVal bAdd As Boolean) As Object
		Dim cooler As DryCooler
		If bAdd Then
			cooler = CType(obj, TPD.PlantRoom).AddDryCooler
		Else
			cooler = CType(obj, DryCooler)
			Dim plntRoom As TPD.PlantRoom = cooler.GetPlantRoom
		End If
		cooler.Name = Name

		cooler.Efficiency.Value = pEfficiency
		cooler.FanSFP.Value = pSFP

		' The sized branch: Sized with size fraction 0.8 sets Type to sized and SizeFraction to
		' 0.8, and the fixed value is not written.
		If pMaxFlowRate = -1 Then
			cooler.MaxFlowRate.Type = tpdSizedVariable.tpdSizedVariable_Sized
			cooler.MaxFlowRate.SizeFraction = pSizeFraction
			' The design condition's TPDObject is used, so that condition has to be exported
			' before this component.
			If DesignCondition IsNot Nothing Then
				cooler.MaxFlowRate.AddDesignCondition(CType(DesignCondition.TPDObject, DesignConditionLoad))
			End If
		Else
			cooler.MaxFlowRate.Type = tpdSizedVariable.tpdSizedVariable_Value
			cooler.MaxFlowRate.Value = pMaxFlowRate
		End If

		If FuelSource IsNot Nothing Then
			' The fuel source is attached through its TPDObject, so it also has to be exported
			' first.
			cooler.SetFuelSource(1, FuelSource.TPDObject)
		End If

		' GUID and TPDObject are updated to the cooler that was just added or updated.
		GUID = cooler.GUID
		TPDObject = cooler
		Return cooler
	End Function

	''' <summary>
	''' Passed as the setter delegate for the design condition in Serialise.
	''' </summary>
	Public Sub SetDesignCondition(ByVal y As DesignCondition)
		Me.pDesignCondition = y
	End Sub

	''' <summary>
	''' Passed as the setter delegate for the fuel source in Serialise.
	''' </summary>
	Public Sub SetFuelSource(ByVal y As FuelSource)
		Me.pFuelSource = y
	End Sub

	Public Overrides Sub Serialise(ByVal node As XmlWrapper)
		MyBase.Serialise(node)
		' This reaches the plant room's lists through ParentCircuit, so the component must have a
		' parent circuit with a plant room.
		node.SerialiseIndex("FuelSource", Me.ParentCircuit.PlantRoom.FuelSources, Me.pFuelSource, AddressOf Me.SetFuelSource)
		node.SerialiseIndex("DesignCondition", Me.ParentCircuit.PlantRoom.DesignConditions, Me.pDesignCondition, AddressOf Me.SetDesignCondition)
		node.Serialise("Efficiency", Me.pEfficiency)
		node.Serialise("Setpoint", Me.pSetpoint)
		node.Serialise("MaxFlowRate", Me.pMaxFlowRate)
		node.Serialise("SizeFraction", Me.pSizeFraction)
		node.Serialise("SFP", Me.pSFP)
	End Sub
End Class

' BaseGroup holds the design settings shared by heating, cooling and refrigerant groups in a plant
' room, and CoolGroup, HeatGroup and RefGroup each fix a group type and supply Clone, Export and
' GetResults. Export adds the matching group to a TPD.PlantRoom, copies the settings across, then
' keeps the created object in TPDObject and its GUID in GUID. GetResults reads from that object,
' so it has to run after Export. Serialise writes the fields to an XmlWrapper and records the
' design condition against the plant room's DesignConditions list, with SetDesignCondition passed
' as the setter. Every constructor asserts that a plant room is present, taken directly or from
' the circuit.
Option Explicit On

Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.Drawing.Design
Imports TPD

''' <exclude />
<TypeConverter(GetType(ExpandableObjectConverter)), Editor(GetType(EmptyEditor), GetType(UITypeEditor)), System.Runtime.InteropServices.ComVisible(False)> _
Public Class BaseGroup
	Implements IXmlSerialise

	''' <summary>
	''' A fresh GUID string becomes TPDxID, separate from GUID, which Export later overwrites with
	''' the TPD object's GUID.
	''' </summary>
	Sub New(ByVal pl As Plantroom)
		TPDxID = System.Guid.NewGuid().ToString()
		PlantroomField = pl

		TasAssert(PlantroomField IsNot Nothing)
	End Sub

	''' <summary>
	''' The plant room comes from the circuit, and the circuit link is what each Export checks
	''' through AlreadyExported.
	''' </summary>
	Sub New(ByVal circ As BaseCircuit)
		TPDxID = System.Guid.NewGuid().ToString()
		Circuit = circ
		PlantroomField = circ.PlantRoom

		TasAssert(PlantroomField IsNot Nothing)
	End Sub

	''' <summary>
	''' Export sets this to the TPD group it creates or returns, and GetResults casts it to the
	''' concrete TPD group type, so it stays Nothing until the first export.
	''' </summary>
	Dim TPDObjectField As Object = Nothing
	<Browsable(False)> _
	Public Property TPDObject() As Object
		Get
			Return TPDObjectField
		End Get
		Set(ByVal value As Object)
			TPDObjectField = value
		End Set
	End Property

	''' <summary>
	''' The expandable grid entry for a group therefore shows no summary text.
	''' </summary>
	Public Overrides Function ToString() As String
		Return ""
	End Function

	Private PlantroomField As Plantroom
	<Browsable(False)> _
	Public ReadOnly Property PlantRoom() As Plantroom
		Get
			Return PlantroomField
		End Get
	End Property


	Dim DesignConditionField As DesignCondition = Nothing
	<Browsable(False)> _
	Public Property DesignCondition() As DesignCondition
		Get
			Return DesignConditionField
		End Get
		Set(ByVal Value As DesignCondition)
			DesignConditionField = Value
		End Set
	End Property


	Protected CircuitField As BaseCircuit = Nothing
	<Browsable(False)> _
	Public Property Circuit() As BaseCircuit
		Get
			Return CircuitField
		End Get
		Set(ByVal value As BaseCircuit)
			Me.CircuitField = value
		End Set
	End Property

	Dim RegulationsObjectField As RegulationObject = Nothing
	<Browsable(False)> _
	Public Property RegsObject() As RegulationObject
		Get
			Return RegulationsObjectField
		End Get
		Set(ByVal Value As RegulationObject)
			RegulationsObjectField = Value
		End Set
	End Property

	' Holds the CAPACITY for condition
	Dim CapacityField As Double = 0
	<Browsable(False)> _
	Public Property Capacity() As Double
		Get
			Return CapacityField
		End Get
		Set(ByVal Value As Double)
			CapacityField = Value
		End Set
	End Property

	''' <summary>
	''' Defaults to 25 and is hidden and read-only in the grid, so only code or loaded XML changes
	''' it.
	''' </summary>
	Dim pPressureDrop As Double = 25
	<Browsable(False), [ReadOnly](True), OurDisplayName("LBL_DesignPressureDropKPA")> _
	Public Property DesignPressureDrop() As Double
		Get
			Return pPressureDrop

		End Get
		Set(ByVal Value As Double)
			pPressureDrop = Value
		End Set
	End Property

	Dim pDeltaT As Double = 0
	<Browsable(False), OurDisplayName("LBL_DesignDeltaTDegC")> _
	Public Property DesignDeltaT() As Double
		Get
			Return pDeltaT
		End Get
		Set(ByVal Value As Double)
			pDeltaT = Value
		End Set
	End Property

	''' <summary>
	''' Defaults to 100, and DistributionEfficiencyConv reads and writes the same pDistEff through
	''' Converter, so the grid and code always see one value.
	''' </summary>
	Dim pDistEff As Double = 100
	<Browsable(False)> _
	Public Property DistributionEfficiency() As Double
		Get
			Return pDistEff
		End Get
		Set(ByVal Value As Double)
			pDistEff = Value
		End Set
	End Property
	<OurDisplayName("LBL_DistributionEfficiency")> _
	Public Property DistributionEfficiencyConv() As String
		Get
			Return Converter.GetStringByValue(pDistEff, 202, 0, -1)
		End Get
		Set(ByVal value As String)
			Dim d As Double = Converter.GetValueByString(value, 202, -1, 0)
			pDistEff = d
		End Set
	End Property

	Dim pName As String = ""
	<Browsable(False), OurCategory("LBL_Circuit")> _
	Public Property Name() As String
		Get
			Return pName
		End Get
		Set(ByVal Value As String)
			pName = Value
		End Set
	End Property

	Dim pGUID As String = ""
	<Browsable(False)> _
	Public Property GUID() As String
		Get
			Return pGUID
		End Get
		Set(ByVal Value As String)
			pGUID = Value
		End Set
	End Property

	Protected TPDxIDField As String = ""
	<Browsable(False)> _
	Public Property TPDxID() As String
		Get
			Return TPDxIDField
		End Get
		Set(ByVal Value As String)
			TPDxIDField = Value
		End Set
	End Property

	''' <summary>
	''' The base version returns Nothing, so only the three subclasses produce real copies.
	''' </summary>
	Public Overridable Function Clone(ByVal pl As Plantroom) As BaseGroup
		Return Nothing
	End Function

	''' <summary>
	''' Copies the scalar settings and both identifiers, so the copy keeps the source's GUID and
	''' TPDxID, and it leaves the design condition, circuit, regulations object and TPDObject to the
	''' caller or subclass.
	''' </summary>
	Protected Sub BaseClone(ByRef grp As BaseGroup)
		grp.Capacity = Capacity
		grp.DesignDeltaT = DesignDeltaT
		grp.DesignPressureDrop = DesignPressureDrop
		grp.DistributionEfficiency = DistributionEfficiency
		grp.GUID = GUID
		grp.Name = Name
		grp.TPDxID = TPDxID
	End Sub

	' Record what type of circuit this is (eg coolgen, chiller)
	Protected TypeField As Integer = 0
	''' <summary>
	''' Casts the integer TypeField that each subclass constructor sets, while Serialise stores the
	''' raw integer.
	''' </summary>
	<Browsable(False)> _
	Public ReadOnly Property Type() As tpdxEnums.GroupType
		Get
			Return CType(TypeField, tpdxEnums.GroupType)
		End Get
	End Property

	Public Overridable Function Export(ByVal plnt As TPD.PlantRoom) As Object
		Return Nothing
	End Function


	Public Overridable Function GetResults() As Object
		Return Nothing
	End Function

	''' <summary>
	''' Passed as the setter delegate to SerialiseIndex in Serialise.
	''' </summary>
	Public Sub SetDesignCondition(ByVal y As DesignCondition)
		Me.DesignConditionField = y
	End Sub

    Public Overridable Sub Serialise(ByVal node As XmlWrapper) Implements IXmlSerialise.Serialise
        node.Serialise("Name", Me.pName)
        node.Serialise("GUID", Me.pGUID)
        node.Serialise("TPDxID", Me.TPDxIDField)
        node.Serialise("RegulationsObject", Me.RegulationsObjectField)
        node.Serialise("Capacity", Me.CapacityField)
        node.Serialise("DistributionEfficiency", Me.pDistEff)
        node.Serialise("PressureDrop", Me.pPressureDrop)
        node.Serialise("DesignDeltaT", Me.pDeltaT)
        ' Serialise reads PlantRoom.DesignConditions, which is why the constructors assert that
        ' the plant room is present.
        node.SerialiseIndex("DesignCondition", PlantRoom.DesignConditions, Me.DesignConditionField, AddressOf Me.SetDesignCondition)
        node.Serialise("Type", Me.TypeField)
    End Sub
End Class

''' <exclude />
Public Class CoolGroup
	Inherits BaseGroup

	''' <summary>
	''' Both constructors give a localised default name, the cooling group type and a new
	''' BRUKL_CoolCirc regulations object.
	''' </summary>
	Sub New(ByVal pl As Plantroom)
		MyBase.New(pl)
		Me.Name = RM.GetString("LBL_NewCoolingGroup")
		TypeField = 2
		RegsObject = New BRUKL_CoolCirc
	End Sub

	Sub New(ByVal circ As BaseCircuit)
		MyBase.New(circ)
		Me.Name = RM.GetString("LBL_NewCoolingGroup")
		TypeField = 2
		RegsObject = New BRUKL_CoolCirc
	End Sub

	Public Overrides Function Clone(ByVal pl As Plantroom) As BaseGroup
		Dim gen As New CoolGroup(pl)
		BaseClone(gen)

		' A new BRUKLCoolingType is built from the source's Type value, so the copy doesn't share
		' the cooling-type object with the source.
		CType(gen.RegsObject, BRUKL_CoolCirc).CoolingType = New BRUKLCoolingType(CType(RegsObject, BRUKL_CoolCirc).CoolingType.Type)

    return gen
  End Function

	''' <summary>
	''' Writes
	''' </summary>
	Public Overrides Function Export(ByVal plnt As TPD.PlantRoom) As Object
		If (Me.Circuit IsNot Nothing) AndAlso Me.Circuit.AlreadyExported Then
			' To avoid LPHW circuit already being flagged as a mixed water system.
			Return Me.TPDObject
		End If
		' Otherwise each call adds another cooling group to plnt, and distribution efficiency is
		' written through its Value member.
		Dim grp As CoolingGroup = plnt.AddCoolingGroup
		grp.Capacity = Capacity
		grp.DesignDeltaT = DesignDeltaT
		grp.DesignPressureDrop = DesignPressureDrop
		grp.DistributionEfficiency.Value = DistributionEfficiency
		If LCUKBR() Then
			grp.MaximumReturnTemp = -2795
		End If
		grp.Name = Name
		' The TPD group's GUID replaces this group's GUID, tying the two together for later
		' lookups.
		GUID = grp.GUID
		TPDObject = grp

		Return grp
	End Function

	''' <summary>
	''' GetResults
	''' </summary>
	Public Overrides Function GetResults() As Object

		' The sum combiner over all periods is read from the exported TPDObject, then wrapped in a
		' ResultContainer tagged as cooling-group demand.
		Dim res As Array = CType(TPDObject, CoolingGroup).GetResultsData _
		(tpdResultsPeriod.tpdResultsPeriod_All, tpdCombinerType.tpdCombinerType_Sum, _
		4, 1, 8760)

		Return New ResultContainer(Me, ResultCategoryType.CoolGroupDemand, Nothing, res)

	End Function
End Class

''' <exclude />
Public Class HeatGroup
	Inherits BaseGroup

	Sub New(ByVal pl As Plantroom)
		MyBase.New(pl)
		Me.Name = RM.GetString("LBL_NewHeatingGroup")
		TypeField = 1
		RegsObject = New BRUKL_HeatCirc
	End Sub

	Sub New(ByVal circ As BaseCircuit)
		MyBase.New(circ)
		Me.Name = RM.GetString("LBL_NewHeatingGroup")
		TypeField = 1
		RegsObject = New BRUKL_HeatCirc
	End Sub

	Public Overrides Function Clone(ByVal pl As Plantroom) As BaseGroup
		Dim gen As New HeatGroup(pl)
		BaseClone(gen)

		' The heating type and heat source are both rebuilt from the source's Type values, so
		' neither object is shared with the copy.
		CType(gen.RegsObject, BRUKL_HeatCirc).HeatingType = New BRUKLHeatingType(CType(RegsObject, BRUKL_HeatCirc).HeatingType.Type)
		CType(gen.RegsObject, BRUKL_HeatCirc).HeatSource = New BRUKLHeatSource(CType(RegsObject, BRUKL_HeatCirc).HeatSource.Type)

		Return gen
	End Function

	''' <summary>
	''' Write
	''' </summary>
	Public Overrides Function Export(ByVal plnt As TPD.PlantRoom) As Object
		If (Me.Circuit IsNot Nothing) AndAlso Me.Circuit.AlreadyExported Then
			' To avoid LPHW circuit already being flagged as a mixed water system.
			Return Me.TPDObject
		End If
		' Otherwise each call adds another heating group to plnt, and the settings are copied the
		' same way as in CoolGroup.Export.
		Dim grp As HeatingGroup = plnt.AddHeatingGroup
		grp.Capacity = Capacity
		grp.DesignDeltaT = DesignDeltaT
		grp.DesignPressureDrop = DesignPressureDrop
		grp.DistributionEfficiency.Value = DistributionEfficiency
		If LCUKBR() Then
			grp.MinimumReturnTemp = -2795
		End If
		grp.Name = Name
		GUID = grp.GUID
		TPDObject = grp

		Return grp
	End Function

	''' <summary>
	''' GetResults
	''' </summary>
	Public Overrides Function GetResults() As Object
		' The sum combiner over all periods is read from the exported TPDObject, so Export must
		' run first, and the result is tagged as heating-group demand.
		Dim res As Array = CType(TPDObject, HeatingGroup).GetResultsData _
		(tpdResultsPeriod.tpdResultsPeriod_All, tpdCombinerType.tpdCombinerType_Sum, _
		4, 1, 8760)

    Return New ResultContainer(Me, ResultCategoryType.HeatGroupDemand, Nothing, res)

  End Function
End Class

''' <exclude />
Public Class RefGroup
	Inherits BaseGroup

	''' <summary>
	''' No regulations object is created here, so RegsObject stays Nothing for refrigerant groups.
	''' </summary>
	Sub New(ByVal pl As Plantroom)
		MyBase.New(pl)
		Me.Name = RM.GetString("LBL_NewRefrigerantGroup")
		TypeField = 32
	End Sub

	Sub New(ByVal circ As BaseCircuit)
		MyBase.New(circ)
		Me.Name = RM.GetString("LBL_NewRefrigerantGroup")
		TypeField = 32
	End Sub

	''' <summary>
	''' Adds pipe length and the cooling-only flag on top of what BaseClone copies.
	''' </summary>
	Public Overrides Function Clone(ByVal pl As Plantroom) As BaseGroup
		Dim gen As New RefGroup(pl)
		BaseClone(gen)
		gen.PipeLength = PipeLength
		gen.CoolingOnly = CoolingOnly
		Return gen
	End Function

	Dim PipeLengthField As Double = 0
	<Browsable(False)> _
	Public Property PipeLength() As Double
		Get
			Return PipeLengthField
		End Get
		Set(ByVal Value As Double)
			PipeLengthField = Value
		End Set
	End Property

	''' <summary>
	''' This hides the base grid entry for this type: the getter always returns "0" and the setter
	''' discards its input, so efficiency changes only through DistributionEfficiency.
	''' </summary>
	<Browsable(False)> _
 Public Property DistributionEfficiencyConv() As String
		Get
			Return CStr(0)
		End Get
		Set(ByVal value As String)

		End Set
	End Property


	''' <summary>
	''' The grid edits pipe length as text that Converter formats and parses, and both directions
	''' write PipeLengthField.
	''' </summary>
	<OurDisplayName("LBL_PipeLength")> _
	Public Property PipeLengthConv() As String
		Get
			Return Converter.GetStringByValue(PipeLengthField, 12, 0, -1)
		End Get
		Set(ByVal value As String)
			Dim d As Double = Converter.GetValueByString(value, 12, -1, 0)
			PipeLengthField = d
		End Set
	End Property

	Dim IsCoolingOnly As Boolean = False
	<Browsable(False)> _
	Public Property CoolingOnly() As Boolean
		Get
			Return IsCoolingOnly
		End Get
		Set(ByVal Value As Boolean)
			IsCoolingOnly = Value
		End Set
	End Property

	''' <summary>
	''' Write
	''' </summary>
	Public Overrides Function Export(ByVal plnt As TPD.PlantRoom) As Object
		If (Me.Circuit IsNot Nothing) AndAlso Me.Circuit.AlreadyExported Then
			' To avoid LPHW circuit already being flagged as a mixed water system.
			Return Me.TPDObject
		End If
		' This Export also writes pipe length through its Value member and makes no LCUKBR
		' adjustment.
		Dim grp As TPD.RefrigerantGroup = plnt.AddRefrigerantGroup
		grp.Capacity = Capacity
		grp.DesignDeltaT = DesignDeltaT
		grp.DesignPressureDrop = DesignPressureDrop
		grp.DistributionEfficiency.Value = DistributionEfficiency
		grp.PipeLength.Value = PipeLength
		grp.Name = Name
		GUID = grp.GUID
		TPDObject = grp

		Return grp
	End Function

    ''' <summary>
    ''' The base fields are written first, then the two refrigerant-only fields.
    ''' </summary>
    Public Overrides Sub Serialise(node As XmlWrapper)
        MyBase.Serialise(node)
        node.Serialise("PipeLength", Me.PipeLengthField)
        node.Serialise("IsCoolingOnly", Me.IsCoolingOnly)
    End Sub
End Class

' Represents one member of an HVAC system by forwarding its identity properties (name,
' description, type, multiplicity, project) to the owning HVACSystem, so all members of one system
' share them. The BRUKL region shows regulation fields in a property grid through combo editors.
' Each of those fields reads and writes the parent's RegsObject cast to BRUKL_System, and the
' getters yield the type's default when LCUKBR() is false. Integral fan energy comes from the
' stored IntegralFanRatio times a heating demand. That demand combines this member's
' MonthlyHeating with an equal share of the parent's MonthlyAHUHeating. Empty overridable hooks
' let derived classes load results from TPD objects.
Imports System.ComponentModel
Imports System.Drawing.Design
Imports CYDAFEN
Imports tpdxEnums
Imports tpdxGlobals
Imports TASOption

''' <summary>
''' Built with its owning system. Parent can be reassigned later, and every forwarding property then
''' follows the new owner.
''' </summary>
Public Class HVACSystemMember
	Inherits HVACBase

	''' <summary>
	''' None of the forwarding properties check this field for Nothing, so it must be set before any
	''' of them is read.
	''' </summary>
	Protected ParentField As HVACSystem = Nothing
	''' <summary>
	''' Read at indices 1 through 12 by the demand helpers. This class never assigns it, so it stays
	''' Nothing unless a derived class fills it.
	''' </summary>
	Protected MonthlyHeating As System.Array = Nothing

	Public Sub New(ByVal parent As HVACSystem)
		ParentField = parent
	End Sub

	<Browsable(False)>
	Public Property Parent() As HVACSystem
		Get
			Return ParentField
		End Get
		Set(ByVal value As HVACSystem)
			ParentField = value
		End Set
	End Property

	<OurCategory("LBL_System"), _
	OurDisplayName("LBL_Name")> _
	Public Overrides Property Name() As String
		Get
			Return ParentField.Name
		End Get
		Set(ByVal value As String)
			' Writes through to the parent, so renaming one member renames the system for every
			' member that shares it.
			ParentField.Name = value
		End Set
	End Property

	<OurCategory("LBL_System"), _
	OurDisplayName("LBL_Description")> _
	Public Property Description() As String
		Get
			Return ParentField.Description
		End Get
		Set(ByVal value As String)
			ParentField.Description = value
		End Set
	End Property

	<Browsable(False)>
	Public Overrides ReadOnly Property Type() As SystemType
		Get
			Return ParentField.Type
		End Get
	End Property

	<Browsable(True), _
	OurCategory("LBL_System"), _
	OurDisplayName("LBL_Multiplicity")> _
	Public Property Multiplicity() As Integer
		Get
			Return ParentField.Multiplicity
		End Get
		Set(ByVal value As Integer)
			' Stored on the parent, so all members of the system share one multiplicity.
			ParentField.Multiplicity = value
		End Set
	End Property

	Public Overrides ReadOnly Property IsAshrae() As Boolean
		Get
			Return Parent.IsAshrae
		End Get
	End Property

	<Browsable(False)>
	Public Overrides ReadOnly Property TypeStr() As String
		Get
			Return Parent.TypeStr
		End Get
	End Property

	<Browsable(False)>
	Public Overrides ReadOnly Property Project() As Model
		Get
			Return Parent.Project
		End Get
	End Property

	''' <summary>
	''' Does nothing here; derived classes may override it.
	''' </summary>
	Public Overridable Sub InitBRUKL()
	End Sub

#Region "BRUKL"

	<Category("BRUKL Details"), DisplayName("HVAC Type")>
	<Editor(GetType(BRUKLHVACTypeCombo), GetType(UITypeEditor))>
	Public Property HVACType() As BRUKLHVACType
		Get
               ' When LCUKBR() is false, this returns Nothing, the default of the property type,
               ' without reading RegsObject, which is also Nothing in that case.
               If Not LCUKBR() Then Return Nothing
               Return DirectCast(RegsObject, BRUKL_System).HVACType
		End Get
		Set(ByVal value As BRUKLHVACType)
               ' DirectCast throws InvalidCastException if the parent's regulation object is not a
               ' BRUKL_System.
               DirectCast(RegsObject, BRUKL_System).HVACType = value
               ' Redraws the grid, when one is active, after the HVAC type changes.
               If ActiveGrid IsNot Nothing Then ActiveGrid.Refresh()
		End Set
	End Property

	<Category("BRUKL Details"), DisplayName("Pump Config")>
       <Editor(GetType(BRUKLPumpConfigCombo), GetType(UITypeEditor))>
       Public Property PumpConfigType() As BRUKLPumpConfigType
           Get
               If Not LCUKBR() Then Return Nothing
               Return DirectCast(RegsObject, BRUKL_System).PumpConfigType
           End Get
           Set(ByVal value As BRUKLPumpConfigType)
               DirectCast(RegsObject, BRUKL_System).PumpConfigType = value
           End Set
       End Property

       <Category("BRUKL Details"), DisplayName("Demand Control")>
       <Editor(GetType(BRUKLDemandControlTypeCombo), GetType(UITypeEditor))>
       Public Property DemandControlType() As BRUKLDemandControlType
           Get
               If Not LCUKBR() Then Return Nothing
               Return DirectCast(RegsObject, BRUKL_System).DemandControlType
           End Get
           Set(ByVal value As BRUKLDemandControlType)
               DirectCast(RegsObject, BRUKL_System).DemandControlType = value
               ' Same grid redraw as for the HVAC type.
               If ActiveGrid IsNot Nothing Then ActiveGrid.Refresh()
           End Set
       End Property

       <Category("BRUKL Details"), DisplayName("Air Flow Regulation")>
       <Editor(GetType(BRUKLAirFlowRegulationTypeCombo), GetType(UITypeEditor))>
       Public Property AirFlowRegulationType() As BRUKLAirFlowRegulationType
           Get
               If Not LCUKBR() Then Return Nothing
               Return DirectCast(RegsObject, BRUKL_System).AirFlowRegulationType
           End Get
           Set(ByVal value As BRUKLAirFlowRegulationType)
               DirectCast(RegsObject, BRUKL_System).AirFlowRegulationType = value
           End Set
       End Property


       <Category("BRUKL Details"), DisplayName("DHW Type")>
       <Editor(GetType(BRUKLHVACDHWTypeCombo), GetType(UITypeEditor))>
       Public Property DHWConfigType() As BRUKLDHWType
           Get
               If Not LCUKBR() Then Return Nothing
               ' DHW data lives in the BRUKL_DHWCirc sub-object rather than directly on
               ' BRUKL_System.
               Return DirectCast(RegsObject, BRUKL_System).BRUKL_DHWCirc.DHWType
           End Get
           Set(ByVal value As BRUKLDHWType)
               DirectCast(RegsObject, BRUKL_System).BRUKL_DHWCirc.DHWType = value
           End Set
       End Property

	<Category("BRUKL Details"), DisplayName("HVAC Guide Heating")>
		<Editor(GetType(BRUKLHeatingTypeCombo), GetType(UITypeEditor))>
		Public Property HeatingConfigType() As BRUKLHeatingType
			Get
                   If Not LCUKBR() Then Return Nothing
                   ' Heating type and heat source below both write into the same BRUKL_HeatCirc
                   ' sub-object.
                   Return DirectCast(RegsObject, BRUKL_System).BRUKL_HeatCirc.HeatingType
			End Get
			Set(ByVal value As BRUKLHeatingType)
                   DirectCast(RegsObject, BRUKL_System).BRUKL_HeatCirc.HeatingType = value
			End Set
		End Property

       <Category("BRUKL Details"), DisplayName("Heat Source Type")>
           <Editor(GetType(BRUKLHeatSourceCombo), GetType(UITypeEditor))>
           Public Property HeatSourceConfigType() As BRUKLHeatSource
               Get
                   If Not LCUKBR() Then Return Nothing
                   Return DirectCast(RegsObject, BRUKL_System).BRUKL_HeatCirc.HeatSource
               End Get
               Set(ByVal value As BRUKLHeatSource)
                   DirectCast(RegsObject, BRUKL_System).BRUKL_HeatCirc.HeatSource = value
               End Set
           End Property

       <Category("BRUKL Details"), DisplayName("HVAC Guide Cooling")>
           <Editor(GetType(BRUKLCoolingTypeCombo), GetType(UITypeEditor))>
           Public Property CoolingConfigType() As BRUKLCoolingType
               Get
                   If Not LCUKBR() Then Return Nothing
                   ' Stored in the separate BRUKL_CoolCirc sub-object.
                   Return DirectCast(RegsObject, BRUKL_System).BRUKL_CoolCirc.CoolingType
               End Get
               Set(ByVal value As BRUKLCoolingType)
                   DirectCast(RegsObject, BRUKL_System).BRUKL_CoolCirc.CoolingType = value
               End Set
           End Property

		<Category("BRUKL Details"), DisplayName("HVAC Guide SFP")>
		<Editor(GetType(BRUKLFanTypeCombo), GetType(UITypeEditor))>
		Public Property FanType() As BRUKLFanType
			Get
				If Not LCUKBR() Then Return Nothing
				Return DirectCast(RegsObject, BRUKL_System).FanType
			End Get
			Set(ByVal value As BRUKLFanType)
				DirectCast(RegsObject, BRUKL_System).FanType = value
			End Set
		End Property

       <Category("BRUKL Details"), DisplayName("HVAC Guide Zone SFP (Supply/Extract)")>
       <Editor(GetType(BRUKLZoneFanTypeCombo), GetType(UITypeEditor))>
       Public Property ZoneFanTypeSupplyExtract() As BRUKLZoneFanType
           Get
               If Not LCUKBR() Then Return Nothing
               ' Uses the same editor as the terminal property below but is stored in its own
               ' field.
               Return DirectCast(RegsObject, BRUKL_System).ZoneFanTypeSupplyExtract
           End Get
           Set(ByVal value As BRUKLZoneFanType)
               DirectCast(RegsObject, BRUKL_System).ZoneFanTypeSupplyExtract = value
           End Set
       End Property

       <Category("BRUKL Details"), DisplayName("HVAC Guide Zone SFP (Terminal)")>
       <Editor(GetType(BRUKLZoneFanTypeCombo), GetType(UITypeEditor))>
       Public Property ZoneFanTypeTerminal() As BRUKLZoneFanType
           Get
               If Not LCUKBR() Then Return Nothing
               Return DirectCast(RegsObject, BRUKL_System).ZoneFanTypeTerminal
           End Get
           Set(ByVal value As BRUKLZoneFanType)
               DirectCast(RegsObject, BRUKL_System).ZoneFanTypeTerminal = value
           End Set
       End Property

	<Category("BRUKL Details"), DisplayName("HVAC Guide Heat Recovery")>
		<Editor(GetType(BRUKLHeatRecTypeCombo), GetType(UITypeEditor))>
		Public Property HeatRecType() As BRUKLHeatRecType
			Get
				If Not LCUKBR() Then Return Nothing
				Return DirectCast(RegsObject, BRUKL_System).HeatRecType
			End Get
			Set(ByVal value As BRUKLHeatRecType)
				DirectCast(RegsObject, BRUKL_System).HeatRecType = value
			End Set
		End Property

       <Category("BRUKL Details"), DisplayName("Shell or core?")>
           <Editor(GetType(BRUKLShellAssumedTypeCombo), GetType(UITypeEditor))>
           Public Property ShellAssumedType() As BRUKLShellAssumedType
               Get
                   If Not LCUKBR() Then Return Nothing
                   Return DirectCast(RegsObject, BRUKL_System).ShellAssumed
               End Get
               Set(ByVal value As BRUKLShellAssumedType)
                   DirectCast(RegsObject, BRUKL_System).ShellAssumed = value
               End Set
           End Property

       <Category("BRUKL Details"), DisplayName("Monitoring for out-of-range values")>
       Public Property HVACMonitoring() As Boolean
           Get
               ' For this Boolean property, returning Nothing gives False.
               If Not LCUKBR() Then Return Nothing
               Return DirectCast(RegsObject, BRUKL_System).HVACMonitoring
           End Get
           Set(ByVal value As Boolean)
               DirectCast(RegsObject, BRUKL_System).HVACMonitoring = value
           End Set
       End Property

       <Category("BRUKL Details"), DisplayName("Does the system have a HEPA Filter?")>
       <Editor(GetType(HEPAFilterTypeCombo), GetType(UITypeEditor))>
       Public Property HEPAFilterType() As BRUKLHEPAFilterType
           Get
               If Not LCUKBR() Then Return Nothing
               Return DirectCast(RegsObject, BRUKL_System).HEPAFilter
           End Get
           Set(ByVal value As BRUKLHEPAFilterType)
               DirectCast(RegsObject, BRUKL_System).HEPAFilter = value
           End Set
       End Property

       <Category("BRUKL Details"), DisplayName("Integral fan power, in W, per kW of heat output by the heating system")>
       Public Property IntegralFanRatioField() As String
           Get
               If Not LCUKBR() Then Return Nothing
               ' The stored ratio is converted to text for the grid.
               Return DirectCast(RegsObject, BRUKL_System).IntegralFanRatio
           End Get
           Set(ByVal value As String)
               ' Non-numeric input stores 0.
               Dim rVal As Integer = 0
               If IsNumeric(value) Then
                   ' CDbl then CInt rounds half to even, so "2.5" stores 2, "3.5" stores 4 and
                   ' "2.7" stores 3.
                   rVal = CInt(CDbl(value))
                   ' Negative input is clamped, so "-4" stores 0.
                   If rVal < 0 Then rVal = 0
               End If
               DirectCast(RegsObject, BRUKL_System).IntegralFanRatio = rVal

           End Set
       End Property

       ''' <summary>
       ''' The setter is empty, so assignments are discarded. The regulation object always comes
       ''' from the parent system, so every member edits the same BRUKL data.
       ''' </summary>
       <Browsable(False)>
       Overrides Property RegsObject As RegulationObject
           Get
               If Not LCUKBR() Then Return Nothing
               Return Parent.RegsObject
           End Get
           Set(ByVal value As RegulationObject)
           End Set
       End Property
	''' <summary>
	''' Adds nothing to the base serialisation.
	''' </summary>
	Public Overrides Sub Serialise(node As XmlWrapper)
		MyBase.Serialise(node)
	End Sub

	''' <summary>
	''' Does nothing here; derived classes may override it to read heating demand from a TPD
	''' component.
	''' </summary>
	Public Overridable Sub RetreieveHeatingDemandResults(tpdComp As TPD.SystemComponent)
		Return
	End Sub

	''' <summary>
	''' Sums twelve months of this member's own heating, plus the parent's AHU heating divided
	''' equally among the parent's members.
	''' </summary>
	Private Function GetAnnualHeatingDemand() As Double
		' With neither source present, the result is 0 rather than an error.
		If (MonthlyHeating Is Nothing) AndAlso (Parent.MonthlyAHUHeating Is Nothing) Then Return 0
		Dim retVal As Double = 0
		If (MonthlyHeating IsNot Nothing) Then
			For i As Integer = 1 To 12
				retVal += MonthlyHeating(i)
			Next
		End If
		If (Parent.MonthlyAHUHeating IsNot Nothing) Then
			For i As Integer = 1 To 12
				' For example, an AHU month of 300 in a system with 3 members adds 100 to each
				' member.
				retVal += Parent.MonthlyAHUHeating(i) / Parent.Members.Count
			Next
		End If
		Return retVal
	End Function

	Private Function GetMonthlyHeatingDemand(ByVal month As Integer) As Double
		' The month is used directly as an index, so it is expected to be 1 to 12.
		If (MonthlyHeating Is Nothing) AndAlso (Parent.MonthlyAHUHeating Is Nothing) Then Return 0
		Dim retVal As Double = 0
		If (MonthlyHeating IsNot Nothing) Then
			retVal += MonthlyHeating(month)
		End If
		If (Parent.MonthlyAHUHeating IsNot Nothing) Then
			retVal += Parent.MonthlyAHUHeating(month) / Parent.Members.Count
		End If
		Return retVal
	End Function

	Public Function CalculateAnnualIntegralFanEnergy() As Double
		' The result is held as Integer, so the Double product is rounded; 20 × 1234 / 1000 =
		' 24.68 becomes 25.
		Dim integralFanEnergy As Integer = 0
		' Only these two HVAC types get integral fan energy; every other type returns 0. Or
		' evaluates both comparisons, so the HVACType getter runs twice.
		If (HVACType.Type = TPDx.hvacType.Chuwc) Or (HVACType.Type = TPDx.hvacType.Olrhf) Then
               ' The string ratio converts to a number here. A ratio of 20 with an annual demand
               ' of 5000 gives 20 × 5000 / 1000 = 100.
               integralFanEnergy = IntegralFanRatioField * GetAnnualHeatingDemand() / 1000
		End If
		Return integralFanEnergy
	End Function

	''' <summary>
	''' This returns 0 when neither MonthlyHeating nor the parent's AHU heating is set.
	''' Otherwise it counts the AHU share, as the annual figure does.
	''' </summary>
	Public Function CaclculateMonthlyIntegralFanEnergy(ByVal month As Integer)
		' The function has no As clause, so the Integer result is returned as Object.
		Dim integralFanEnergy As Integer = 0
		If (MonthlyHeating Is Nothing) AndAlso (Parent.MonthlyAHUHeating Is Nothing) Then Return integralFanEnergy
		If (HVACType.Type = TPDx.hvacType.Chuwc) Or (HVACType.Type = TPDx.hvacType.Olrhf) Then
               ' A ratio of 20 with a monthly demand of 450 gives 9.
               integralFanEnergy = IntegralFanRatioField * GetMonthlyHeatingDemand(month) / 1000
		End If
		Return integralFanEnergy
	End Function
#End Region
	''' <summary>
	''' Does nothing here; derived classes may override it to read results from a TPD system.
	''' </summary>
	Public Overridable Sub RetreieveResults(tpdSystem As TPD.System)
		Return
	End Sub

End Class

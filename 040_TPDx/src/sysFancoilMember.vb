' Models one member of a fan coil system as a set of owned components: a heat exchanger, fresh
' air, extract and terminal fans, cooling and heating coils, and a preheat coil. The constructors
' that take arguments run Init. Init builds the components, names them and gives the fans their
' specific fan powers. It then registers them in the inherited Components list and may apply
' regulation presets. InitSpecial passes a reset type on to the components. Serialise reads or
' writes each component under its own element name and rebuilds the Components list after a read.
' ECVAV is held by the parent fan coil system, not by the member.
Imports System.Windows.Forms
Imports TPDx.tpdxEnums
Imports System.Runtime.InteropServices
Imports System.Resources

Public Class sysFancoilMember
	Inherits HVACSystemMember

	Private ExchangerField As compExchanger = Nothing
	Private FreshAirFanField As compFan = Nothing
	Private ExtractFanField As compFan = Nothing
	Private TerminalFanField As compFan = Nothing
	Private CoolingCoilField As compCoolCoil = Nothing
	Private HeatingCoilField As compHeatCoil = Nothing
	Private PreHeatCoilField As compPreHeat = Nothing
	Private ZoneField As Zone = Nothing
    Private rm As ResourceManager = My.Resources.ResourceManager

    ''' <summary>
    ''' Init is not run here, so every component field starts as Nothing until it is assigned.
    ''' </summary>
    Public Sub New()
    End Sub

	Public Sub New(ByVal bNotional As Boolean)
		Init(bNotional)
	End Sub

    ''' <summary>
    ''' The parent is set before Init because the regulation-preset check in Init reads the parent's
    ''' zone count; with no parent the presets are skipped.
    ''' </summary>
    Public Sub New(ByVal parent As sysFancoil, Optional ByVal bNotional As Boolean = False)
        ParentField = parent
        Init(bNotional)
	End Sub

	''' <summary>
	''' The parent is cast to sysFancoil, so ECVAV needs a parent of that type.
	''' </summary>
	Private ReadOnly Property MyParent() As sysFancoil
		Get
			Return CType(Me.Parent, sysFancoil)
		End Get
	End Property

    Private Sub Init(ByVal bNotional As Boolean)
        ExchangerField = New compExchanger
        FreshAirFanField = New compFan(Me, False, True, True)
        ExtractFanField = New compFan(Me, False, True, True)
        TerminalFanField = New compFan(Me, False, True, False)
        CoolingCoilField = New compCoolCoil(Me)
        HeatingCoilField = New compHeatCoil(Me)

        ExchangerField.Name = rm.GetString("LBL_Exchanger")
        FreshAirFanField.Name = rm.GetString("LBL_FreshAirFan")
        ExtractFanField.Name = rm.GetString("LBL_ExtractFan")
        TerminalFanField.Name = rm.GetString("LBL_TerminalFan")
        CoolingCoilField.Name = rm.GetString("LBL_TerminalCoolingCoil")
        HeatingCoilField.Name = rm.GetString("LBL_TerminalHeatingCoil")

        ' Default specific fan powers are 1.2 for fresh air, 0.9 for extract and 0.6 for terminal;
        ' InitSpecial with Notional replaces these with lower values.
        FreshAirFanField.SFP = 1.2
        FreshAirFanField.FanType = tpdxEnums.FanType.Sized
        ExtractFanField.SFP = 0.9
        ExtractFanField.FanType = tpdxEnums.FanType.Sized
        TerminalFanField.SFP = 0.6
        TerminalFanField.FanType = tpdxEnums.FanType.Sized

        ' This runs after all six fields exist, so the list gets real components; the preheat coil
        ' is created at this point through the lazy PreHeatCoil getter.
        InitComponents()

        'LaunchClient must be set before calling Init
        If tpdxGlobals.LaunchClient = LaunchClientType.UKBRStudio AndAlso Me.Parent IsNot Nothing AndAlso Me.Parent.Zones.Count = 1 Then
            InitBRUKL()
        End If
    End Sub

    ''' <summary>
    ''' Fixes the system-type selections to one preset; Init calls it only for the UKBRStudio client
    ''' with a parent that has exactly one zone.
    ''' </summary>
    Public Overrides Sub InitBRUKL()
        Me.HVACType.Type = TPDx.hvacType.Fcs
        Me.PumpConfigType.Type = enumPumpConfig.VSPMultipleSensorsInSystem
        Me.DemandControlType.Type = TPDx.DemandControlType.None
        Me.CoolingConfigType.Type = hvacTypeCooling.Pacsdt
        Me.DHWConfigType.Type = hvacTypeDHW.DFng
        Me.HeatingConfigType.Type = hvacTypeHeating.BNBNG
        Me.HeatSourceConfigType.Type = hvacHeatSource.LTHWb
        Me.FanType.Type = hvacTypeFan.NBcmvihchr
    End Sub

    ''' <summary>
    ''' The preheat coil is not included in this reset. The notional fan powers are set after each
    ''' component's own InitSpecial, so they are not overwritten by it; for example, the fresh air
    ''' fan goes from 1.2 to 1.0.
    ''' </summary>
    Public Overrides Sub InitSpecial(ByVal type As InitType)
        Me.Exchanger.InitSpecial(type)
        Me.FreshAirFan.InitSpecial(type)
        Me.ExtractFan.InitSpecial(type)
        Me.TerminalFan.InitSpecial(type)
        Me.CoolingCoil.InitSpecial(type)
        Me.HeatingCoil.InitSpecial(type)
        Select Case type
            Case tpdxEnums.InitType.Notional
                Me.FreshAirFan.SFP = 1.0
                Me.ExtractFan.SFP = 0.8
                Me.TerminalFan.SFP = 0.5
        End Select
    End Sub

    ''' <summary>
    ''' The list is cleared first so that the repeated calls from Init and Serialise do not add
    ''' duplicate entries.
    ''' </summary>
    Public Overrides Sub InitComponents()
        Components.Clear()
        Components.Add(ExchangerField)
        Components.Add(FreshAirFanField)
        Components.Add(ExtractFanField)
        Components.Add(TerminalFanField)
        Components.Add(CoolingCoilField)
        Components.Add(HeatingCoilField)
        ' The property, not the field, is used here so that a missing preheat coil is created.
        Components.Add(PreHeatCoil)
        MyBase.InitComponents()
    End Sub

	<OurCategory("LBL_Components"), OurDisplayName("LBL_ExtractFan")> Public Property ExtractFan() As compFan
		Get
			Return ExtractFanField
		End Get
		Set(value As compFan)
			ExtractFanField = value
		End Set
	End Property

	<OurCategory("LBL_Components"), OurDisplayName("LBL_FreshAirFan")> Public Property FreshAirFan() As compFan
		Get
			Return FreshAirFanField
		End Get
		Set(value As compFan)
			FreshAirFanField = value
		End Set
	End Property

	<OurCategory("LBL_Components"), OurDisplayName("LBL_TerminalFan")> Public Property TerminalFan() As compFan
		Get
			Return TerminalFanField
		End Get
		Set(value As compFan)
			TerminalFanField = value
		End Set
	End Property

	''' <summary>
	''' The preheat coil is created on first read, so this getter never returns Nothing.
	''' </summary>
	<OurCategory("LBL_Components"), OurDisplayName("LBL_PreHeatCoil")> Public Property PreHeatCoil() As compPreHeat
		Get
			If (PreHeatCoilField Is Nothing) Then
				PreHeatCoilField = New compPreHeat()
			End If
			Return PreHeatCoilField
		End Get
		Set(value As compPreHeat)
			PreHeatCoilField = value
		End Set
	End Property

	<OurCategory("LBL_Components"), OurDisplayName("LBL_Exchanger")> Public Property Exchanger() As compExchanger
		Get
			Return ExchangerField
		End Get
		Set(value As compExchanger)
			ExchangerField = value
		End Set
	End Property

	<OurCategory("LBL_Components"), OurDisplayName("LBL_HeatingCoil")> Public Property HeatingCoil() As compHeatCoil
		Get
			Return HeatingCoilField
		End Get
		Set(value As compHeatCoil)
			HeatingCoilField = value
		End Set
	End Property

	<OurCategory("LBL_Components"), OurDisplayName("LBL_CoolingCoil")> Public Property CoolingCoil() As compCoolCoil
		Get
			Return CoolingCoilField
		End Get
		Set(value As compCoolCoil)
			CoolingCoilField = value
		End Set
	End Property

	<OurCategory("LBL_Components"), OurDisplayName("LBL_Zone")> Public Overrides Property Zone() As Zone
		Get
			Return ZoneField
		End Get
		Set(value As Zone)
			ZoneField = value
		End Set
	End Property

	''' <summary>
	''' Reads and writes go straight to the parent, so all members of one fan coil system share a
	''' single value.
	''' </summary>
	<OurCategory("LBL_System"), OurDisplayName("LBL_ECVAV"), OurDescription("STR_ThisWillHaveNoEffectOnResultsUnlessDSM")> Public Property ECVAV() As Boolean
		Get
			Return MyParent.ECVAV
		End Get
		Set(value As Boolean)
			MyParent.ECVAV = value
		End Set
	End Property

	Public Overrides Sub ApplyOccupancySchedule(ByVal sched As TPD.PlantSchedule)
        FreshAirFan.TPDObject.SetSchedule(sched)

        ' The extract fan is left unscheduled only when the country is NI and the preheat coil's
        ' reference is enabled.
        If Model.RegsCountry <> tpdxEnums.RegsType.NI OrElse Not PreHeatCoil.ReferenceEnabled Then
            ExtractFan.TPDObject.SetSchedule(sched)
        End If
	End Sub

	''' <summary>
	''' Passed as the setter callback to SerialiseIndex when the zone reference is read.
	''' </summary>
	Public Sub SetZone(ByVal y As Zone)
		ZoneField = y
	End Sub

	Public Overrides Sub Serialise(ByVal node As XmlWrapper)
        ' When no preheat coil exists and the node is not being read, the list is rebuilt so that
        ' the new coil is included. On a read this step is skipped because the list is rebuilt
        ' after all fields are loaded.
        If PreHeatCoilField Is Nothing Then
            PreHeatCoilField = New compPreHeat
            If node.Type <> XmlWrapper.WRType.Read Then
                InitComponents()
            End If
        End If
		MyBase.Serialise(node)

		node.Serialise(Of compExchanger)("Exchanger", ExchangerField)
		node.Serialise(Of compFan)("FreshAirFan", FreshAirFanField)
		node.Serialise(Of compFan)("ExtractFan", ExtractFanField)
		node.Serialise(Of compFan)("TerminalFan", TerminalFanField)
		node.Serialise(Of compCoolCoil)("CoolingCoil", CoolingCoilField)
		node.Serialise(Of compHeatCoil)("HeatingCoil", HeatingCoilField)
		node.Serialise(Of compPreHeat)("PreHeatCoil", PreHeatCoilField)
		' The zone is stored as its position in the project's zone list rather than as a copy.
		node.SerialiseIndex(Of Zone)("Zone", tpdxGlobals.TheProject.Zones, ZoneField, AddressOf SetZone)

		If (node.Type = XmlWrapper.WRType.Read) Then
			'pickup any wierd leftover permanent components
            'or any obsolete ones (like the preheat for example)
			InitComponents()
		End If
	End Sub
End Class

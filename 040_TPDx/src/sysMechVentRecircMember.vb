' Represents one zone of a sysMechVentRecirc system. Only the zone heating, damper and zone
' reference belong to the member. The pre-heat coil, extract and fresh-air fans, exchanger,
' optimiser and heating coil properties forward to the parent system, so every member sees and
' edits the same shared objects. Only the member's own parts go into Components and Serialise; the
' shared ones are left to the parent.
Imports System.ComponentModel
Imports System.Text

Public Class sysMechVentRecircMember
    Inherits HVACSystemMember

    Public Sub New()
    End Sub

    ''' <summary>
    ''' ParentField is set first because Init consults the parent's zone count and MySystem casts
    ''' it.
    ''' </summary>
    Public Sub New(ByVal parent As sysMechVentRecirc)
        MyBase.New()
        Me.ParentField = parent

        Me.Init()

    End Sub

    ''' <summary>
    ''' Casts the parent to sysMechVentRecirc; every forwarding property below depends on this cast
    ''' succeeding.
    ''' </summary>
    Private ReadOnly Property MySystem As sysMechVentRecirc
        Get
            Return CType(MyBase.ParentField, sysMechVentRecirc)
        End Get
    End Property

    ''' <summary>
    ''' Unlike the extract-only member, no fan is created here. The rm field initialiser has already
    ''' run by the time the constructor body calls Init, so the heating name can be looked up.
    ''' </summary>
    Private Sub Init()

        Me.ZoneHeatingField = New compZoneHeating(Me)
        Me.DamperField = New compDamper
        Me.ZoneHeatingField.Name = rm.GetString("LBL_ZoneHeating")
        Me.InitComponents()

        ' Fixed BRUKL selections are applied only under UKBR Studio, and only when the parent has
        ' exactly one zone.
        If tpdxGlobals.LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio AndAlso Me.Parent.Zones.Count = 1 Then
            InitBRUKL()
        End If

    End Sub

    Public Overrides Sub InitBRUKL()
        HVACType.Type = TPDx.hvacType.Chuad
        PumpConfigType.Type = enumPumpConfig.VSPMultipleSensorsInSystem

        DemandControlType.Type = TPDx.DemandControlType.None

        CoolingConfigType.Type = hvacTypeCooling.VCccac
        DHWConfigType.Type = hvacTypeDHW.DFng
        HeatingConfigType.Type = hvacTypeHeating.BNBNG
        HeatSourceConfigType.Type = hvacHeatSource.LTHWb
        FanType.Type = hvacTypeFan.NBaocs

    End Sub

    ''' <summary>
    ''' Only the member-owned heating and damper are listed, not the shared parent components. The
    ''' setters do not rebuild the list, so rerun this after replacing either field.
    ''' </summary>
    Public Overrides Sub InitComponents()
        Me.Components.Clear()
        Me.Components.Add(Me.ZoneHeatingField)
        Me.Components.Add(Me.DamperField)
        MyBase.InitComponents()

    End Sub

    Public Overrides Sub InitSpecial(ByVal type As tpdxEnums.InitType)

    End Sub

    <OurCategory("LBL_Components")> _
    <OurDisplayName("LBL_Zone")> _
    Public Overrides Property Zone() As Zone
        Get
            Return ZoneField
        End Get
        Set(ByVal value As Zone)
            ZoneField = value
        End Set
    End Property

    <OurCategory("LBL_Components")> _
     <OurDisplayName("LBL_PreHeatCoil")> _
     Public Property PreHeatCoil() As compPreHeat
        Get
            Return MySystem.PreHeatCoil
        End Get
        Set(ByVal value As compPreHeat)
            MySystem.PreHeatCoil = value
        End Set
    End Property

    <OurCategory("LBL_Components")> _
    <OurDisplayName("LBL_Damper")> _
    Public Property Damper() As compDamper
        Get
            Return DamperField
        End Get
        Set(ByVal value As compDamper)
            DamperField = value
        End Set
    End Property

    <OurCategory("LBL_Components")> _
     <OurDisplayName("LBL_ZoneHeating")> _
     Public Property ZoneHeating() As compZoneHeating
        Get
            Return ZoneHeatingField
        End Get
        Set(ByVal value As compZoneHeating)
            ZoneHeatingField = value
        End Set
    End Property

    ''' <summary>
    ''' Setting this replaces the parent's extract fan for all members, not just this one.
    ''' </summary>
    <OurCategory("LBL_Components")> _
     <OurDisplayName("LBL_ExtractFan")> _
     Public Property ExtractFan() As compFan
        Get
            Return MySystem.ExtractFan
        End Get
        Set(ByVal value As compFan)
            MySystem.ExtractFan = value
        End Set
    End Property

    <OurCategory("LBL_Components")> _
     <OurDisplayName("LBL_FreshAirFan")> _
     Public Property FreshAirFan() As compFan
        Get
            Return MySystem.FreshAirFan
        End Get
        Set(ByVal value As compFan)
            MySystem.FreshAirFan = value

        End Set
    End Property

    <OurCategory("LBL_Components")> _
      <OurDisplayName("LBL_Exchanger")> _
      Public Property Exchanger() As compExchanger
        Get
            Return MySystem.Exchanger
        End Get
        Set(ByVal value As compExchanger)
            MySystem.Exchanger = value

        End Set
    End Property

    <OurCategory("LBL_Components")> _
        <OurDisplayName("LBL_MixingBox")> _
        Public Property Optimiser() As compOptimiser
        Get
            Return MySystem.Optimiser
        End Get
        Set(ByVal value As compOptimiser)
            MySystem.Optimiser = value

        End Set
    End Property

    <OurCategory("LBL_Components")> _
    <OurDisplayName("LBL_HeatingCoil")> _
    Public Property HeatingCoil() As compHeatCoil
        Get
            Return MySystem.HeatingCoil

        End Get
        Set(ByVal value As compHeatCoil)
            MySystem.HeatingCoil = value

        End Set
    End Property


    ''' <summary>
    ''' The sched argument is not used. For clients other than UKBR Studio, the zone heating's TPD
    ''' object has its schedule removed, so ZoneHeating.TPDObject must already be set.
    ''' </summary>
    Public Overrides Sub ApplyOccupancySchedule(ByVal sched As TPD.PlantSchedule)
        If tpdxGlobals.LaunchClient <> tpdxEnums.LaunchClientType.UKBRStudio Then
            ZoneHeating.TPDObject.RemoveSchedule()
        End If
    End Sub

    Public Sub SetZone(ByVal y As Zone)
        ZoneField = y

    End Sub

    Dim rm As Resources.ResourceManager = My.Resources.ResourceManager

    Private ZoneHeatingField As compZoneHeating = Nothing

    Private DamperField As compDamper = Nothing
    Private ZoneField As Zone = Nothing

    ''' <summary>
    ''' Writes only the heating, damper and zone index. On read, InitComponents rebuilds the list
    ''' from the loaded fields.
    ''' </summary>
    Public Overrides Sub Serialise(ByVal node As XmlWrapper)
        MyBase.Serialise(node)

        node.Serialise("ZoneHeating", Me.ZoneHeatingField)
        node.Serialise("Damper", DamperField)
        node.SerialiseIndex("Zone", tpdxGlobals.TheProject.Zones, ZoneField, AddressOf SetZone)

        If node.Type = XmlWrapper.WRType.Read Then
            Me.InitComponents()
        End If

    End Sub


End Class

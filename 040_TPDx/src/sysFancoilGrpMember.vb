' Models one zone-level member of a fan coil group. The member owns its own damper, terminal
' heating coil, terminal cooling coil and terminal fan. PreHeatCoil, ExtractFan, FreshAirFan,
' Exchanger, HeatingCoil and CoolingCoil read and write straight through to the parent group, so
' members of one group share those components. Building a member with a parent creates the owned
' components and registers them in Components, and in one case it presets the reporting types.
' Serialise writes or reads the owned components and the zone, then rebuilds Components after a
' read.
Imports System.Resources

Public Class sysFancoilGrpMember : Inherits HVACSystemMember
    Private DamperField As compDamper = Nothing
    Private HeatingCoilField As compHeatCoil = Nothing
    Private CoolingCoilField As compCoolCoil = Nothing
    Private TerminalFanField As compFan = Nothing
    Private ZoneField As Zone = Nothing

    Private rm As ResourceManager = My.Resources.ResourceManager

    ''' <summary>
    ''' Init is not run here, so the component fields stay Nothing until something such as a
    ''' Serialise read fills them.
    ''' </summary>
    Public Sub New()

    End Sub
    Public Sub New(parent As sysFancoilGrp)
        ' ParentField must be set before Init, because Init reads Parent.Zones.
        ParentField = parent
        Init()
    End Sub

    ''' <summary>
    ''' Gives typed access to the parent group for the pass-through properties below.
    ''' </summary>
    Private ReadOnly Property MySystem() As sysFancoilGrp
        Get
            Return ParentField
        End Get
    End Property


    Private Sub Init()

        DamperField = New compDamper()

        HeatingCoilField = New compHeatCoil(Me)

        CoolingCoilField = New compCoolCoil(Me)

        TerminalFanField = New compFan(Me, False, True, False)
        TerminalFanField.SFP = 0.6
        TerminalFanField.Name = rm.GetString("LBL_TerminalFan")
        TerminalFan.FanType = tpdxEnums.FanType.Sized


        ' Both terminal coils are controlled to a setpoint.
        HeatingCoilField.HasSetpoint = True
        CoolingCoilField.HasSetpoint = True

        ' Must follow the creation of all four fields, since InitComponents adds these references
        ' to Components.
        InitComponents()

        ' Presets apply only for this launch client when the parent group serves exactly one zone.
        ' With zero or several zones, the defaults stay.
        If LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio AndAlso Parent.Zones.Count = 1 Then
            InitBRUKL()
        End If

    End Sub

    ''' <summary>
    ''' Fixes each reporting configuration type to a single preset value.
    ''' </summary>
    Public Overrides Sub InitBRUKL()
        HVACType.Type = TPDx.hvacType.Fcs
        PumpConfigType.Type = enumPumpConfig.VSPMultipleSensorsInSystem
        DemandControlType.Type = TPDx.DemandControlType.None

        CoolingConfigType.Type = hvacTypeCooling.Pacsdt
        DHWConfigType.Type = hvacTypeDHW.DFng
        HeatingConfigType.Type = hvacTypeHeating.BNBNG
        HeatSourceConfigType.Type = hvacHeatSource.LTHWb
        FanType.Type = hvacTypeFan.NBcmvihchr

    End Sub

    Public Overrides Sub InitComponents()
        ' Clearing first lets this run after Init and again after each read without duplicating
        ' entries. The order is damper, heating coil, cooling coil, fan.
        Components.Clear()
        Components.Add(DamperField)
        Components.Add(HeatingCoilField)
        Components.Add(CoolingCoilField)
        Components.Add(TerminalFanField)

        ' The base step runs only once the list holds this member's components.
        MyBase.InitComponents()
    End Sub


    ''' <summary>
    ''' No extra setup is done for any InitType.
    ''' </summary>
    Public Overrides Sub InitSpecial(type As tpdxEnums.InitType)

    End Sub

    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_Zone")>
    Public Overrides Property Zone() As Zone
        Get
            Return ZoneField
        End Get
        Set(value As Zone)
            ZoneField = value
        End Set
    End Property


    ''' <summary>
    ''' Stored on the parent group, so a change here affects every member of that group.
    ''' </summary>
    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_PreHeatCoil")>
    Public Property PreHeatCoil() As compPreHeat
        Get
            Return MySystem.PreHeatCoil
        End Get
        Set(value As compPreHeat)
            MySystem.PreHeatCoil = value
        End Set
    End Property


    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_Damper")>
    Public Property Damper() As compDamper
        Get
            Return DamperField
        End Get
        Set(value As compDamper)
            DamperField = value
        End Set
    End Property

    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_ExtractFan")>
    Public Property ExtractFan() As compFan
        Get
            Return MySystem.ExtractFan
        End Get
        Set(value As compFan)
            MySystem.ExtractFan = value
        End Set
    End Property

    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_FreshAirFan")>
    Public Property FreshAirFan() As compFan
        Get
            Return MySystem.FreshAirFan
        End Get
        Set(value As compFan)
            MySystem.FreshAirFan = value
        End Set
    End Property


    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_TerminalFan")>
    Public Property TerminalFan() As compFan
        Get
            Return TerminalFanField
        End Get
        Set(value As compFan)
            ' Replacing the fan does not update Components until InitComponents runs again. The
            ' same holds for the damper and terminal coils.
            TerminalFanField = value
        End Set
    End Property

    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_Exchanger")>
    Public Property Exchanger() As compExchanger
        Get
            Return MySystem.Exchanger
        End Get
        Set(value As compExchanger)
            MySystem.Exchanger = value
        End Set
    End Property


    ''' <summary>
    ''' This member's own coil, unlike HeatingCoil below, which belongs to the group.
    ''' </summary>
    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_TerminalHeatingCoil")>
    Public Property TermHeatingCoil() As compHeatCoil
        Get
            Return HeatingCoilField
        End Get
        Set(value As compHeatCoil)
            HeatingCoilField = value
        End Set
    End Property


    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_TerminalCoolingCoil")>
    Public Property TermCoolingCoil() As compCoolCoil
        Get
            Return CoolingCoilField
        End Get
        Set(value As compCoolCoil)
            CoolingCoilField = value
        End Set
    End Property


    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_HeatingCoil")>
    Public Property HeatingCoil() As compHeatCoil
        Get
            Return MySystem.HeatCoil
        End Get
        Set(value As compHeatCoil)
            MySystem.HeatCoil = value
        End Set
    End Property


    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_CoolingCoil")>
    Public Property CoolingCoil() As compCoolCoil
        Get
            Return MySystem.CoolCoil
        End Get
        Set(value As compCoolCoil)
            MySystem.CoolCoil = value
        End Set
    End Property

    ''' <summary>
    ''' The occupancy schedule reaches only the terminal fan's TPD object.
    ''' </summary>
    Public Overrides Sub ApplyOccupancySchedule(ByVal sched As TPD.PlantSchedule)
        Me.TerminalFan.TPDObject.SetSchedule(sched)
    End Sub

    ''' <summary>
    ''' Serves as the callback through which SerialiseIndex restores the zone on read.
    ''' </summary>
    Public Sub SetZone(y As Zone)
        ZoneField = y
    End Sub

    Public Overrides Sub Serialise(node As XmlWrapper)
        MyBase.Serialise(node)

        node.Serialise(Of compDamper)("Damper", DamperField)

        node.Serialise(Of compHeatCoil)("HeatingCoil", HeatingCoilField)
        node.Serialise(Of compCoolCoil)("CoolingCoil", CoolingCoilField)

        node.Serialise(Of compFan)("TerminalFan", TerminalFanField)

        ' The zone is stored as an index into TheProject.Zones, not as a nested object.
        node.SerialiseIndex(Of Zone)("Zone", TheProject.Zones, ZoneField, AddressOf SetZone)

        ' A read replaces the component fields, so Components is rebuilt to point at the newly
        ' read objects.
        If node.Type = XmlWrapper.WRType.Read Then
            InitComponents()
        End If
    End Sub
End Class

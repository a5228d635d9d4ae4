''' <summary>
''' A per-zone member of a constant-volume terminal system: it owns its own zone heating coil,
''' damper and terminal fan, while the pre-heat coil, extract and fresh-air fans, exchanger, mixing
''' box, heating coil and cooling coil properties read and write straight through to the parent
''' sysCAVTerminal. The parameterised constructor sets the parent before calling Init, because Init
''' and the pass-through properties depend on it. Init builds the three owned components, and
''' InitComponents registers them in Components. Serialise reads or writes those components and the
''' zone reference, and rebuilds Components after a read.
''' </summary>
Public Class sysCAVTerminalMember
    Inherits HVACSystemMember

    Private RadiatorField As compHeatCoil = Nothing
    Private DamperField As compDamper = Nothing
    Private TerminalFanField As compFan = Nothing
    Private ZoneField As Zone = Nothing
    Private rm As Resources.ResourceManager = My.Resources.ResourceManager

    ''' <summary>
    ''' Creates no components and sets no parent, so the fields stay Nothing until Serialise fills
    ''' them; any pass-through property would hit a null parent before one is assigned.
    ''' </summary>
    Public Sub New()
    End Sub

    Public Sub New(parent As sysCAVTerminal)
        MyBase.New()
        Me.ParentField = parent
        Init()
    End Sub

    Private ReadOnly Property MySystem As sysCAVTerminal
        Get
            ' DirectCast throws if the parent is any other type, so a member must only be attached
            ' to a sysCAVTerminal.
            Return DirectCast(Me.ParentField, sysCAVTerminal)
        End Get
    End Property


    Private Sub Init()
        RadiatorField = New compHeatCoil(Me)

        TerminalFanField = New compFan(Me, True, False, False)
        DamperField = New compDamper()

        ' Display names come from the resource manager, so they follow the current UI culture.
        Radiator.Name = Me.rm.GetString("LBL_ZoneHeating")
        DamperField.Name = Me.rm.GetString("LBL_Damper")
        TerminalFanField.Name = Me.rm.GetString("LBL_TerminalFan")

        TerminalFanField.SFP = 0.6
        TerminalFanField.FanType = tpdxEnums.FanType.AirChangesPerHour


        InitComponents()

        ' The building-regulations defaults apply only under the UKBRStudio launch client and only
        ' when the parent has exactly one zone.
        If tpdxGlobals.LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio AndAlso Parent.Zones.Count = 1 Then InitBRUKL()
    End Sub

    Public Overrides Sub InitBRUKL()
        ' Each call overwrites all nine classification types with fixed values, discarding any
        ' earlier choice.
        Me.HVACType.Type = TPDx.hvacType.Trcv
        Me.PumpConfigType.Type = enumPumpConfig.CSP
        Me.DemandControlType.Type = TPDx.DemandControlType.None

        Me.CoolingConfigType.Type = hvacTypeCooling.Pacsdt
        Me.DHWConfigType.Type = hvacTypeDHW.DFng
        Me.HeatingConfigType.Type = hvacTypeHeating.BNBNG
        Me.HeatSourceConfigType.Type = hvacHeatSource.LTHWb
        Me.FanType.Type = hvacTypeFan.NBcmvihchr
    End Sub


    Public Overrides Sub InitComponents()
        ' Clearing first means repeated calls, from Init and after every Serialise read, leave
        ' exactly these three owned components, in this order, before the base InitComponents
        ' runs.
        Components.Clear()
        Components.Add(Radiator)
        Components.Add(DamperField)
        Components.Add(TerminalFanField)

        MyBase.InitComponents()
    End Sub

    ''' <summary>
    ''' No special initialisation is done for this member, whatever type is passed.
    ''' </summary>
    Public Overrides Sub InitSpecial(type As tpdxEnums.InitType)

    End Sub

#Region "Component Properties"

    <OurCategory("LBL_Components"), OurDisplayName("LBL_Zone")>
    Public Overrides Property Zone As Zone
        Get
            Return Me.ZoneField
        End Get
        Set(value As Zone)
            Me.ZoneField = value
        End Set
    End Property

    <OurCategory("LBL_Components"), OurDisplayName("LBL_Damper")>
    Public Property Damper As compDamper
        Get
            Return Me.DamperField
        End Get
        Set(value As compDamper)
            Me.DamperField = value
        End Set
    End Property


    <OurCategory("LBL_Components"), OurDisplayName("LBL_PreHeatCoil")>
    Public Property PreHeatCoil As compPreHeat
        Get
            ' Reading or setting this changes the component held by the parent system, not one
            ' owned by this member; the other pass-through properties below work the same way.
            Return Me.MySystem.PreHeatCoil
        End Get
        Set(value As compPreHeat)
            Me.MySystem.PreHeatCoil = value
        End Set
    End Property


    <OurCategory("LBL_Components"), OurDisplayName("LBL_TerminalHeatingCoil")>
    Public Property Radiator As compHeatCoil
        Get
            Return Me.RadiatorField
        End Get
        Set(value As compHeatCoil)
            Me.RadiatorField = value
        End Set
    End Property

    <OurCategory("LBL_Components"), OurDisplayName("LBL_TerminalFan")>
    Public Property TerminalFan As compFan
        Get
            Return Me.TerminalFanField
        End Get
        Set(value As compFan)
            Me.TerminalFanField = value
        End Set
    End Property

    <OurCategory("LBL_Components"), OurDisplayName("LBL_ExtractFan")>
    Public Property ExtractFan As compFan
        Get
            Return Me.MySystem.ExtractFan
        End Get
        Set(value As compFan)
            Me.MySystem.ExtractFan = value
        End Set
    End Property


    <OurCategory("LBL_Components"), OurDisplayName("LBL_FreshAirFan")>
    Public Property FreshAirFan As compFan
        Get
            Return Me.MySystem.FreshAirFan
        End Get
        Set(value As compFan)
            Me.MySystem.FreshAirFan = value
        End Set
    End Property


    <OurCategory("LBL_Components"), OurDisplayName("LBL_Exchanger")>
    Public Property Exchanger As compExchanger
        Get
            Return Me.MySystem.Exchanger
        End Get
        Set(value As compExchanger)
            Me.MySystem.Exchanger = value
        End Set
    End Property

    <OurCategory("LBL_Components"), OurDisplayName("LBL_MixingBox")>
    Public Property Optimiser As compOptimiser
        Get
            Return Me.MySystem.Optimiser
        End Get
        Set(value As compOptimiser)
            Me.MySystem.Optimiser = value
        End Set
    End Property


    <OurCategory("LBL_Components"), OurDisplayName("LBL_HeatingCoil")>
    Public Property HeatingCoil As compHeatCoil
        Get
            Return Me.MySystem.HeatingCoil
        End Get
        Set(value As compHeatCoil)
            Me.MySystem.HeatingCoil = value
        End Set
    End Property


    <OurCategory("LBL_Components"), OurDisplayName("LBL_CoolingCoil")>
    Public Property CoolingCoil As compCoolCoil
        Get
            Return Me.MySystem.CoolingCoil
        End Get
        Set(value As compCoolCoil)
            Me.MySystem.CoolingCoil = value
        End Set
    End Property


#End Region


    ''' <summary>
    ''' Used as the callback that lets SerialiseIndex assign the resolved zone on read.
    ''' </summary>
    Public Sub SetZone(y As Zone)
        ZoneField = y
    End Sub

    Public Overrides Sub Serialise(node As XmlWrapper)
        ' Base data is handled first, in the same order for reading and writing.
        MyBase.Serialise(node)

        node.Serialise(Of compHeatCoil)("Radiator", RadiatorField)
        node.Serialise(Of compDamper)("Damper", DamperField)
        node.Serialise(Of compFan)("TerminalFan", TerminalFanField)

        ' The zone is stored as a reference into the project's zone list rather than as a nested
        ' object; on read, SetZone receives the matching zone.
        node.SerialiseIndex(Of Zone)("Zone", tpdxGlobals.TheProject.Zones, Me.ZoneField, AddressOf SetZone)

        ' Reading may replace the component fields, so Components is rebuilt here; otherwise it
        ' would still hold the objects that Init created.
        If node.Type = XmlWrapper.WRType.Read Then InitComponents()

    End Sub

End Class

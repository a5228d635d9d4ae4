''' <summary>
''' Represents one fancoil unit within a group system. Each member owns its damper, terminal heating
''' and cooling coils and terminal fan, while the pre-heat coil, extract and supply fans, exchanger
''' and main coils are read from and written to the parent group, so every member of that group
''' shares them. The constructor builds the owned parts, gives both terminal coils a setpoint, then
''' lists the four owned parts in the base Components collection. Serialise handles the owned parts
''' and the zone, and after a read it rebuilds Components from the fields.
''' </summary>
Public Class sysFancoilGrpMember
    Inherits HVACSystemMember

    Private DamperField As compDamper = Nothing
    Private HeatingCoilField As compHeatCoil = Nothing
    Private CoolingCoilField As compCoolCoil = Nothing
    Private TerminalFanField As compFan = Nothing
    Private ZoneField As Zone = Nothing

    Public Sub New(parent As sysFancoilGrp)
        MyBase.New(parent)
        Init()
    End Sub

    Private ReadOnly Property MySystem As sysFancoilGrp
        Get
            ' Returns the parent held by the base class as the group type; every shared-component
            ' property below reads and writes through it.
            Return ParentField
        End Get
    End Property

    Private Sub Init() ' зона не изменяется, касается только полей
        DamperField = New compDamper(Me)
        HeatingCoilField = New compHeatCoil(Me)
        CoolingCoilField = New compCoolCoil(Me)
        TerminalFanField = New compFan(Me, False, True, False)
        TerminalFanField.SFP = 0.6
        TerminalFanField.Name = tpdxGlobals.RM.GetString("LBL_TerminalFan")
        ' Goes through the TerminalFan property, which returns TerminalFanField, so this sets the
        ' fan created a few lines above.
        TerminalFan.FanType = tpdxEnums.FanType.Sized

        HeatingCoilField.HasSetpoint = True
        CoolingCoilField.HasSetpoint = True
        ' Runs last so that Components receives the four objects just created rather than Nothing.
        InitComponents()

    End Sub

    Public Overrides Sub InitBRUKL()
        ' Assigns fixed classification values for this member type; none of them depend on the
        ' member's components or zone.
        HVACType.Type = TPDx2021.HvacType.Fancoil
        PumpConfigType.Type = EnumPumpConfig.VSPMultipleSensorsInSystem

        Me.DemandControlType.Type = TPDx2021.DemandControlType.None
        CoolingConfigType.Type = hvacTypeCooling.PACSDT
        DHWConfigType.Type = hvacTypeDHW.DFNG
        HeatingConfigType.Type = hvacTypeHeating.BNBNG
        HeatSourceConfigType.Type = hvacHeatSource.LTHWB
        FanType.Type = hvacTypeFan.NBCMVHC
        ZoneFanTypeSupplyExtract.Type = hvacTypeZoneFan.NoZonalAirDistributionNoEquivalentSystem
        ZoneFanTypeTerminal.Type = hvacTypeZoneFan.NoZonalAirDistributionNoEquivalentSystem
        HeatRecType.Type = hvacTypeHeatRec.PHE
    End Sub

    Public Overrides Sub InitComponents()
        ' Clearing first means repeated calls, from Init and after each Serialise read, replace
        ' the list instead of adding duplicate entries.
        Components.Clear()
        Components.Add(DamperField)
        Components.Add(HeatingCoilField)
        Components.Add(CoolingCoilField)
        Components.Add(TerminalFanField)

        ' Only the four owned components are in the list when the base runs; the group's shared
        ' components are not added by this member.
        MyBase.InitComponents()
    End Sub

    ''' <summary>
    ''' Does nothing for any InitType value.
    ''' </summary>
    Public Overrides Sub InitSpecial(type As tpdxEnums.InitType)

    End Sub
    ''' <summary>
    ''' Stored only in this member's field; setting it does not touch Components or the parent
    ''' group.
    ''' </summary>
    <OurCategory("LBL_Components"), OurDisplayName("LBL_Zone")>
    Public Overrides Property Zone As Zone
        Get
            Return ZoneField
        End Get
        Set(value As Zone)
            ZoneField = value
        End Set
    End Property

    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_PreHeatCoil")>
    Public Property PreHeatCoil As compPreHeat
        Get
            ' Delegates to the group, so a value assigned through any one member is seen by all
            ' members of that group.
            Return MySystem.PreHeatCoil
        End Get
        Set(value As compPreHeat)
            MySystem.PreHeatCoil = value
        End Set
    End Property

    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_Damper")>
    Public Property Damper As compDamper
        Get
            Return DamperField
        End Get
        Set(value As compDamper)
            DamperField = value
        End Set
    End Property

    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_ExtractFan")>
    Public Property ExtractFan As compFan
        Get
            Return MySystem.ExtractFan
        End Get
        Set(value As compFan)
            MySystem.ExtractFan = value
        End Set
    End Property

    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_SupplyFan")>
    Public Property FreshAirFan As compFan
        Get
            Return MySystem.FreshAirFan
        End Get
        Set(value As compFan)
            MySystem.FreshAirFan = value
        End Set
    End Property

    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_TerminalFan")>
    Public Property TerminalFan As compFan
        Get
            Return TerminalFanField
        End Get
        Set(value As compFan)
            TerminalFanField = value
        End Set
    End Property

    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_Exchanger")>
    Public Property Exchanger As compExchanger
        Get
            Return MySystem.Exchanger
        End Get
        Set(value As compExchanger)
            MySystem.Exchanger = value
        End Set
    End Property

    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_TerminalHeatingCoil")>
    Public Property TermHeatingCoil As compHeatCoil
        Get
            Return HeatingCoilField
        End Get
        Set(value As compHeatCoil)
            HeatingCoilField = value
        End Set
    End Property

    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_TerminalCoolingCoil")>
    Public Property TermCoolingCoil As compCoolCoil
        Get
            Return CoolingCoilField
        End Get
        Set(value As compCoolCoil)
            CoolingCoilField = value
        End Set
    End Property

    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_HeatingCoil")>
    Public Property HeatingCoil As compHeatCoil
        Get
            Return MySystem.HeatCoil
        End Get
        Set(value As compHeatCoil)
            MySystem.HeatCoil = value
        End Set
    End Property

    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_CoolingCoil")>
    Public Property CoolingCoil As compCoolCoil
        Get
            Return MySystem.CoolCoil
        End Get
        Set(value As compCoolCoil)
            MySystem.CoolCoil = value
        End Set
    End Property

    Public Overrides Sub ApplyOccupancySchedule(sched As TPD.PlantSchedule)
        ' Only the terminal fan's TPD object gets the schedule; the coils, damper and shared group
        ' parts are not changed here.
        TerminalFan.TPDObject.SetSchedule(sched)
    End Sub


    Public Sub SetZone(y As Zone)
        ' Passed to SerialiseIndex as the callback that restores the zone on read.
        ZoneField = y
    End Sub

    Public Overrides Sub Serialise(node As XmlWrapper)
        MyBase.Serialise(node)
        node.Serialise(Of compDamper)("Damper", DamperField, Me)
        node.Serialise(Of compHeatCoil)("HeatingCoil", HeatingCoilField, Me)
        node.Serialise(Of compCoolCoil)("CoolingCoil", CoolingCoilField, Me)
        node.Serialise(Of compFan)("TerminalFan", TerminalFanField, Me)

        ' The zone is saved as its position in Project.Zones and resolved back through SetZone, so
        ' Project.Zones must already be loaded when a member is read.
        node.SerialiseIndex("Zone", Project.Zones, ZoneField, AddressOf SetZone)

        ' After a read the fields may hold newly read objects, so Components is rebuilt to point
        ' at them.
        If node.Type = XmlWrapper.WRType.Read Then
            InitComponents()
        End If

    End Sub
End Class

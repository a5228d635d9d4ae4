' Models one member of a chilled ceiling / chilled beam air system that owns a heat exchanger,
' supply and extract fans, terminal cooling and heating coils, a pre-heat coil, a terminal flow
' rate and a zone. Construction builds the six components, labels them, sets fan defaults, then
' registers them in Components. When LCUKBR() holds and the parent has exactly one zone,
' classification settings are applied as well. Serialise reads or writes each part and rebuilds
' Components after a read. After simulation, RetreieveResults checks the system GUID and pulls
' monthly heating demand from the heating coil.
Imports System.ComponentModel

Public Class sysChilledCeilingChilledBeamMember
    Inherits HVACSystemMember

    Sub New(parent As sysChilledCeilingChilledBeam)
        MyBase.New(parent)
        Init()
    End Sub
    Private Sub Init()
        m_Exchanger = New compExchanger(Me, False)
        m_FreshAirFan = New compFan(Me, False, True, True)
        m_ExtractFan = New compFan(Me, False, True, True)
        m_CoolCoil = New compCoolCoil(Me)
        m_HeatCoil = New compHeatCoil(Me)
        m_PreHeatCoil = New compPreHeat(Me)
        Exchanger.Name = RM.GetString("LBL_Exchanger")
        FreshAirFan.Name = RM.GetString("LBL_SupplyFan")
        ExtractFan.Name = RM.GetString("LBL_ExtractFan")
        CoolingCoil.Name = RM.GetString("LBL_TerminalCoolingCoil")
        HeatingCoil.Name = RM.GetString("LBL_TerminalHeatingCoil")
        PreHeatCoil.Name = RM.GetString("LBL_PreHeatCoil")

        ' Default SFP values are 1.0 for supply and 0.6 for extract. A Notional InitSpecial later
        ' sets the extract fan to 0.8 and keeps the supply fan at 1.
        FreshAirFan.SFP = 1.0
        FreshAirFan.FanType = tpdxEnums.FanType.Sized
        ExtractFan.SFP = 0.6
        ExtractFan.FanType = tpdxEnums.FanType.Sized

        ' This has to run after all six fields are assigned, because InitComponents adds the field
        ' references themselves to Components.
        InitComponents()

        ' Classification defaults apply only when the owning system serves a single zone.
        If LCUKBR() AndAlso Parent.Zones.Count = 1 Then
            InitBRUKL()
        End If

    End Sub

    ''' <summary>
    ''' Only system-level classification types are set here, such as cooling, heating, heat source,
    ''' fan and heat recovery. No component values change.
    ''' </summary>
    Public Overrides Sub InitBRUKL()
        HVACType.Type = TPDx2021.HvacType.ActiveChilledBeams
        PumpConfigType.Type = EnumPumpConfig.VSPMultipleSensorsInSystem
        Me.DemandControlType.Type = TPDx2021.DemandControlType.None

        CoolingConfigType.Type = hvacTypeCooling.VCCCACLessEqual750
        DHWConfigType.Type = hvacTypeDHW.DFng
        HeatingConfigType.Type = hvacTypeHeating.BNBNG
        HeatSourceConfigType.Type = hvacHeatSource.LTHWb
        FanType.Type = hvacTypeFan.NBcmvhc
        ZoneFanTypeSupplyExtract.Type = hvacTypeZoneFan.NoZonalAirDistributionNoEquivalentSystem
        ZoneFanTypeTerminal.Type = hvacTypeZoneFan.NoZonalAirDistributionNoEquivalentSystem
        HeatRecType.Type = hvacTypeHeatRec.PHE
    End Sub

    ''' <summary>
    ''' Each component runs its own InitSpecial first. The Notional SFP overrides come afterwards,
    ''' so these member-level values replace anything a component set.
    ''' </summary>
    Public Overrides Sub InitSpecial(type As InitType)
        Exchanger.InitSpecial(type)
        FreshAirFan.InitSpecial(type)
        ExtractFan.InitSpecial(type)
        CoolingCoil.InitSpecial(type)
        HeatingCoil.InitSpecial(type)
        PreHeatCoil.InitSpecial(type)
        Select Case type
            Case InitType.Notional
                FreshAirFan.SFP = 1
                ExtractFan.SFP = 0.8
        End Select
    End Sub
    ''' <summary>
    ''' Clearing first keeps repeated calls, from construction and after a serialised read, from
    ''' adding duplicate entries. The base call runs only after the list is filled.
    ''' </summary>
    Public Overrides Sub InitComponents()
        Components.Clear()
        Components.Add(m_Exchanger)
        Components.Add(m_FreshAirFan)
        Components.Add(m_ExtractFan)
        Components.Add(m_CoolCoil)
        Components.Add(m_HeatCoil)
        Components.Add(m_PreHeatCoil)
        MyBase.InitComponents()
    End Sub

    ' COMPONENTS

    Private m_Exchanger As compExchanger = Nothing
    Private m_FreshAirFan As compFan = Nothing
    Private m_ExtractFan As compFan = Nothing
    Private m_HeatCoil As compHeatCoil = Nothing
    Private m_CoolCoil As compCoolCoil = Nothing
    ''' <summary>
    ''' Holds 0 until set. It is stored and serialised here and not used in any calculation in this
    ''' class.
    ''' </summary>
    Private m_TerminalFlowRate As Double
    Private m_PreHeatCoil As compPreHeat = Nothing
    Private m_Zone As Zone = Nothing

    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_Extract")>
    Public Property ExtractFan As compFan
        Get
            Return m_ExtractFan
        End Get
        Set(value As compFan)
            m_ExtractFan = value
        End Set
    End Property
    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_SupplyFan")>
    Public Property FreshAirFan As compFan
        Get
            Return m_FreshAirFan
        End Get
        Set(value As compFan)
            m_FreshAirFan = value
        End Set
    End Property
    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_PreHeatCoil")>
    Public Property PreHeatCoil As compPreHeat
        Get
            Return m_PreHeatCoil
        End Get
        Set(value As compPreHeat)
            m_PreHeatCoil = value
        End Set
    End Property
    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_HeatRecovery")>
    Public Property Exchanger As compExchanger
        Get
            Return m_Exchanger
        End Get
        Set(value As compExchanger)
            m_Exchanger = value
        End Set
    End Property
    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_Heating")>
    Public Property HeatingCoil As compHeatCoil
        Get
            Return m_HeatCoil
        End Get
        Set(value As compHeatCoil)
            m_HeatCoil = value
        End Set
    End Property
    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_Cooling")>
    Public Property CoolingCoil As compCoolCoil
        Get
            Return m_CoolCoil
        End Get
        Set(value As compCoolCoil)
            m_CoolCoil = value
        End Set
    End Property
    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_Zone")>
    Public Overrides Property Zone As Zone
        Get
            Return m_Zone
        End Get
        Set(value As Zone)
            m_Zone = value
        End Set
    End Property

    <Browsable(True)>
    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_TerminalFlowRate")>
    Public Property TerminalFlowRate As Double
        Get
            Return m_TerminalFlowRate
        End Get
        Set(value As Double)
            m_TerminalFlowRate = value
        End Set
    End Property

    ''' <summary>
    ''' Only the two fans receive the occupancy schedule. The coils and exchanger keep whatever
    ''' schedule they already have.
    ''' </summary>
    Public Overrides Sub ApplyOccupancySchedule(sched As TPD.PlantSchedule)

        FreshAirFan.TPDObject.SetSchedule(sched)

        ExtractFan.TPDObject.SetSchedule(sched)


    End Sub

    ''' <summary>
    ''' SerialiseIndex calls this back to assign the zone it resolves from a stored index when
    ''' reading.
    ''' </summary>
    Public Sub SetZone(y As Zone)
        m_Zone = y
    End Sub

    Public Overrides Sub Serialise(node As XmlWrapper)
        MyBase.Serialise(node)
        node.Serialise("Exchanger", m_Exchanger, Me)
        node.Serialise("FreshAirFan", m_FreshAirFan, Me)
        node.Serialise("ExtractFan", m_ExtractFan, Me)
        node.Serialise("CoolingCoil", m_CoolCoil, Me)
        node.Serialise("HeatingCoil", m_HeatCoil, Me)
        node.Serialise("TerminalFlowRate", m_TerminalFlowRate)
        node.Serialise("PreHeatCoil", m_PreHeatCoil, Me)
        ' The zone is saved as its position in Project.Zones, not as a full object, so on read it
        ' resolves back to the shared project zone.
        node.SerialiseIndex(Of Zone)("Zone", Project.Zones, m_Zone, AddressOf SetZone)
        ' A read replaces the component fields, so Components must be rebuilt to point at the new
        ' objects.
        If node.Type = XmlWrapper.WRType.Read Then
            InitComponents()
        End If

    End Sub

    ''' <summary>
    ''' TryCast yields Nothing for any component that is not a heating coil. In that case the type
    ''' test fails and MonthlyHeating keeps its previous value.
    ''' </summary>
    Public Overrides Sub RetreieveHeatingDemandResults(tpdComp As TPD.SystemComponent)
        Dim htc As TPD.HeatingCoil = TryCast(CType(tpdComp, Object), TPD.HeatingCoil)
        If TypeOf (htc) Is TPD.HeatingCoil Then
            ' The coil is bound to the simulation object before reading, because the demand is
            ' taken from that TPDObject.
            HeatingCoil.TPDObject = htc
            MonthlyHeating = HeatingCoil.getHeatingDemandFromHeatingCoil()
        End If
    End Sub
    Public Overrides Sub RetreieveResults(tpdSystem As TPD.System)

        ' Results from a system whose GUID differs from this member's are rejected with an
        ' exception, not read.
        If CType(tpdSystem, TPD.ISystem).GUID <> Me.GUID Then
            Throw New Exception("Retreiving Results for the incorrect air side system!")
        End If

        ' The heating coil is found inside the simulated system by its own GUID and passed on for
        ' demand extraction.
        RetreieveHeatingDemandResults(CType(tpdSystem, TPD.ISystem).GetComponentByGUID(Me.HeatingCoil.GUID))


    End Sub

End Class

''' <summary>
''' Models one zone's share of a sysFATVAV system. Each member creates and owns its own terminal
''' heating coil, damper and terminal fan. Its pre-heat, extract, supply, exchanger, optimiser,
''' heating and cooling properties forward to the parent system, so members with the same parent
''' read and replace the same central plant objects. The constructor builds and names the owned
''' components and sets fan defaults, then InitComponents rebuilds the Components list. Serialise
''' writes or reads the owned components and the zone, and after a read it rebuilds Components so
''' the list matches the loaded fields.
''' </summary>
Public Class sysFATVAVMember
    Inherits HVACSystemMember

    ''' <summary>
    ''' Owned per member and exposed as Radiator, unlike HeatingCoil, which belongs to the parent
    ''' system.
    ''' </summary>
    Private RadiatorField As compHeatCoil = Nothing
    Private DamperField As compDamper = Nothing
    Private TerminalFanField As compFan = Nothing
    Private ZoneField As Zone = Nothing

    Public Sub New(ByVal parent As sysFATVAV)
        MyBase.New(parent)
        Init()
    End Sub

    Private ReadOnly Property MySystem() As sysFATVAV
        Get
            ' Relies on the constructor, which accepts only a sysFATVAV and passes it to the base
            ' class.
            Return CType(ParentField, sysFATVAV)
        End Get
    End Property

    Private Sub Init()
        RadiatorField = New compHeatCoil(Me)
        TerminalFanField = New compFan(Me, True, False, False)
        DamperField = New compDamper(Me)
        ' Names come from the resource manager, so they follow the current UI language.
        Radiator.Name = RM.GetString("LBL_ZoneHeating")
        Damper.Name = RM.GetString("LBL_Damper")
        TerminalFan.Name = RM.GetString("LBL_TerminalFan")
        TerminalFan.SFP = 1.1
        TerminalFan.FanType = tpdxEnums.FanType.AirChangesPerHour
        ' Must run after the three components are created, because it adds those fields to
        ' Components.
        InitComponents()
        ' BRUKL defaults are applied only when LCUKBR() is true and the parent system has exactly
        ' one zone.
        If LCUKBR() AndAlso Parent.Zones.Count = 1 Then
            InitBRUKL()
        End If

    End Sub

    Public Overrides Sub InitBRUKL()
        ' Each line assigns through the .Type of an existing configuration object, so those
        ' objects must already exist when Init calls this.
        Me.HVACType.Type = TPDx2021.HvacType.SingleDuctVAV
        Me.PumpConfigType.Type = EnumPumpConfig.VSPMultipleSensorsInSystem
        Me.DemandControlType.Type = TPDx2021.DemandControlType.None
        Me.CoolingConfigType.Type = hvacTypeCooling.VCCCACLessEqual750
        Me.DHWConfigType.Type = hvacTypeDHW.DFng
        Me.HeatingConfigType.Type = hvacTypeHeating.BNBNG
        Me.HeatSourceConfigType.Type = hvacHeatSource.LTHWb
        Me.FanType.Type = hvacTypeFan.NBcmvhc
        Me.ZoneFanTypeSupplyExtract.Type = hvacTypeZoneFan.NoZonalAirDistributionNoEquivalentSystem
        Me.ZoneFanTypeTerminal.Type = hvacTypeZoneFan.NBfatVAVu
        Me.HeatRecType.Type = hvacTypeHeatRec.PHE
    End Sub

    Public Overrides Sub InitComponents()
        ' Clearing first lets this run again, for example after Serialise reads, without adding
        ' duplicate entries. The add order fixes the component order: radiator, damper, terminal
        ' fan.
        Components.Clear()
        Components.Add(Radiator)
        Components.Add(DamperField)
        Components.Add(TerminalFanField)
        MyBase.InitComponents()
    End Sub

    ''' <summary>
    ''' Does nothing for any InitType.
    ''' </summary>
    Public Overrides Sub InitSpecial(ByVal type As tpdxEnums.InitType)
    End Sub

    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_Zone")>
    Public Overrides Property Zone() As Zone
        Get
            Return ZoneField
        End Get
        Set(ByVal value As Zone)
            ZoneField = value
        End Set
    End Property

    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_PreHeatCoil")>
    Public Property PreHeatCoil() As compPreHeat
        Get
            ' Setting this replaces the coil on the parent, which changes it for every member that
            ' reads through the same parent.
            Return MySystem.PreHeatCoil
        End Get
        Set(ByVal value As compPreHeat)
            MySystem.PreHeatCoil = value
        End Set
    End Property

    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_Damper")>
    Public Property Damper() As compDamper
        Get
            Return DamperField
        End Get
        Set(ByVal value As compDamper)
            DamperField = value
        End Set
    End Property

    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_TerminalHeatingCoil")>
    Public Property Radiator() As compHeatCoil
        Get
            Return RadiatorField
        End Get
        Set(ByVal value As compHeatCoil)
            RadiatorField = value
        End Set
    End Property

    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_TerminalFan")>
    Public Property TerminalFan() As compFan
        Get
            Return TerminalFanField
        End Get
        Set(ByVal value As compFan)
            TerminalFanField = value
        End Set
    End Property

    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_ExtractFan")>
    Public Property ExtractFan() As compFan
        Get
            Return MySystem.ExtractFan
        End Get
        Set(ByVal value As compFan)
            MySystem.ExtractFan = value
        End Set
    End Property

    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_SupplyFan")>
    Public Property FreshAirFan() As compFan
        Get
            Return MySystem.FreshAirFan
        End Get
        Set(ByVal value As compFan)
            MySystem.FreshAirFan = value
        End Set
    End Property

    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_Exchanger")>
    Public Property Exchanger() As compExchanger
        Get
            Return MySystem.Exchanger
        End Get
        Set(ByVal value As compExchanger)
            MySystem.Exchanger = value
        End Set
    End Property

    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_MixingBox")>
    Public Property Optimiser() As compOptimiser
        Get
            Return MySystem.Optimiser
        End Get
        Set(ByVal value As compOptimiser)
            MySystem.Optimiser = value
        End Set
    End Property

    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_HeatingCoil")>
    Public Property HeatingCoil() As compHeatCoil
        Get
            Return MySystem.HeatingCoil
        End Get
        Set(ByVal value As compHeatCoil)
            MySystem.HeatingCoil = value
        End Set
    End Property

    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_CoolingCoil")>
    Public Property CoolingCoil() As compCoolCoil
        Get
            Return MySystem.CoolingCoil
        End Get
        Set(ByVal value As compCoolCoil)
            MySystem.CoolingCoil = value
        End Set
    End Property

    Public Overrides Sub ApplyOccupancySchedule(ByVal sched As TPD.PlantSchedule)
        ' Only the member-owned terminal fan and damper receive the occupancy schedule here.
        TerminalFan.TPDObject.SetSchedule(sched)
        Damper.TPDObject.SetSchedule(sched)
    End Sub

    Public Sub SetZone(ByVal y As Zone)
        ' Passed as the callback to SerialiseIndex, which hands the resolved zone to this method
        ' on read.
        ZoneField = y
    End Sub

    Public Overrides Sub Serialise(node As XmlWrapper)
        MyBase.Serialise(node)
        node.Serialise(Of compHeatCoil)(NameOf(Radiator), RadiatorField, Me)
        node.Serialise(Of compDamper)(NameOf(Damper), DamperField, Me)
        node.Serialise(Of compFan)(NameOf(TerminalFan), TerminalFanField, Me)
        ' The zone is stored as an index into Project.Zones rather than as a nested object.
        node.SerialiseIndex(NameOf(Zone), Project.Zones, ZoneField, AddressOf SetZone)
        ' Components is rebuilt after a read so that it refers to the objects now held in the
        ' fields.
        If node.Type = XmlWrapper.WRType.Read Then
            InitComponents()
        End If
    End Sub

    Public Overrides Sub RetreieveHeatingDemandResults(tpdComp As TPD.SystemComponent)
        ' If tpdComp is not a FanCoilUnit, TryCast yields Nothing and the call below throws inside
        ' the Try. That case then ends in the same message as a failed extraction.
        Dim tpdFCU As TPD.FanCoilUnit = TryCast(tpdComp, TPD.FanCoilUnit)
        Try
            MonthlyHeating = tpdFCU.getResultsData(TPD.tpdResultsPeriod.tpdMonthly, TPD.tpdCombinerType.tpdUseFirst, 1, 1, 12)
        Catch ex As Exception
            Throw New Exception($"Results data could not be extracted for the fancoil unit in {Me.Name}.")
        End Try
    End Sub
End Class

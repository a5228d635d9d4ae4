''' <summary>
''' Models one zone's terminal within a constant-volume terminal system. It owns its own terminal
''' heating coil, damper and terminal fan. The preheat coil, supply and extract fans, exchanger,
''' mixing box and central coils are read and written straight through to the parent system, so they
''' are shared with it. Init builds and configures the owned parts, then registers them in
''' Components. Serialise persists those parts and a zone reference and rebuilds the component list,
''' and heating results are read back from the simulation object.
''' </summary>
Public Class sysCAVTerminalMember
    Inherits HVACSystemMember

    Private RadiatorField As compHeatCoil = Nothing
    Private DamperField As compDamper = Nothing
    Private TerminalFanField As compFan = Nothing
    ''' <summary>
    ''' Stays Nothing until it is assigned through Zone, SetZone or Serialise.
    ''' </summary>
    Private ZoneField As Zone = Nothing

    Public Sub New(ByVal parent As sysCAVTerminal)
        MyBase.New(parent)
        Init()
    End Sub

    ''' <summary>
    ''' The constructor only accepts a sysCAVTerminal, so this cast holds for every pass-through
    ''' property below.
    ''' </summary>
    Private ReadOnly Property MySystem As sysCAVTerminal
        Get
            Return CType(ParentField, sysCAVTerminal)
        End Get
    End Property


    Private Sub Init()
        RadiatorField = New compHeatCoil(Me)
        TerminalFanField = New compFan(Me, True, False, False)
        DamperField = New compDamper(Me)

        ' Radiator is used here instead of RadiatorField; the property returns the same object,
        ' which was created just above.
        Radiator.Name = RM.GetString("LBL_ZoneHeating")
        DamperField.Name = RM.GetString("LBL_Damper")
        TerminalFanField.Name = RM.GetString("LBL_TerminalFan")

        ' Default terminal fan settings; any later assignment to these properties replaces them.
        TerminalFanField.SFP = 1.1
        TerminalFanField.FanType = tpdxEnums.FanType.AirChangesPerHour

        ' Must run after all three components exist, because InitComponents adds the fields
        ' themselves; calling it earlier would add Nothing entries.
        InitComponents()
        ' Classification defaults are applied only when LCUKBR() is true and the parent has
        ' exactly one zone; with zero or several zones, the base values are left unchanged.
        If LCUKBR() AndAlso Parent.Zones.Count = 1 Then
            InitBRUKL()
        End If
    End Sub

    ''' <summary>
    ''' Sets a fixed classification for this system type and overwrites any values chosen earlier.
    ''' </summary>
    Public Overrides Sub InitBRUKL()
        HVACType.Type = TPDx2021.HvacType.TerminalReheatConstantVolume
        PumpConfigType.Type = EnumPumpConfig.CSP
        DemandControlType.Type = TPDx2021.DemandControlType.None
        CoolingConfigType.Type = hvacTypeCooling.Pacsdt
        DHWConfigType.Type = hvacTypeDHW.DFng
        HeatingConfigType.Type = hvacTypeHeating.BNBNG
        HeatSourceConfigType.Type = hvacHeatSource.LTHWb
        FanType.Type = hvacTypeFan.NBcmvhc
        ZoneFanTypeSupplyExtract.Type = hvacTypeZoneFan.NoZonalAirDistributionNoEquivalentSystem
        ZoneFanTypeTerminal.Type = hvacTypeZoneFan.NBfatVAVu
        HeatRecType.Type = hvacTypeHeatRec.PHE
    End Sub

    Public Overrides Sub InitComponents()
        ' Clearing first lets this run repeatedly, from Init and from Serialise, without
        ' duplicating entries; the base call then runs after the three local components are added.
        Components.Clear()
        Components.Add(Radiator)
        Components.Add(DamperField)
        Components.Add(TerminalFanField)
        MyBase.InitComponents()
    End Sub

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

    ''' <summary>
    ''' Reads and writes go to the parent system, so a change here is seen by every member of that
    ''' same system.
    ''' </summary>
    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_PreHeatCoil")>
    Public Property PreHeatCoil As compPreHeat
        Get
            Return MySystem.PreHeatCoil
        End Get
        Set(value As compPreHeat)
            MySystem.PreHeatCoil = value
        End Set
    End Property

    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_TerminalHeatingCoil")>
    Public Property Radiator() As compHeatCoil
        Get
            Return RadiatorField
        End Get
        Set(value As compHeatCoil)
            RadiatorField = value
        End Set
    End Property

    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_TerminalFan")>
    Public Property TerminalFan() As compFan
        Get
            Return TerminalFanField
        End Get
        Set(value As compFan)
            TerminalFanField = value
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
    <OurDisplayName("LBL_MixingBox")>
    Public Property Optimiser As compOptimiser
        Get
            Return MySystem.Optimiser
        End Get
        Set(value As compOptimiser)
            MySystem.Optimiser = value
        End Set
    End Property

    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_HeatingCoil")>
    Public Property HeatingCoil As compHeatCoil
        Get
            Return MySystem.HeatingCoil
        End Get
        Set(value As compHeatCoil)
            MySystem.HeatingCoil = value
        End Set
    End Property

    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_CoolingCoil")>
    Public Property CoolingCoil As compCoolCoil
        Get
            Return MySystem.CoolingCoil
        End Get
        Set(value As compCoolCoil)
            MySystem.CoolingCoil = value
        End Set
    End Property

    ''' <summary>
    ''' Only the terminal fan receives the occupancy schedule, so its TPDObject must already exist
    ''' when this is called.
    ''' </summary>
    Public Overrides Sub ApplyOccupancySchedule(sched As TPD.PlantSchedule)
        TerminalFan.TPDObject.SetSchedule(sched)
    End Sub


    ''' <summary>
    ''' Setter used by SerialiseIndex to restore the zone from its stored position in Project.Zones.
    ''' </summary>
    Public Sub SetZone(y As Zone)
        ZoneField = y
    End Sub
    Public Overrides Sub Serialise(node As XmlWrapper)
        MyBase.Serialise(node)
        node.Serialise("Radiator", RadiatorField, Me)
        node.Serialise("Damper", DamperField, Me)
        node.Serialise("TerminalFan", TerminalFanField, Me)
        ' The zone is stored as a reference into Project.Zones rather than as a nested object, and
        ' SetZone receives the resolved zone.
        node.SerialiseIndex("Zone", Project.Zones, ZoneField, AddressOf SetZone)
        ' When node.Type is 0, Components is rebuilt so that it lists the current field objects,
        ' which the Serialise calls above may have replaced.
        If node.Type = 0 Then
            InitComponents()
        End If
    End Sub

    Public Overrides Sub RetreieveHeatingDemandResults(tpdComp As TPD.SystemComponent)
        Dim tpdFcu As TPD.FanCoilUnit
        ' TryCast yields Nothing for a component that is not a FanCoilUnit; the call below then
        ' fails and surfaces as the exception naming this member.
        tpdFcu = TryCast(tpdComp, TPD.FanCoilUnit)
        Try
            ' Requests monthly results for the system component, and the returned data replaces
            ' MonthlyHeating.
            MonthlyHeating = tpdFcu.getResultsData(TPD.tpdResultsPeriod.rpMonthly, TPD.tpdCombinerType.ctSystemComponent, 1, 1, 12)
        Catch ex As Exception
            Throw New Exception(String.Format("Results data could not be extracted for the fancoil unit in {0}.", Name))
        End Try
    End Sub

End Class

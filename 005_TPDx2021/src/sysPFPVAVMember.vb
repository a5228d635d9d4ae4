' A per-zone member of a sysPFPVAV system. Each member owns its terminal heating coil, damper and
' terminal fan. The PreHeatCoil, ExtractFan, FreshAirFan, Exchanger, Optimiser, HeatingCoil and
' CoolingCoil properties read and write the parent system's components, so a change made through
' one member is seen by every member of that system. Init builds and names the owned components,
' sets fan defaults and fills Components, and reading from XML rebuilds that list again.
Imports TPD

Public Class sysPFPVAVMember
   Inherits HVACSystemMember
    Public Sub New(parent As sysPFPVAV)
        MyBase.New(parent)
        Init
    End Sub
    Private ReadOnly Property MySystem As sysPFPVAV
        Get
            ' The parent passed to the constructor is cast back to its concrete type so the
            ' shared-component properties can reach it.
            Return CType(ParentField, sysPFPVAV)
        End Get
    End Property
    Private Sub Init
        ' The zone heating component is a heat coil, held by the Radiator property.
        RadiatorField = New compHeatCoil(Me)
        TerminalFanField = New compFan(Me, True, False, False)
        DamperField = New compDamper(Me)
        ' Name
        Radiator.Name = RM.GetString("LBL_ZoneHeating")
        DamperField.Name = RM.GetString("LBL_Damper")
        TerminalFanField.Name = RM.GetString("LBL_TerminalFan")
        ' Settings
        TerminalFanField.SFP = 0.6
        ' This fan type and the SFP of 0.6 above are defaults, set before the component list is
        ' built.
        TerminalFanField.FanType = tpdxEnums.FanType.AirChangesPerHour
        InitComponents()
        ' BRUKL defaults are applied only under LCUKBR and only when the parent system has exactly
        ' one zone. With any other zone count the member keeps its existing settings.
        If LCUKBR AndAlso Parent.Zones.Count=1 Then
            InitBRUKL
        End If
    End Sub
    Public Overrides Sub InitBRUKL()
        ' This fixed set of BRUKL category choices overwrites any choices made earlier.
        HVACType.Type = TPDx2021.HvacType.SingleDuctVAV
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

    Public Overrides Sub InitComponents()
        ' Clearing first stops repeated calls from duplicating entries. The order is terminal
        ' coil, damper, then terminal fan.
        Components.Clear
        Components.Add(Radiator)
        Components.Add(DamperField)
        Components.Add(TerminalFanField)
        MyBase.InitComponents
    End Sub
    ''' <summary>
    ''' This empty override means init types have no effect on this member, and the base version is
    ''' not called.
    ''' </summary>
    Public Overrides Sub InitSpecial(type As tpdxEnums.InitType)
    End Sub

#Region " Components "

#Region " System "

    Private ZoneField As Zone = Nothing
    <OurCategory("LBL_Components"),OurDisplayName("LBL_Zone")>
    Public Overrides Property Zone() As Zone
        Get
            Return ZoneField
        End Get
        Set(ByVal value As Zone)
            ZoneField = value
        End Set
    End Property

    <OurCategory("LBL_Components"),OurDisplayName("LBL_PreHeatCoil")>
    Public Property PreHeatCoil() As compPreHeat
        Get
            ' Reads and writes go to the parent system, so all of its members share one pre-heat
            ' coil.
            Return MySystem.PreHeatCoil
        End Get
        Set(ByVal value As compPreHeat)
            MySystem.PreHeatCoil = value
        End Set
    End Property
    <OurCategory("LBL_Components"),OurDisplayName("LBL_Damper")>
    Public Property Damper() As compDamper
        Get
            Return DamperField
        End Get
        Set(ByVal value As compDamper)
            DamperField = value
        End Set
    End Property
    Private DamperField As compDamper = Nothing

    <OurCategory("LBL_Components"), OurDisplayName("LBL_TerminalHeatingCoil")>
    Public Property Radiator As compHeatCoil
        Get
            Return RadiatorField
        End Get
        Set(value As compHeatCoil)
            RadiatorField = value
        End Set
    End Property
    Private RadiatorField As compHeatCoil = Nothing

    <OurCategory("LBL_Components"),OurDisplayName("LBL_TerminalFan")>
    Public Property TerminalFan As compFan
        Get
            Return TerminalFanField
        End Get
        Set(value As compFan)
            TerminalFanField = value
        End Set
    End Property
    Private TerminalFanField As compFan = Nothing

    <OurCategory("LBL_Components"),OurDisplayName("LBL_ExtractFan")>
    Public Property ExtractFan() As compFan
        Get
            Return MySystem.ExtractFan
        End Get
        Set(ByVal value As compFan)
            MySystem.ExtractFan=value
        End Set
    End Property

    <OurCategory("LBL_Components"),OurDisplayName("LBL_SupplyFan")>
    Public Property FreshAirFan() As compFan
        Get
            Return MySystem.FreshAirFan
        End Get
        Set(ByVal value As compFan)
            MySystem.FreshAirFan = value
        End Set
    End Property

    <OurCategory("LBL_Components"), OurDisplayName("LBL_Exchanger")>
    Public Property Exchanger As compExchanger
        Get
            Return MySystem.Exchanger
        End Get
        Set(value As compExchanger)
            MySystem.Exchanger = value
        End Set
    End Property

    <OurCategory("LBL_Components"), OurDisplayName("LBL_MixingBox")>
    Public Property Optimiser As compOptimiser
        Get
            Return MySystem.Optimiser
        End Get
        Set(value As compOptimiser)
            MySystem.Optimiser = value
        End Set
    End Property

    <OurCategory("LBL_Components"), OurDisplayName("LBL_HeatingCoil")>
    Public Property HeatingCoil As compHeatCoil
        Get
            Return MySystem.HeatingCoil
        End Get
        Set(value As compHeatCoil)
            MySystem.HeatingCoil = value
        End Set
    End Property

    <OurCategory("LBL_Components"), OurDisplayName("LBL_CoolingCoil")>
    Public Property CoolingCoil As compCoolCoil
        Get
            Return MySystem.CoolingCoil
        End Get
        Set(value As compCoolCoil)
            MySystem.CoolingCoil = value
        End Set
    End Property

#End Region

#End Region

    Public Overrides Sub ApplyOccupancySchedule(sched As PlantSchedule)
        ' Only the terminal fan and damper TPD objects receive the schedule; the terminal coil and
        ' the shared components are not scheduled here.
        TerminalFan.TPDObject.SetSchedule(sched)
        Damper.TPDObject.SetSchedule(sched)
    End Sub

    ''' <summary>
    ''' SerialiseIndex calls this to store the zone it resolved from a saved index.
    ''' </summary>
    Public Sub SetZone(y As Zone)
        Me.ZoneField = y
    End Sub

    Public Overrides Sub Serialise(node As XmlWrapper)
        MyBase.Serialise(node)
        node.Serialise("Radiator", RadiatorField, Me)
        node.Serialise("Damper", DamperField, Me)
        node.Serialise("TerminalFan", TerminalFanField, Me)
        ' The zone is saved as its position in Project.Zones and restored through SetZone.
        node.SerialiseIndex("Zone", Project.Zones, ZoneField, AddressOf SetZone)
        ' After reading, the component fields hold the loaded objects, so Components is rebuilt to
        ' list them in place of the ones made in Init.
        If node.Type = XmlWrapper.WRType.Read Then
            InitComponents
        End If
    End Sub

End Class

' Models one zone member of a constant-volume reheat system. It keeps its own zone-heating
' component, damper and zone reference, while the coil, fan, exchanger, optimiser and preheat
' properties forward to the parent system, so all members of one system share those. The
' constructor calls Init, which builds the member's components, registers them through
' InitComponents and may apply fixed BRUKL classifications. Serialise loads or saves the member's
' components and zone, then rebuilds the component list after a read.
' RetreieveHeatingDemandResults links a returned radiator and takes the monthly heating from it.
Imports Microsoft.VisualBasic.CompilerServices
Imports TPDx2021.tpdxGlobals
Imports TPDx2021.tpdxEnums
Imports TPD
Imports TPDx2021.tpdglobals
Imports TPDx2021.tpdxMisc


Public Class sysCAVReheatMember
    Inherits HVACSystemMember

#Region "Private Declarations"



    ''' <summary>
    ''' The Components list holds these same references, so assigning a new object through a setter
    ''' does not reach that list until InitComponents runs again.
    ''' </summary>
    Private ZoneHeatingField As compZoneHeating = Nothing
    Private DamperField As compDamper = Nothing


    ''' <summary>
    ''' Serialise stores this as an index into Project.Zones rather than as the zone itself.
    ''' </summary>
    Private ZoneField As Zone = Nothing


#End Region 'Private Declarations


#Region "Public Constructors"

    Public Sub New(parent As sysCAVReheat)
        MyBase.New(parent)
        Init()
    End Sub

#End Region 'Public Constructors


#Region "Public Properties"


    ''' <summary>
    ''' The constructor only accepts a sysCAVReheat parent, so this cast holds for members built
    ''' through it.
    ''' </summary>
    Private ReadOnly Property MySystem As sysCAVReheat
        Get
            Return DirectCast(ParentField, sysCAVReheat)
        End Get
    End Property


#End Region 'Public Properties


#Region "Public Methods"

    ''' <summary>
    ''' The components must exist before InitComponents runs, or Nothing would be added to the list.
    ''' </summary>
    Private Sub Init()
        ZoneHeatingField = New compZoneHeating(Me)
        DamperField = New compDamper(Me)
        ZoneHeatingField.Name = RM.GetString("LBL_ZoneHeating")
        DamperField.Name = RM.GetString("LBL_Damper")
        InitComponents()

        ' The BRUKL defaults are set only when the parent has exactly one zone, so a member of a
        ' two-zone system keeps the base-class types.
        If LCUKBR() AndAlso Parent.Zones.Count = 1 Then
            InitBRUKL()
        End If

    End Sub

    Public Overrides Sub InitBRUKL()
        HVACType.Type = TPDx2021.HvacType.TerminalReheatConstantVolume
        PumpConfigType.Type = EnumPumpConfig.CSP
        DemandControlType.Type = TPDx2021.DemandControlType.None
        CoolingConfigType.Type = hvacTypeCooling.Pacot
        DHWConfigType.Type = hvacTypeDHW.DFng
        HeatingConfigType.Type = hvacTypeHeating.BNBNG
        HeatSourceConfigType.Type = hvacHeatSource.LTHWb
        FanType.Type = hvacTypeFan.NBcmvhc
        ZoneFanTypeSupplyExtract.Type = hvacTypeZoneFan.NoZonalAirDistributionNoEquivalentSystem
        ZoneFanTypeTerminal.Type = hvacTypeZoneFan.NoZonalAirDistributionNoEquivalentSystem
        HeatRecType.Type = hvacTypeHeatRec.PHE
    End Sub

    Public Overrides Sub InitComponents()
        ' Clearing first lets this run again, for example after a read, without adding duplicate
        ' entries. The member's own components go in ahead of whatever the base call adds.
        Components.Clear()
        Components.Add(ZoneHeatingField)
        Components.Add(DamperField)
        MyBase.InitComponents()
    End Sub

    ''' <summary>
    ''' This member has no special initialisation, and the type argument is ignored.
    ''' </summary>
    Public Overrides Sub InitSpecial(type As InitType)

    End Sub

#End Region 'Public Methods


#Region "Components"

    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_Zone")>
    Public Overrides Property Zone As Zone
        Get
            Return ZoneField
        End Get
        Set
            ZoneField = Value
        End Set
    End Property

    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_Damper")>
    Public Property Damper() As compDamper
        Get
            Return DamperField
        End Get
        Set
            DamperField = Value
        End Set
    End Property


    ''' <summary>
    ''' Setting this on any one member replaces the parent's coil for every member of the system.
    ''' </summary>
    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_PreHeatCoil")>
    Public Property PreHeatCoil() As compPreHeat
        Get
            Return MySystem.PreHeatCoil
        End Get
        Set
            MySystem.PreHeatCoil = Value
        End Set
    End Property

    ''' <summary>
    ''' Despite its name, this exposes ZoneHeatingField, the same object that heating-demand
    ''' retrieval reads from.
    ''' </summary>
    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_ZoneHeating")>
    Public Property Radiator() As compZoneHeating
        Get
            Return ZoneHeatingField
        End Get
        Set
            ZoneHeatingField = Value
        End Set
    End Property

    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_ExtractFan")>
    Public Property ExtractFan() As compFan
        Get
            Return MySystem.ExtractFan
        End Get
        Set
            MySystem.ExtractFan = Value
        End Set
    End Property

    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_SupplyFan")>
    Public Property FreshAirFan() As compFan
        Get
            Return MySystem.FreshAirFan
        End Get
        Set
            MySystem.FreshAirFan = Value
        End Set
    End Property


    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_Exchanger")>
    Public Property Exchanger() As compExchanger
        Get
            Return MySystem.Exchanger
        End Get
        Set
            MySystem.Exchanger = Value
        End Set
    End Property

    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_MixingBox")>
    Public Property Optimiser() As compOptimiser
        Get
            Return MySystem.Optimiser
        End Get
        Set(value As compOptimiser)
            MySystem.Optimiser = value
        End Set
    End Property

    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_HeatingCoil")>
    Public Property HeatingCoil() As compHeatCoil
        Get
            Return MySystem.HeatingCoil
        End Get
        Set
            MySystem.HeatingCoil = Value
        End Set
    End Property

    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_CoolingCoil")>
    Public Property CoolingCoil() As compCoolCoil
        Get
            Return MySystem.CoolingCoil
        End Get
        Set
            MySystem.CoolingCoil = Value
        End Set
    End Property

#End Region 'Components


#Region "Schedules"

    ''' <summary>
    ''' The schedule argument is unused. The radiator's schedule is removed instead of the occupancy
    ''' schedule being applied.
    ''' </summary>
    Public Overrides Sub ApplyOccupancySchedule(sched As PlantSchedule)
        Radiator.TPDObject.RemoveSchedule()
    End Sub

#End Region

#Region "Serialise"
    ''' <summary>
    ''' SerialiseIndex calls this back to assign the zone it resolves from Project.Zones.
    ''' </summary>
    Public Sub SetZone(y As Zone)
        ZoneField = y
    End Sub

    Public Overrides Sub Serialise(node As XmlWrapper)
        MyBase.Serialise(node)

        ' Passes this member in an argument array, matching the component constructors that take
        ' the owning member.
        node.Serialise("ZoneHeating", ZoneHeatingField, New Object() {Me})
        node.Serialise("Damper", DamperField, New Object() {Me})

        node.SerialiseIndex(Of Zone)("Zone", Project.Zones, ZoneField, AddressOf SetZone)

        ' After a read the fields hold newly loaded objects, so the list is rebuilt to point at
        ' them instead of the ones made in Init.
        If node.Type = XmlWrapper.WRType.Read Then
            InitComponents()
        End If

    End Sub
#End Region

    Public Overrides Sub RetreieveHeatingDemandResults(tpdComp As TPD.SystemComponent)

        ' Any other component type is ignored and leaves MonthlyHeating unchanged.
        Dim rad = TryCast(tpdComp, TPD.Radiator)
        If rad IsNot Nothing Then
            Radiator.TPDObject = rad
            MonthlyHeating = Radiator.getHeatingDemandFromRad()
        End If

    End Sub


End Class

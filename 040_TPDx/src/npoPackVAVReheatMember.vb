' Represents one zone's share of a VAV reheat system. Each member owns its own zone heating
' emitter and damper, and forwards the preheat coil, fans, exchanger, mixing box, heating coil and
' cooling coil to the parent sysVAV, so all members share those. Construction with a parent
' creates the emitter and damper, names them and builds the component list. Under the UKBRStudio
' client with a single-zone parent, it also sets fixed BRUKL classifications. The emitter starts
' as a compHeatCoil, and the first read of Radiator wraps it into a compZoneHeating; Serialise
' writes both fields, so either form can be read back.
Imports EDSL.Utility

Public Class npoPackVAVReheatMember
    Inherits HVACSystemMember

    ''' <summary>
    ''' Holds the emitter only until Radiator is first read; that read wraps it and sets this field
    ''' to Nothing.
    ''' </summary>
    Private RadiatorField As compHeatCoil = Nothing

    Private ZoneHeatingField As compZoneHeating = Nothing

    Private DamperField As compDamper = Nothing

#Region " Property Grid Properties "

    Private rm As Resources.ResourceManager = My.Resources.ResourceManager


#End Region

    Private ZoneField As Zone = Nothing

#Region " Constructors "

    ''' <summary>
    ''' Leaves the parent, damper and emitter unset; the properties that go through MySystem need a
    ''' parent before they can be used.
    ''' </summary>
    Sub New()
    End Sub

    Sub New(parent As sysVAV)
        MyBase.New()
        ParentField = parent
        Init()
    End Sub

#End Region


    ''' <summary>
    ''' Shadows the base property so that the forwarding properties below see the parent typed as
    ''' sysVAV.
    ''' </summary>
    Private Shadows ReadOnly Property MySystem() As sysVAV
        Get
            Return ParentField
        End Get
    End Property

    Private Sub Init()

        RadiatorField = New compHeatCoil(Me)
        DamperField = New compDamper


        ' Reading Radiator here already performs the wrap, so after Init the emitter lives in
        ' ZoneHeatingField and RadiatorField is Nothing.
        Radiator.Name = rm.GetString("LBL_ZoneHeating")
        DamperField.Name = rm.GetString("LBL_Damper")

        InitComponents()

        If LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio Then
            ' BRUKL types are set only for a parent with exactly one zone; with more zones they
            ' keep their existing values.
            If Parent.Zones.Count = 1 Then
                InitBRUKL()
            End If
        End If

    End Sub

    Public Overrides Sub InitBRUKL()

        HVACType.Type = TPDx.hvacType.SdVAV
        PumpConfigType.Type = enumPumpConfig.VSPMultipleSensorsInSystem
        Me.DemandControlType.Type = TPDx.DemandControlType.None
        CoolingConfigType.Type = hvacTypeCooling.VCccac
        DHWConfigType.Type = hvacTypeDHW.DFng
        HeatingConfigType.Type = hvacTypeHeating.BNBNG
        HeatSourceConfigType.Type = hvacHeatSource.LTHWb
        FanType.Type = hvacTypeFan.NBcmvihchr
    End Sub

    Public Overrides Sub InitComponents()
        ' The list is cleared first so that repeated calls, such as after a Serialise read, do not
        ' add Radiator and Damper twice.
        Components.Clear()
        Components.Add(Radiator)
        Components.Add(DamperField)
        MyBase.InitComponents()
    End Sub

    Public Overrides Sub InitSpecial(ByVal type As tpdxEnums.InitType)

        ' Only the per-member emitter and damper are initialised; the parent's shared components
        ' are left alone.
        Radiator.InitSpecial(type)
        Damper.InitSpecial(type)

    End Sub

#Region " Component Properties "

    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_Zone")>
    Public Overrides Property Zone() As Zone
        Get
            Return ZoneField
        End Get
        Set(ByVal Value As Zone)
            ZoneField = Value
        End Set
    End Property


    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_PreHeatCoil")>
    Public Property PreHeatCoil() As compPreHeat
        Get
            ' Setting any forwarded component replaces it on the parent, so the change reaches
            ' every member of that system.
            Return MySystem.PreHeatCoil
        End Get
        Set(ByVal Value As compPreHeat)
            MySystem.PreHeatCoil = Value
        End Set
    End Property
    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_Damper")>
    Public Property Damper() As compDamper
        Get
            Return DamperField
        End Get
        Set(ByVal Value As compDamper)
            DamperField = Value
        End Set
    End Property

    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_ZoneHeating")>
    Public Property Radiator() As compZoneHeating
        Get
            ' An existing compHeatCoil is wrapped and released; with neither field set, a new
            ' compZoneHeating is built for this member. For example, after reading data that holds
            ' only Radiator, the first get converts it and returns the wrapper.
            If ZoneHeatingField Is Nothing Then
                If RadiatorField IsNot Nothing Then
                    ZoneHeatingField = New compZoneHeating(RadiatorField)
                    RadiatorField = Nothing
                Else
                    ZoneHeatingField = New compZoneHeating(Me)
                End If
            End If

            Return ZoneHeatingField
        End Get
        Set(ByVal Value As compZoneHeating)
            ZoneHeatingField = Value
        End Set
    End Property

    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_ExtractFan")>
    Public Shadows Property ExtractFan() As compFan
        Get
            Return MySystem.ExtractFan
        End Get
        Set(ByVal Value As compFan)
            MySystem.ExtractFan = Value
        End Set
    End Property
    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_FreshAirFan")>
    Public Shadows Property FreshAirFan() As compFan
        Get
            Return MySystem.FreshAirFan
        End Get
        Set(ByVal Value As compFan)
            MySystem.FreshAirFan = Value
        End Set
    End Property

    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_Exchanger")>
    Public Shadows Property Exchanger() As compExchanger
        Get
            Return MySystem.Exchanger
        End Get
        Set(ByVal Value As compExchanger)
            MySystem.Exchanger = Value
        End Set
    End Property

    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_MixingBox")>
    Public Shadows Property Optimiser() As compOptimiser
        Get
            Return MySystem.Optimiser
        End Get
        Set(ByVal Value As compOptimiser)
            MySystem.Optimiser = Value
        End Set
    End Property

    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_HeatingCoil")>
    Public Shadows Property HeatingCoil() As compHeatCoil
        Get
            Return MySystem.HeatingCoil
        End Get
        Set(ByVal Value As compHeatCoil)
            MySystem.HeatingCoil = Value
        End Set
    End Property

    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_DXCoolingCoil")>
    Public Overridable Property CoolingCoil() As compCoolCoil
        Get
            Return MySystem.CoolingCoil
        End Get
        Set(ByVal Value As compCoolCoil)
            MySystem.CoolingCoil = Value
        End Set
    End Property

#End Region

    Public Overrides Sub ApplyOccupancySchedule(ByVal sched As TPD.PlantSchedule)

        ' The emitter's TPD schedule is removed except under UKBRStudio, where it is left
        ' unchanged.
        If LaunchClient <> tpdxEnums.LaunchClientType.UKBRStudio Then
            Radiator.TPDObject.RemoveSchedule()
        End If
    End Sub

    ''' <summary>
    ''' Callback through which SerialiseIndex restores the zone on read.
    ''' </summary>
    Public Sub SetZone(ByVal y As Zone)
        ZoneField = y
    End Sub


    Public Overrides Sub Serialise(ByVal node As XmlWrapper)
        MyBase.Serialise(node)

        ' Both emitter forms are serialised; after a read, InitComponents reads Radiator, which
        ' wraps a restored compHeatCoil if ZoneHeatingField is still Nothing.
        node.Serialise("Radiator", RadiatorField)
        node.Serialise("ZoneHeating", ZoneHeatingField)
        node.Serialise("Damper", DamperField)
        ' The zone is stored as its index in TheProject.Zones, so reading needs that list in the
        ' same order.
        node.SerialiseIndex(Of Zone)("Zone", TheProject.Zones, ZoneField, AddressOf SetZone)

        If node.Type = XmlWrapper.WRType.Read Then
            InitComponents()
        End If

    End Sub



End Class

' Models one terminal unit of a VRF system with mechanical ventilation. The unit holds its own
' cooling coil, heating coil, damper, fan and zone, while the pre-heat coil, extract fan, fresh
' air fan and exchanger properties read and write the parent system's components. The creation
' constructor records the parent and runs Init, which builds and names the owned components,
' registers them via InitComponents and may apply BRUKL settings. The default constructor builds
' nothing, so such a member gets its components from Serialise, which rebuilds the component list
' after reading.
Imports System.ComponentModel

Public Class sysVRFGrpMechVentMember
    Inherits HVACSystemMember

    ' Models a terminal device on a sysVRFGrpMechVent system

#Region "Private Vars"

    ''' <summary>
    ''' Owned by this member, unlike the ventilation components, which live on the parent.
    ''' </summary>
    Private CoolingCoilField As compCoolCoil = Nothing
    Private HeatingCoilField As compHeatCoil = Nothing
    Private FanField As compFan = Nothing
    Private DamperField As compDamper = Nothing
    Private ZoneField As Zone = Nothing
    Private rm As Resources.ResourceManager = My.Resources.ResourceManager

#End Region

#Region "Constructors"

    ' Default constructor (requires initialisation)
    Public Sub New()
    End Sub

    ' Creation constructor
    Public Sub New(ByVal parent As sysVRFGrpMechVent)
        ' The parent must be set before Init, because Init reads Parent.Zones.
        ParentField = parent
        Init()
    End Sub

    ''' <summary>
    ''' Typed view of the parent; every delegating property below depends on it, so a member without
    ''' a parent throws on those properties.
    ''' </summary>
    Private ReadOnly Property MySystem() As sysVRFGrpMechVent
        Get
            Return ParentField
        End Get
    End Property

    ' Initialisation
    Private Sub Init()
        CoolingCoilField = New compCoolCoil(Me)
        HeatingCoilField = New compHeatCoil(Me)
        DamperField = New compDamper
        ' The fan flags used here are the same ones the Fan getter uses when it recreates a
        ' missing fan.
        FanField = New compFan(Me, True, True, False)

        ' Both coils take the same DX coil label.
        CoolingCoilField.Name = rm.GetString("LBL_DXCoil")
        HeatingCoilField.Name = rm.GetString("LBL_DXCoil")
        FanField.SFP = 0.6
        FanField.FanType = tpdxEnums.FanType.Sized

        ' Add components (sets up names)
        InitComponents()

        ' BRUKL defaults apply only when LaunchClient is UKBRStudio and the parent has exactly one
        ' zone; with more zones the values above stand.
        If LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio AndAlso Parent.Zones.Count = 1 Then
            InitBRUKL()
        End If
    End Sub
#End Region

#Region "BRUKL"
    ' Writing to this system is only ever done by the BRUKL interfaces,
    ' which initialise the system before writing to it
    Public Overrides Sub InitBRUKL()
        ' Each call overwrites all eight settings with fixed values, discarding anything set
        ' earlier.
        HVACType.Type = TPDx.hvacType.Chuad
        PumpConfigType.Type = enumPumpConfig.VSPMultipleSensorsInSystem
        DemandControlType.Type = TPDx.DemandControlType.None ' don't edit demand control for VRF
        CoolingConfigType.Type = hvacTypeCooling.VCccac
        DHWConfigType.Type = hvacTypeDHW.DFng
        HeatingConfigType.Type = hvacTypeHeating.BNBNG
        HeatSourceConfigType.Type = hvacHeatSource.LTHWb
        FanType.Type = hvacTypeFan.NBaocs
    End Sub
#End Region

#Region "Components"

    ' Initialise components - AutoSize & set status based on selected plant
    Public Overrides Sub InitComponents()
        ' Clearing first makes this repeatable when Serialise calls it again after reading: the
        ' list is rebuilt from the current fields instead of being appended to. Only the four
        ' owned components are listed, since the shared ones belong to the parent.
        Components.Clear()

        ' Lowest components
        Components.Add(CoolingCoilField)
        Components.Add(HeatingCoilField)
        Components.Add(DamperField)
        Components.Add(FanField)

        ' The base call runs after the list is filled, so it sees all four components.
        MyBase.InitComponents()
    End Sub


    Public Overrides Sub InitSpecial(ByVal type As tpdxEnums.InitType)

    End Sub
#End Region

#Region "Properties"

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

    ' Terminal fan
    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_DXTerminalFan")>
    Public Property Fan() As compFan
        Get
            ' Recreates the fan with the Init flags when it is Nothing, as on a
            ' default-constructed member.
            If IsNothing(FanField) Then
                FanField = New compFan(Me, True, True, False)
            End If
            Return FanField
        End Get
        Set(value As compFan)
            FanField = value
        End Set
    End Property

    ' Heating coil
    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_DXHeating")>
    Public Property HeatingCoil() As compHeatCoil
        Get
            Return HeatingCoilField
        End Get
        Set(value As compHeatCoil)
            HeatingCoilField = value
        End Set
    End Property

    ' Cooling coil
    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_DXCooling")>
    Public Property CoolingCoil() As compCoolCoil
        Get
            Return CoolingCoilField
        End Get
        Set(value As compCoolCoil)
            CoolingCoilField = value
        End Set
    End Property

    ' Pre-heat coil
    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_PreHeatCoil")>
    Public Property PreHeatCoil() As compPreHeat
        Get
            ' Reads and writes the parent's component, so a set here changes what every member of
            ' that system returns.
            Return MySystem.PreHeatCoil
        End Get
        Set(value As compPreHeat)
            MySystem.PreHeatCoil = value
        End Set
    End Property

    ' Damper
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

    ' Extract Air Fan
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

    ' Fresh Air Fan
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

    ' Exchanger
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
#End Region

#Region "Serialisation"

    ''' <summary>
    ''' Callback through which SerialiseIndex assigns the zone resolved from its index on read.
    ''' </summary>
    Public Sub SetZone(ByVal y As Zone)
        ZoneField = y
    End Sub

    ' Serialise / deserialise
    Public Overrides Sub Serialise(node As XmlWrapper)

        MyBase.Serialise(node)

        ' Owned components are written inline, while the zone is stored as an index into the
        ' project zone list, so that list must keep its order between write and read.
        node.Serialise("CoolingCoil", CoolingCoilField)
        node.Serialise("HeatingCoil", HeatingCoilField)
        node.Serialise("Fan", FanField)
        node.Serialise("Damper", DamperField)
        node.SerialiseIndex("Zone", TheProject.Zones, ZoneField, AddressOf Me.SetZone)

        ' Only mimic post-creation on read
        If node.Type = XmlWrapper.WRType.Read Then
            ' Invoke the same initialisation code
            InitComponents()
        End If
    End Sub
#End Region

End Class

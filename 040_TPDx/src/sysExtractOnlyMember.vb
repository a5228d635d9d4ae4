' Holds one zone's extract fan and zone heating for a sysExtractOnly system and keeps its
' Components list in step with them. The list is rebuilt by InitComponents, which the constructor,
' Serialise on read and the owning system call after replacing a component.
Imports System.ComponentModel
Imports System.Text

Public Class sysExtractOnlyMember
    Inherits HVACSystemMember

    Dim rm As Resources.ResourceManager = My.Resources.ResourceManager

    Public Sub New()
    End Sub

    ''' <summary>
    ''' ParentField is set before Init because Init reads the parent's zone count. BRUKL defaults
    ''' are applied only under UKBR Studio, and only when that count is exactly 1.
    ''' </summary>
    Public Sub New(ByVal parent As sysExtractOnly)
        MyBase.New()
        Me.ParentField = parent
        Me.Init()

    End Sub

    Private Sub Init()

        Me.FanField = New compFan(Me, True, True, True)
        Me.ZoneHeatingField = New compZoneHeating(Me)

        Me.FanField.Name = rm.GetString("LBL_ExtractFan")
        Me.ZoneHeatingField.Name = rm.GetString("LBL_ZoneHeating")
        Me.FanField.FanType = tpdxEnums.FanType.AirChangesPerHour

        InitComponents()

        If tpdxGlobals.LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio AndAlso Me.Parent.Zones.Count = 1 Then
            InitBRUKL()
        End If

    End Sub

    Public Overrides Sub InitBRUKL()
        HVACType.Type = TPDx.hvacType.Chuwr

        PumpConfigType.Type = enumPumpConfig.VSPMultipleSensorsInSystem

        DemandControlType.Type = TPDx.DemandControlType.None
        CoolingConfigType.Type = hvacTypeCooling.Pacsdt
        DHWConfigType.Type = hvacTypeDHW.DFng
        HeatingConfigType.Type = hvacTypeHeating.BNBNG
        HeatSourceConfigType.Type = hvacHeatSource.LTHWb
        FanType.Type = hvacTypeFan.NBlvousora
    End Sub

    ''' <summary>
    ''' Fan is listed first and zone heating second. The property setters do not call this, so it
    ''' must be rerun after either field is replaced.
    ''' </summary>
    Public Overrides Sub InitComponents()
        Me.Components.Clear()
        Me.Components.Add(Me.FanField)
        Me.Components.Add(Me.ZoneHeatingField)
        MyBase.InitComponents()

    End Sub

    Public Overrides Sub InitSpecial(ByVal type As tpdxEnums.InitType)

    End Sub

    <OurCategory("LBL_Components")> _
    <OurDisplayName("LBL_ZoneHeating")> _
    Public Property ZoneHeating() As compZoneHeating
        Get
            Return ZoneHeatingField
        End Get
        Set(ByVal value As compZoneHeating)
            ZoneHeatingField = value
        End Set
    End Property


    <OurCategory("LBL_Components")> _
    <OurDisplayName("LBL_ExtractFan")> _
    Public Property ExtractFan() As compFan
        Get
            Return FanField
        End Get
        Set(ByVal value As compFan)
            FanField = value
        End Set
    End Property


    <OurCategory("LBL_Components")> _
    <OurDisplayName("LBL_Zone")> _
    Public Overrides Property Zone() As Zone
        Get
            Return ZoneField
        End Get
        Set(ByVal value As Zone)
            ZoneField = value
        End Set
    End Property

    ''' <summary>
    ''' Not stored on the member: it reads and writes the parent's flag, so a change here applies to
    ''' every member. Parent must be a sysExtractOnly or the cast fails.
    ''' </summary>
    <OurCategory("LBL_System")> _
    <DisplayName("Part L: Extract Fan is Remote")>
    Public Property RemoteExtractFan As Boolean
        Get
            Return CType(Parent, sysExtractOnly).RemoteExtractFan
        End Get
        Set(ByVal value As Boolean)
            CType(Parent, sysExtractOnly).RemoteExtractFan = value
        End Set
    End Property

    ''' <summary>
    ''' Setter handed to SerialiseIndex, which serialises the zone against
    ''' tpdxGlobals.TheProject.Zones.
    ''' </summary>
    Public Sub SetZone(ByVal y As Zone)
        Me.ZoneField = y

    End Sub

    Private FanField As compFan = Nothing
    Private ZoneHeatingField As compZoneHeating = Nothing

    Private ZoneField As Zone = Nothing

    Public Overrides Sub Serialise(ByVal node As XmlWrapper)
        MyBase.Serialise(node)

        node.Serialise("Fan", Me.FanField)
        node.Serialise("ZoneHeating", Me.ZoneHeatingField)
        node.SerialiseIndex("Zone", tpdxGlobals.TheProject.Zones, Me.ZoneField, AddressOf SetZone)

        ' Reading replaces both component fields, so InitComponents is rerun to put the loaded fan
        ' and heating into Components.
        If node.Type = XmlWrapper.WRType.Read Then
            Me.InitComponents()
        End If

    End Sub

End Class

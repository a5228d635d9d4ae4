Imports System.ComponentModel

''' <summary>
''' Per-zone member of a natural ventilation system. Its only component is the zone heating.
''' </summary>
Public Class sysNatVentMember
    Inherits HVACSystemMember

    'Constructors
    Public Sub New()
        ' This does not call Init, so the member has no zone heating until Serialise loads one.
        MyBase.New()
    End Sub
    Public Sub New(parent As sysNatVent)
        ' Parent must be set before Init, because Init reads Parent.Zones.
        ParentField = parent
        Call Init()
    End Sub

    'Locals
    Private rm As Resources.ResourceManager = My.Resources.ResourceManager

    ''=======================================================================================================
    ''METHODS
    ''=======================================================================================================

    Private Sub Init()

        ZoneHeatingField = New compZoneHeating(Me)

        ZoneHeating.Name = rm.GetString("LBL_ZoneHeating")

        InitComponents()

        'This System is compatible with BRUKL, so set settings so that they are set if necessary.
        If LaunchClient = LaunchClientType.UKBRStudio Then
            ' AddZone adds the zone before constructing the member. So the system's first zone
            ' gets the BRUKL defaults and later zones do not.
            If Parent.Zones.Count = 1 Then 'BRUKL 1 zone per system
                InitBRUKL()
            End If
        End If

    End Sub

    Public Overrides Sub InitBRUKL()

        '----------------------------------------------------
        'Setting of component and configuration defaults
        'according to the compliance requirements
        '----------------------------------------------------

        HVACType.Type = TPDx.hvacType.Chuwr
        PumpConfigType.Type = enumPumpConfig.VSPMultipleSensorsInSystem
        DemandControlType.Type = TPDx.DemandControlType.None
        CoolingConfigType.Type = hvacTypeCooling.Pacsdt
        DHWConfigType.Type = hvacTypeDHW.DFng
        HeatingConfigType.Type = hvacTypeHeating.BNBNG
        HeatSourceConfigType.Type = hvacHeatSource.LTHWb
        FanType.Type = hvacTypeFan.NBolufcurwa

    End Sub

    ' '=======================================================================================================
    ' 'PROPERTIES
    ' '=======================================================================================================

#Region "Locals"

    Private ZoneHeatingField As compZoneHeating = Nothing

    Private ZoneField As Zone = Nothing

#End Region

    Public Overrides Sub InitComponents()
        Components.Clear()
        ' Components holds whatever object the field has now. Call this again after replacing
        ' ZoneHeating, or the list keeps the old object.
        Components.Add(ZoneHeatingField)
        MyBase.InitComponents()
    End Sub

    ''' <summary>
    ''' Initialise multiple connected components of the same type
    ''' </summary>
    ''' <param name="type"></param>
    Public Overrides Sub InitSpecial(type As InitType)
        ZoneHeating.InitSpecial(type) 'Keep the fuel source in sync
    End Sub

    ''' <summary>
    ''' Reference to the corresponding zone from the parent system's collection of zones.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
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

    ''' <summary>
    ''' Zone Heating
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_ZoneHeating")>
    Public Property ZoneHeating() As compZoneHeating
        Get
            Return ZoneHeatingField
        End Get
        Set(value As compZoneHeating)
            ZoneHeatingField = value
        End Set
    End Property

    Public Sub SetZone(y As Zone)
        ZoneField = y
    End Sub
    Public Overrides Sub Serialise(node As XmlWrapper)

        'Serialize attributes
        MyBase.Serialise(node)

        'Serialize members
        node.Serialise("ZoneHeating", ZoneHeatingField)

        ' The zone is persisted against TheProject.Zones and restored through SetZone on load.
        node.SerialiseIndex("Zone", TheProject.Zones, ZoneField, AddressOf SetZone)

        'Initialise components on deserialisation.
        If node.Type = XmlWrapper.WRType.Read Then
            ' This runs after ZoneHeating is read, so Components lists the loaded object.
            InitComponents()
        End If
    End Sub

End Class

' Models one member of a mechanical ventilation system: a heat exchanger, fresh-air and extract
' fans, zone heating, a pre-heat coil and the zone served. The parameterised constructor creates
' these components with default names and values. It then registers them in the inherited
' Components list through InitComponents, and applies fixed building-regulation types for the UK
' BR Studio client when the parent has one zone. The Part L flags live on the parent sysMechVent
' and are only forwarded from here. Serialise writes or reads each component and the zone index,
' and rebuilds Components after a read so the list holds the loaded objects.
Imports System.ComponentModel

Public Class sysMechVentMember
    Inherits HVACSystemMember
    Private ExchangerField As compExchanger = Nothing
    Private FreshAirFanField As compFan = Nothing
    Private ExtractFanField As compFan = Nothing
    Private ZoneHeatingField As compZoneHeating = Nothing
    Private PreHeatCoilField As compPreHeat = Nothing
    Private ZoneField As Zone = Nothing

    Private rm As System.Resources.ResourceManager = My.Resources.ResourceManager

    ''' <summary>
    ''' Leaves every component field Nothing and sets no parent; only PreHeatCoil fills itself on
    ''' first access.
    ''' </summary>
    Public Sub New()

    End Sub

    Public Sub New(parent As sysMechVent)
        MyBase.New
        ' Parent must be set before Init, because Init reads Parent.Zones.Count.
        Me.ParentField = parent
        Me.Init
    End Sub

    Private Sub Init()
        Me.ExchangerField = New compExchanger
        Me.FreshAirFanField = New compFan(Me, False, True, True)
        Me.ExtractFanField = New compFan(Me, False, True, True)
        Me.ZoneHeatingField = New compZoneHeating(Me)
        Me.ExchangerField.Name = rm.GetString("LBL_Exchanger")
        Me.FreshAirFanField.Name = rm.GetString("LBL_FreshAirFan")
        Me.ExtractFanField.Name = rm.GetString("LBL_ExtractFan")
        Me.ZoneHeatingField.Name = rm.GetString("LBL_ZoneHeating")
        Me.FreshAirFanField.SFP = 1.2
        ' The property getters return the fields just assigned, so this sets the fan type on the
        ' new fan.
        Me.FreshAirFan.FanType = tpdxEnums.FanType.Sized
        Me.ExtractFanField.SFP = 0.9
        Me.ExtractFan.FanType = tpdxEnums.FanType.Sized
        Me.Exchanger.SensibleEfficiency = 0.7

        ' Must run after the fields are created, since InitComponents adds the current field
        ' references; the PreHeatCoil getter creates the coil at this point.
        Me.InitComponents
        If tpdxGlobals.LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio Then
            ' The BRUKL defaults apply only when the parent has exactly one zone.
            If (Me.Parent.Zones.Count = 1) Then
                Me.InitBRUKL
            End If
        End If

    End Sub

    Public Overrides Sub InitBRUKL()
        Me.HVACType.Type = TPDx.hvacType.Chuwr
        Me.PumpConfigType.Type = enumPumpConfig.VSPMultipleSensorsInSystem
        Me.DemandControlType.Type = TPDx.DemandControlType.None
        Me.CoolingConfigType.Type = hvacTypeCooling.VCccac
        Me.DHWConfigType.Type = hvacTypeDHW.DFng
        Me.HeatingConfigType.Type = hvacTypeHeating.BNBNG
        Me.HeatSourceConfigType.Type = hvacHeatSource.LTHWb
        Me.FanType.Type = hvacTypeFan.NBaocs
    End Sub
    Public Overrides Sub InitComponents()
        ' Clearing first lets this run again, for example after a Serialise read, without
        ' duplicating entries.
        Me.Components.Clear
        Me.Components.Add(Me.ExchangerField)
        Me.Components.Add(Me.FreshAirFanField)
        Me.Components.Add(Me.ExtractFanField)
        Me.Components.Add(Me.ZoneHeatingField)
        ' Uses the property rather than the field, so a missing coil is created before it is
        ' added.
        Me.Components.Add(Me.PreHeatCoil)
        MyBase.InitComponents
    End Sub

    Public Overrides Sub InitSpecial(type As tpdxEnums.InitType)
        Exchanger.InitSpecial(type)
        FreshAirFan.InitSpecial(type)
        ExtractFan.InitSpecial(type)
        ZoneHeating.InitSpecial(type)

        ' For Notional, runs after each component's own InitSpecial, so fan SFPs of 1 and 0.8
        ' override whatever the components set; other types keep the component results.
        Select Case type
            Case tpdxEnums.InitType.Notional
                Me.FreshAirFan.SFP = 1
                Me.ExtractFan.SFP = 0.8
        End Select

    End Sub
    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_PreHeatCoil")>
    Property PreHeatCoil As compPreHeat
        Get
            If (Me.PreHeatCoilField Is Nothing) Then
                Me.PreHeatCoilField = New compPreHeat()
            End If
            Return Me.PreHeatCoilField
        End Get
        Set
            Me.PreHeatCoilField = value
        End Set
    End Property

    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_ExtractFan")>
    Property ExtractFan As compFan
        Get
            Return Me.ExtractFanField
        End Get
        Set
            Me.ExtractFanField = value
        End Set
    End Property

    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_FreshAirFan")>
    Property FreshAirFan As compFan
        Get
            Return Me.FreshAirFanField
        End Get
        Set
            Me.FreshAirFanField = value
        End Set
    End Property

    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_Exchanger")>
    Property Exchanger As compExchanger
        Get
            Return Me.ExchangerField
        End Get
        Set
            Me.ExchangerField = value
        End Set
    End Property

    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_Zone")>
    Public Overrides Property Zone As Zone
        Get
            Return Me.ZoneField
        End Get
        Set(value As Zone)
            Me.ZoneField = value
        End Set
    End Property

    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_ZoneHeating")>
    Property ZoneHeating As compZoneHeating
        Get
            Return Me.ZoneHeatingField
        End Get
        Set
            Me.ZoneHeatingField = value
        End Set
    End Property

    <OurCategory("LBL_System")>
    <DisplayName("Part L: Fresh Air is Heated")>
    <Description("If this value is set to true, Extract Fan Type can be disregarded.")>
    Property FreshAirIsHeated As Boolean
        Get
            ' Throws when Parent is Nothing or not a sysMechVent; members sharing a parent all see
            ' one value.
            Return (CType(Me.Parent, sysMechVent)).FreshAirIsHeated
        End Get
        Set
            CType(Me.Parent, sysMechVent).FreshAirIsHeated = value
        End Set
    End Property

    <OurCategory("LBL_System")>
    <DisplayName("Part L: Extract Fan Type")>
    Property ExtractFanType As tpdxEnums.ExtractFanType
        Get
            Return (CType(Me.Parent, sysMechVent)).ExtractFanType
        End Get
        Set
            CType(Me.Parent, sysMechVent).ExtractFanType = value
        End Set
    End Property

    Public Overrides Sub ApplyOccupancySchedule(sched As TPD.PlantSchedule)
        ' The occupancy schedule goes only to the two fans, both getting the same schedule.
        Me.FreshAirFan.TPDObject.SetSchedule(sched)
        Me.ExtractFan.TPDObject.SetSchedule(sched)
    End Sub

    ''' <summary>
    ''' Passed as the callback to SerialiseIndex so the zone found by index can be assigned.
    ''' </summary>
    Public Sub SetZone(y As Zone)
        Me.ZoneField = y
    End Sub

    Public Overrides Sub Serialise(node As XmlWrapper)
        ' A missing coil is created here; when writing, Components is rebuilt now so the coil is
        ' included, while a read relies on the rebuild at the end.
        If Me.PreHeatCoilField Is Nothing Then
            Me.PreHeatCoilField = New compPreHeat
            If node.Type <> XmlWrapper.WRType.Read Then Me.InitComponents()
        End If
        MyBase.Serialise(node)
        node.Serialise(Of compExchanger)("Exchanger", Me.ExchangerField)
        node.Serialise(Of compFan)("FreshAirFan", Me.FreshAirFanField)
        node.Serialise(Of compFan)("ExtractFan", Me.ExtractFanField)
        node.Serialise(Of compZoneHeating)("ZoneHeating", Me.ZoneHeatingField)
        node.Serialise(Of compPreHeat)("PreHeatCoil", Me.PreHeatCoilField)
        ' The zone is stored as its index in the project's zone list and restored through SetZone.
        node.SerialiseIndex(Of Zone)("Zone", tpdxGlobals.TheProject.Zones, Me.ZoneField, AddressOf Me.SetZone)

        ' Reading can replace the component objects, so the list is rebuilt to point at the loaded
        ' ones.
        If node.Type = XmlWrapper.WRType.Read Then
            Me.InitComponents()
        End If
    End Sub


End Class

' Represents one zone's part of a sysVRFGrpMechVent system. It owns its own cooling coil, heating
' coil, damper and terminal fan, while its pre-heat coil, extract fan, fresh-air fan and exchanger
' properties read and write the parent system's single components. Init builds the owned
' components with starting values and registers them through InitComponents. When LCUKBR() holds
' and the parent has exactly one zone, Init also fills the HVAC classification properties in
' InitBRUKL. Serialise writes the owned components in full and the zone as an index into
' Project.Zones, then rebuilds the component list after a read.
Imports System.ComponentModel
Imports Ionic.Zip
Public Class sysVRFGrpMechVentMember
    Inherits HVACSystemMember
    ''' <summary>
    ''' DirectCast throws InvalidCastException if ParentField holds any other type. Every delegated
    ''' property below depends on this cast.
    ''' </summary>
    Private ReadOnly Property MySystem As sysVRFGrpMechVent
        Get
            Return DirectCast(ParentField, sysVRFGrpMechVent)
        End Get
    End Property
    Public Sub New(parent As sysVRFGrpMechVent)
        MyBase.New(parent)
        ' Init reads Parent, so it runs only after MyBase.New has received the parent.
        Init()
    End Sub
    Private Sub Init()
        CoolingCoilField = New compCoolCoil(Me)
        HeatingCoilField = New compHeatCoil(Me)
        DamperField = New compDamper(Me)
        FanField = New compFan(Me, True, True, False)
        ' Both coils get the same display name from the resource LBL_DXCoil.
        CoolingCoilField.Name = RM.GetString("LBL_DXCoil")
        HeatingCoilField.Name = RM.GetString("LBL_DXCoil")
        FanField.SFP = 0.6
        FanField.FanType = tpdxEnums.FanType.Sized
        ' Must follow the four assignments above, because InitComponents adds the current field
        ' values to Components.
        InitComponents()
        If LCUKBR() Then
            ' Tested once, when the member is built. If the parent does not serve exactly one zone
            ' at that moment, the classification properties are left untouched.
            If Parent.Zones.Count = 1 Then
                Me.InitBRUKL()
            End If
        End If
    End Sub
    Public Overrides Sub InitBRUKL()
        ' Overwrites each classification property with a fixed value, regardless of what it held.
        Me.HVACType.Type = TPDx2021.HvacType.CentralHeatingUsingAirDistribution
        Me.PumpConfigType.Type = EnumPumpConfig.VSPMultipleSensorsInSystem
        Me.DemandControlType.Type = TPDx2021.DemandControlType.None
        Me.CoolingConfigType.Type = hvacTypeCooling.VCCCACLessEqual750
        Me.DHWConfigType.Type = hvacTypeDHW.DFng
        Me.HeatingConfigType.Type = hvacTypeHeating.BNBNG
        Me.HeatSourceConfigType.Type = hvacHeatSource.LTHWb
        Me.FanType.Type = hvacTypeFan.NBaocs
        Me.ZoneFanTypeSupplyExtract.Type = hvacTypeZoneFan.NoZonalAirDistributionNoEquivalentSystem
        Me.ZoneFanTypeTerminal.Type = hvacTypeZoneFan.NoZonalAirDistributionNoEquivalentSystem
        Me.HeatRecType.Type = hvacTypeHeatRec.PHE
    End Sub
    Public Overrides Sub InitComponents()
        ' Clearing first keeps Components free of duplicates when this runs again, as it does
        ' after every Serialise read. Only the four owned components are added; the parent's
        ' shared components are not.
        Components.Clear()
        Components.Add(CoolingCoilField)
        Components.Add(HeatingCoilField)
        Components.Add(DamperField)
        Components.Add(FanField)

        MyBase.InitComponents()
    End Sub
    ''' <summary>
    ''' Ignores every init type; the member does no special initialisation.
    ''' </summary>
    Public Overrides Sub InitSpecial(type As tpdxEnums.InitType)
    End Sub
    ''' <summary>
    ''' Set through the Zone property or, during a read, through SetZone.
    ''' </summary>
    Dim ZoneField As Zone = Nothing
    ''' <summary>
    ''' The zone served by this member
    ''' </summary>
    <OurCategory("LBL_Components"),
    OurDisplayName("LBL_Zone")> _
    Public Overrides Property Zone As Zone
        Get
            Return ZoneField
        End Get
        Set(value As Zone)
            ZoneField = value
        End Set
    End Property
    Dim FanField As compFan = Nothing
    ''' <summary>
    ''' The component of this system
    ''' </summary>
    <OurCategory("LBL_Components"),
    OurDisplayName("LBL_DXTerminalFan")> _
    Public Property Fan As compFan
        Get
            Return FanField
        End Get
        Set(value As compFan)
            FanField = value
        End Set
    End Property
    Dim HeatingCoilField As compHeatCoil = Nothing
    ''' <summary>
    ''' The component of this system
    ''' </summary>
    <OurCategory("LBL_Components"),
    OurDisplayName("LBL_DXHeating")> _
    Public Property HeatingCoil As compHeatCoil
        Get
            Return HeatingCoilField
        End Get
        Set(value As compHeatCoil)
            HeatingCoilField = value
        End Set
    End Property
    Dim CoolingCoilField As compCoolCoil = Nothing
    ''' <summary>
    ''' The component of this system
    ''' </summary>
    <OurCategory("LBL_Components"),
    OurDisplayName("LBL_DXCooling")> _
    Public Property CoolingCoil As compCoolCoil
        Get
            Return CoolingCoilField
        End Get
        Set(value As compCoolCoil)
            CoolingCoilField = value
        End Set
    End Property

    <OurCategory("LBL_Components"),
    OurDisplayName("LBL_PreHeatCoil")> _
    Public Property PreHeatCoil As compPreHeat
        Get
            ' Delegates to the parent, so every member of the same system sees one pre-heat coil,
            ' and setting it through any member replaces it for all of them.
            Return MySystem.PreHeatCoil
        End Get
        Set(value As compPreHeat)
            MySystem.PreHeatCoil = value
        End Set
    End Property
    Dim DamperField As compDamper = Nothing
    ''' <summary>
    ''' The component of this system
    ''' </summary>
    <OurCategory("LBL_Components"),
    OurDisplayName("LBL_Damper")> _
    Public Property Damper As compDamper
        Get
            Return DamperField
        End Get
        Set(value As compDamper)
            DamperField = value
        End Set
    End Property

    <OurCategory("LBL_Components"),
    OurDisplayName("LBL_ExtractFan")> _
    Public Property ExtractFan As compFan
        Get
            ' Shared with the parent in the same way as PreHeatCoil, as are FreshAirFan and
            ' Exchanger below.
            Return MySystem.ExtractFan
        End Get
        Set(value As compFan)
            MySystem.ExtractFan = value
        End Set
    End Property

    <OurCategory("LBL_Components"),
    OurDisplayName("LBL_SupplyFan")> _
    Public Property FreshAirFan As compFan
        Get
            Return MySystem.FreshAirFan
        End Get
        Set(value As compFan)
            MySystem.FreshAirFan = value
        End Set
    End Property
    <OurCategory("LBL_Components"),
    OurDisplayName("LBL_Exchanger")> _
    Public Property Exchanger As compExchanger
        Get
            Return MySystem.Exchanger
        End Get
        Set(value As compExchanger)
            MySystem.Exchanger = value
        End Set
    End Property
    Public Overrides Sub ApplyOccupancySchedule(sched As TPD.PlantSchedule)
        ' Only the member's own terminal fan receives the occupancy schedule. Requires Fan and its
        ' TPDObject to exist.
        Fan.TPDObject.SetSchedule(sched)
    End Sub
    ''' <summary>
    ''' Passed to SerialiseIndex as the callback that stores the zone resolved from its saved index.
    ''' </summary>
    Public Sub SetZone(y As Zone)
        ZoneField = y
    End Sub
    Public Overrides Sub Serialise(node As XmlWrapper)
        MyBase.Serialise(node)
        ' Owned components are serialised in full with this member as owner, while the zone is
        ' only referenced by its index in Project.Zones, which is resolved against that list as it
        ' stands during the read.
        node.Serialise("CoolingCoil", CoolingCoilField, Me)
        node.Serialise("HeatingCoil", HeatingCoilField, Me)
        node.Serialise("Fan", FanField, Me)
        node.Serialise("Damper", DamperField, Me)
        node.SerialiseIndex("Zone", Project.Zones, ZoneField, AddressOf SetZone)
        If node.Type = XmlWrapper.WRType.Read Then
            ' After a read the component fields hold newly read objects, so the Components list is
            ' rebuilt to reference them.
            InitComponents()
        End If
    End Sub

End Class

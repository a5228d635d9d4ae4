' Builds and holds the parts of one system member: an exchanger, a fresh air fan, an extract fan,
' a cooling coil, a heating coil, a pre-heat coil created on first use, an optimiser, and the zone
' it serves. Init creates and labels the components, then calls InitComponents. InitComponents
' rebuilds the shared Components list that the base class works from. Serialise reads or writes
' each component under a fixed element name, then rebuilds that list after a read so it refers to
' whatever objects the fields now hold.
Imports EDSL.Controls
Imports TPD
Imports TPDx.TPD_Extensions
Imports Karvonite40.TPDFanSizer

Public Class npoPSZHPMember
    Inherits HVACSystemMember
#Region "Class specific declarations"

    ''' <summary>
    ''' This constructor skips Init, so every component field stays Nothing until Serialise or the
    ''' property setters assign it.
    ''' </summary>
    Sub New()
        MyBase.New()
    End Sub

    Sub New(bNotional As Boolean)
        MyBase.New()

        Init(bNotional)
    End Sub

    Sub New(parent As npoPSZHP, Optional bNotional As Boolean = False)
        MyBase.New()
        ' The parent is assigned before Init, so it is already in place while the components are
        ' constructed.
        ParentField = parent
        Init(bNotional)
    End Sub

#End Region

#Region "Implementation"

    '   local reference
    Private ReadOnly Property MyParent As npoPSZHP
        Get
            Return Me.Parent
        End Get
    End Property
    Private Overloads Sub Init(bNotional As Boolean)

        ExchangerField = New compExchanger
        FreshAirFanField = New compFan(Me, False, True, True)
        ExtractFanField = New compFan(Me, False, True, True)
        CoolingCoilField = New compCoolCoil(Me)
        HeatingCoilField = New compHeatCoil(Me)
        OptimiserField = New compOptimiser

        ' rm is set by its field initialiser, which runs before this constructor body, so the
        ' labels can be looked up here.
        Exchanger.Name = rm.GetString("LBL_Exchanger")
        FreshAirFan.Name = rm.GetString("LBL_FreshAirFan")
        ExtractFan.Name = rm.GetString("LBL_ExtractFan")
        CoolingCoil.Name = rm.GetString("LBL_DXCoolingCoil")
        HeatingCoil.Name = rm.GetString("LBL_DXHeatingCoil")
        Optimiser.Name = rm.GetString("LBL_MixingBox")

        FreshAirFan.FanType = tpdxEnums.FanType.Sized
        ExtractFan.FanType = tpdxEnums.FanType.Sized

        '   Needed to initialise the two controllers
        InitComponents()

    End Sub

    ''' <summary>
    ''' Forwards the init type to six components; the pre-heat coil is not given it.
    ''' </summary>
    Public Overrides Sub InitSpecial(type As tpdxEnums.InitType)

        Exchanger.InitSpecial(type)
        FreshAirFan.InitSpecial(type)
        ExtractFan.InitSpecial(type)
        CoolingCoil.InitSpecial(type)
        HeatingCoil.InitSpecial(type)
        Optimiser.InitSpecial(type)

    End Sub

    Public Overrides Sub InitComponents()

        ' Clearing first means repeated calls, from Init and again after every read, never list a
        ' component twice; the adds fix the list's order.
        Components.Clear()

        Components.Add(ExchangerField)
        Components.Add(FreshAirFanField)
        Components.Add(ExtractFanField)
        Components.Add(CoolingCoilField)
        Components.Add(HeatingCoilField)
        ' Going through the property rather than the field creates the pre-heat coil if it is
        ' missing, so the list never holds Nothing for it.
        Components.Add(PreHeatCoil)
        Components.Add(Optimiser)

        CoolingCoilField.HasSetpoint = True
        HeatingCoilField.HasSetpoint = True

        ' The base class runs only after the list is complete and both coils are flagged as having
        ' setpoints.
        MyBase.InitComponents()

    End Sub

#End Region

#Region "Display"

    <OurCategory("LBL_Components"), OurDisplayName("LBL_ExtractFan")>
    Property ExtractFan As compFan
        Get
            Return ExtractFanField
        End Get
        Set(value As compFan)
            ExtractFanField = value
        End Set
    End Property

    <OurCategory("LBL_Components"), OurDisplayName("LBL_FreshAirFan")>
    Property FreshAirFan As compFan
        Get
            Return FreshAirFanField
        End Get
        Set(value As compFan)
            FreshAirFanField = value
        End Set
    End Property

    <OurCategory("LBL_Components"), OurDisplayName("LBL_PreHeatCoil")>
    Property PreHeatCoil As compPreHeat
        Get
            If PreHeatCoilField Is Nothing Then PreHeatCoilField = New compPreHeat
            Return PreHeatCoilField
        End Get
        Set(value As compPreHeat)
            PreHeatCoilField = value
        End Set
    End Property

    <OurCategory("LBL_Components"), OurDisplayName("LBL_Exchanger")>
    Property Exchanger As compExchanger
        Get
            Return ExchangerField
        End Get
        Set(value As compExchanger)
            ExchangerField = value
        End Set
    End Property

    <OurCategory("LBL_Components"), OurDisplayName("LBL_DXHeatingCoil")>
    Public Property HeatingCoil As compHeatCoil
        Get
            Return HeatingCoilField
        End Get
        Set(value As compHeatCoil)
            HeatingCoilField = value
        End Set
    End Property

    <OurCategory("LBL_Components"), OurDisplayName("LBL_DXCoolingCoil")>
    Public Property CoolingCoil As compCoolCoil
        Get
            Return CoolingCoilField
        End Get
        Set(value As compCoolCoil)
            CoolingCoilField = value
        End Set
    End Property

    <OurCategory("LBL_Components"), OurDisplayName("LBL_MixingBox")>
    Public Property Optimiser As compOptimiser
        Get
            Return OptimiserField
        End Get
        Set(value As compOptimiser)
            OptimiserField = value
        End Set
    End Property

    <OurCategory("LBL_Components"), OurDisplayName("LBL_Zone")>
    Overrides Property Zone As Zone
        Get
            Return ZoneField
        End Get
        Set(value As Zone)
            ZoneField = value
        End Set
    End Property

    Public Overrides Sub ApplyOccupancySchedule(sched As TPD.PlantSchedule)

        '   COMMENCE SCHEDULE MODIFICATION CODE

        If Optimiser.Behaviour = tpdxEnums.MixingBoxType.Optimiser Then
            Optimiser.TPDObject.SetSchedule(sched)

        Else
            Optimiser.TPDObject.RemoveSchedule()

        End If

        ' Both branches end with the schedule mode set to free.
        Optimiser.TPDObject.ScheduleMode = TPD.tpdOptimiserScheduleMode.osmFree
        '   END SCHEDULE MODIFICATION CODE
    End Sub

    ''' <summary>
    ''' Used as the callback for SerialiseIndex, so the zone resolved from the project's Zones list
    ''' is stored straight into the field.
    ''' </summary>
    Sub SetZone(y As Zone)
        ZoneField = y
    End Sub

#End Region

#Region "Serialise"

    Public Overrides Sub Serialise(node As XmlWrapper)

        ' When writing, a missing pre-heat coil is created and the list is rebuilt so the coil is
        ' both listed and written. When reading, creating it is enough, because the list is
        ' rebuilt at the end.
        If PreHeatCoilField Is Nothing Then
            PreHeatCoilField = New compPreHeat
            If node.Type <> XmlWrapper.WRType.Read Then Call InitComponents()
        End If

        MyBase.Serialise(node)

        ' The same calls both read and write, so element names and their order must stay matched
        ' for older files to load.
        node.Serialise(Of compExchanger)("Exchanger", ExchangerField)

        node.Serialise(Of compFan)("FreshAirFan", FreshAirFanField)

        node.Serialise(Of compFan)("ExtractFan", ExtractFanField)

        node.Serialise(Of compCoolCoil)("CoolingCoil", CoolingCoilField)

        node.Serialise(Of compHeatCoil)("HeatingCoil", HeatingCoilField)

        node.Serialise(Of compPreHeat)("PreHeatCoil", PreHeatCoilField)

        node.Serialise(Of compOptimiser)("Optimiser", OptimiserField)

        node.SerialiseIndex(Of Zone)("Zone", tpdxGlobals.TheProject.Zones, ZoneField, AddressOf SetZone)

        ' Rebuilt after reading, so Components points at the objects now held in the fields rather
        ' than earlier ones.
        If node.Type = XmlWrapper.WRType.Read Then
            Call InitComponents()
        End If
    End Sub

#End Region

    Dim ExchangerField As compExchanger = Nothing
    Dim FreshAirFanField As compFan = Nothing
    Dim ExtractFanField As compFan = Nothing
    Dim CoolingCoilField As compCoolCoil = Nothing
    Dim HeatingCoilField As compHeatCoil = Nothing
    Dim PreHeatCoilField As compPreHeat = Nothing
    Dim OptimiserField As compOptimiser = Nothing
    Dim ZoneField As Zone = Nothing
    Private rm As Resources.ResourceManager = My.Resources.ResourceManager

End Class

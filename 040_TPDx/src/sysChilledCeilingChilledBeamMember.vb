' Represents one member of a chilled ceiling or chilled beam system, made up of a heat exchanger,
' a fresh-air fan, an extract fan, terminal cooling and heating coils, a preheat coil, a zone and
' a terminal flow rate. Init creates the components with labels and default fan SFPs, then
' InitComponents registers them in the Components list. InitSpecial passes an init type down to
' each component. Serialise reads or writes every part and stores the zone as an index into the
' project's zones. Components holds the objects present when InitComponents last ran, and the
' property setters do not refresh it.
Partial Public Class sysChilledCeilingChilledBeamMember
    Inherits HVACSystemMember

    Private ExchangerField As compExchanger = Nothing
    Private FreshAirFanField As compFan = Nothing
    Private ExtractFanField As compFan = Nothing
    Private CoolingCoilField As compCoolCoil = Nothing
    Private HeatingCoilField As compHeatCoil = Nothing
    Private TerminalFlowRateField As Double = 0
    ''' <summary>
    ''' Stays Nothing until first read through PreHeatCoil or until Serialise runs, which both
    ''' create a default coil on demand.
    ''' </summary>
    Dim PreHeatCoilField As compPreHeat = Nothing
    Dim ZoneField As Zone = Nothing
    Private rm As Resources.ResourceManager = My.Resources.Resources.ResourceManager

    ''' <summary>
    ''' Leaves every component field Nothing, so members built this way have no exchanger, fans or
    ''' terminal coils until they are assigned or read in.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    Sub New(bNotional As Boolean)
        MyBase.New()
        Init(bNotional)
    End Sub
    Sub New(parent As sysChilledCeilingChilledBeam, Optional bNotional As Boolean = False)
        MyBase.New()
        ' ParentField is assigned before Init so that the Parent zone-count check inside Init can
        ' see it.
        ParentField = parent
        Init(bNotional)
    End Sub

    ''' <summary>
    ''' Each call makes fresh component objects, so calling it again discards any earlier settings
    ''' on the old components.
    ''' </summary>
    Private Overloads Sub Init(bNotional As Boolean)

        ExchangerField = New compExchanger
        FreshAirFanField = New compFan(Me, False, True, True)
        ExtractFanField = New compFan(Me, False, True, True)
        CoolingCoilField = New compCoolCoil(Me)
        HeatingCoilField = New compHeatCoil(Me)

        ExchangerField.Name = rm.GetString("LBL_Exchanger")
        FreshAirFanField.Name = rm.GetString("LBL_FreshAirFan")
        ExtractFanField.Name = rm.GetString("LBL_ExtractFan")
        CoolingCoilField.Name = rm.GetString("LBL_TerminalCoolingCoil")
        HeatingCoilField.Name = rm.GetString("LBL_TerminalHeatingCoil")
        ' Default SFPs are 1.2 for the fresh-air fan and 0.9 for the extract fan, and both fans
        ' are sized; InitSpecial overrides the SFPs for the notional case.
        FreshAirFanField.SFP = 1.2
        FreshAirFanField.FanType = tpdxEnums.FanType.Sized
        ExtractFanField.SFP = 0.9
        ExtractFanField.FanType = tpdxEnums.FanType.Sized

        ' Runs after the five components exist, so Components holds these new instances and not
        ' Nothing.
        InitComponents()

        ' The BRUKL preset is applied only under the UK BR Studio client, and only when the parent
        ' system serves exactly one zone; a parent with two zones keeps the plain defaults.
        If tpdxGlobals.LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio AndAlso Parent IsNot Nothing AndAlso Parent.Zones.Count = 1 Then
            InitBRUKL()
        End If

    End Sub

    Public Overrides Sub InitBRUKL()
        HVACType.Type = TPDx.hvacType.Acb
        PumpConfigType.Type = enumPumpConfig.VSPMultipleSensorsInSystem
        Me.DemandControlType.Type = Global.TPDx.DemandControlType.None
        CoolingConfigType.Type = hvacTypeCooling.VCccac
        DHWConfigType.Type = hvacTypeDHW.DFng
        HeatingConfigType.Type = hvacTypeHeating.BNBNG
        HeatSourceConfigType.Type = hvacHeatSource.LTHWb
        FanType.Type = hvacTypeFan.NBaocs
    End Sub

    ''' <summary>
    ''' Component fields must be non-Nothing here, which rules out members made with the
    ''' parameterless constructor and never filled.
    ''' </summary>
    Public Overrides Sub InitSpecial(type As tpdxEnums.InitType)
        Exchanger.InitSpecial(type)
        FreshAirFan.InitSpecial(type)
        ExtractFan.InitSpecial(type)
        CoolingCoil.InitSpecial(type)
        HeatingCoil.InitSpecial(type)

        ' The notional SFPs, 1 for fresh air and 0.8 for extract, are written after the
        ' components' own InitSpecial calls, so they are the last values set.
        Select Case type
            Case tpdxEnums.InitType.Notional
                FreshAirFan.SFP = 1
                ExtractFan.SFP = 0.8
        End Select
    End Sub

    ''' <summary>
    ''' The list is cleared first so that repeated calls never add a component twice. The fixed
    ''' order of the list is exchanger, fresh-air fan, extract fan, cooling coil, heating coil,
    ''' preheat coil.
    ''' </summary>
    Public Overrides Sub InitComponents()
        Components.Clear()
        Components.Add(ExchangerField)
        Components.Add(FreshAirFanField)
        Components.Add(ExtractFanField)
        Components.Add(CoolingCoilField)
        Components.Add(HeatingCoilField)
        ' Goes through the property getter, so a missing preheat coil is created here and the list
        ' never holds Nothing for it.
        Components.Add(PreHeatCoil)
        MyBase.InitComponents()
    End Sub

    <OurCategory(NameOf(My.Resources.Resources.LBL_Components))>
    <OurDisplayName(NameOf(My.Resources.Resources.LBL_Extract))>
    Public Property ExtractFan As compFan
        Get
            Return ExtractFanField
        End Get
        Set(value As compFan)
            ExtractFanField = value
        End Set
    End Property
    <OurCategory(NameOf(My.Resources.Resources.LBL_Components))>
    <OurDisplayName(NameOf(My.Resources.Resources.LBL_FreshAir))>
    Public Property FreshAirFan As compFan
        Get
            Return FreshAirFanField
        End Get
        Set(value As compFan)
            FreshAirFanField = value
        End Set
    End Property
    <OurCategory(NameOf(My.Resources.Resources.LBL_Components))>
    <OurDisplayName(NameOf(My.Resources.Resources.LBL_PreHeatCoil))>
    Public Property PreHeatCoil As compPreHeat
        Get
            If PreHeatCoilField Is Nothing Then PreHeatCoilField = New compPreHeat
            Return PreHeatCoilField
        End Get
        Set(value As compPreHeat)
            PreHeatCoilField = value
        End Set
    End Property
    <OurCategory(NameOf(My.Resources.Resources.LBL_Components))>
    <OurDisplayName(NameOf(My.Resources.Resources.LBL_HeatRecovery))>
    Public Property Exchanger As compExchanger
        Get
            Return ExchangerField
        End Get
        Set(value As compExchanger)
            ExchangerField = value
        End Set
    End Property
    <OurCategory(NameOf(My.Resources.Resources.LBL_Components))>
    <OurDisplayName(NameOf(My.Resources.Resources.LBL_Heating))>
    Public Property HeatingCoil As compHeatCoil
        Get
            Return HeatingCoilField
        End Get
        Set(value As compHeatCoil)
            HeatingCoilField = value
        End Set
    End Property
    <OurCategory(NameOf(My.Resources.Resources.LBL_Components))>
    <OurDisplayName(NameOf(My.Resources.Resources.LBL_Cooling))>
    Public Property CoolingCoil As compCoolCoil
        Get
            Return CoolingCoilField
        End Get
        Set(value As compCoolCoil)
            CoolingCoilField = value
        End Set
    End Property
    <OurCategory(NameOf(My.Resources.Resources.LBL_Components))>
    <OurDisplayName(NameOf(My.Resources.Resources.LBL_Zone))>
    Public Overrides Property Zone As Zone
        Get
            Return ZoneField
        End Get
        Set(value As Zone)
            ZoneField = value
        End Set
    End Property

    <System.ComponentModel.Browsable(True)>
    <OurCategory(NameOf(My.Resources.Resources.LBL_Components))>
    <OurDisplayName(NameOf(My.Resources.Resources.LBL_TerminalFlowRate))>
    Public Property TerminalFlowRate As Double
        Get
            Return TerminalFlowRateField
        End Get
        Set(value As Double)
            TerminalFlowRateField = value
        End Set
    End Property

    ''' <summary>
    ''' Only the two fans take the occupancy schedule, and neither the coils nor the exchanger are
    ''' scheduled here. Each fan must already have its TPDObject.
    ''' </summary>
    Public Overrides Sub ApplyOccupancySchedule(sched As TPD.PlantSchedule)
        FreshAirFan.TPDObject.SetSchedule(sched)
        ExtractFan.TPDObject.SetSchedule(sched)
    End Sub

    ''' <summary>
    ''' Passed to SerialiseIndex as the setter that assigns the zone found from the saved index.
    ''' </summary>
    Public Sub SetZone(y As Zone)
        ZoneField = y
    End Sub

    Public Overrides Sub Serialise(node As XmlWrapper)
        ' A file saved without a preheat coil still gets a default one here, before anything is
        ' written. On write InitComponents then rebuilds the component list so it includes the new coil.
        If PreHeatCoilField Is Nothing Then
            PreHeatCoilField = New compPreHeat
            If node.Type <> XmlWrapper.WRType.Read Then
                InitComponents()
            End If
        End If

        MyBase.Serialise(node)
        node.Serialise(Of compExchanger)(NameOf(Exchanger), ExchangerField)
        node.Serialise(Of compFan)(NameOf(FreshAirFan), FreshAirFanField)
        node.Serialise(Of compFan)(NameOf(ExtractFan), ExtractFanField)
        node.Serialise(Of compCoolCoil)(NameOf(CoolingCoil), CoolingCoilField)
        node.Serialise(Of compHeatCoil)(NameOf(HeatingCoil), HeatingCoilField)
        node.Serialise(NameOf(TerminalFlowRate), TerminalFlowRateField)
        node.Serialise(Of compPreHeat)(NameOf(PreHeatCoil), PreHeatCoilField)

        ' The zone is stored as its position in the project's zone list, so that list must already
        ' be loaded, and in the same order, when a file is read.
        node.SerialiseIndex(Of Zone)(NameOf(Zone), tpdxGlobals.TheProject.Zones, ZoneField, AddressOf SetZone)

        ' After a read the fields may point to newly read objects, so the Components list is
        ' rebuilt to match them.
        If node.Type = XmlWrapper.WRType.Read Then
            InitComponents()
        End If

    End Sub

End Class

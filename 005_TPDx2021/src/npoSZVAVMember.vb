' Holds the air-handling components of one member of an npoSZVAV parent: a pre-heat coil,
' exchanger, supply and extract fans, mixing box, heating coil and cooling coil, plus the zone it
' serves. Construction builds and names the components, then registers them in the inherited
' Components list. InitComponents must run again whenever the component fields are replaced, as
' Serialise does after a read. ApplyOccupancySchedule sets or removes schedules on the underlying
' TPD objects, and Serialise handles each component and stores the zone as an index into
' Project.Zones.
Imports CYDAFEN
Public Class npoSZVAVMember
    Inherits HVACSystemMember

    Public Sub New(parent As npoSZVAV)
        MyBase.New(parent)
        ' Init must run first, because CoolingCoil is Nothing until Init creates it.
        Init()
        ' Supply temperature reset is switched on here, and the next line hides that option.
        CoolingCoil.SetExtraOption(tpdxEnums.ExtraCoolCoilOption.SupplyTempReset, True)
        CoolingCoil.SetExtraOption(tpdxEnums.ExtraCoolCoilOption.SupplyTempReset_Visible, False)
        CoolingCoil.DehumDewpoint = tpdxMisc.DeltaT_CfromF(5)
    End Sub

    ''' <summary>
    ''' Init does not create the zone, so it stays Nothing until the Zone setter, SetZone or a
    ''' serialisation read assigns it.
    ''' </summary>
    Dim ZoneField As Zone = Nothing
    Dim ExchangerField As compExchanger = Nothing
    Dim FreshAirFanField As compFan = Nothing
    Dim ExtractFanField As compFan = Nothing
    Dim OptimiserField As compOptimiser = Nothing
    Dim HeatingCoilField As compHeatCoil = Nothing
    Dim CoolingCoilField As compCoolCoil = Nothing
    Dim PreHeatCoilField As compPreHeat = Nothing


    ''' <summary>
    ''' Each component receives Me as its owner. The supply fan gets an SFP of 1.0 and the extract
    ''' fan 0.6, and both are set to the Sized fan type.
    ''' </summary>
    Private Sub Init()
        ExchangerField = New compExchanger(Me, False)
        FreshAirFanField = New compFan(Me, False, True, False)
        ExtractFanField = New compFan(Me, False, True, False)
        OptimiserField = New compOptimiser(Me)
        HeatingCoilField = New compHeatCoil(Me)
        CoolingCoilField = New compCoolCoil(Me)
        PreHeatCoilField = New compPreHeat(Me)

        ExchangerField.Name = tpdxGlobals.RM.GetString("LBL_Exchanger")
        FreshAirFanField.SFP = 1.0
        FreshAirFanField.Name = tpdxGlobals.RM.GetString("LBL_SupplyFan")
        ExtractFanField.SFP = 0.6
        ExtractFanField.Name = tpdxGlobals.RM.GetString("LBL_ExtractFan")
        OptimiserField.Name = tpdxGlobals.RM.GetString("LBL_MixingBox")
        HeatingCoilField.Name = tpdxGlobals.RM.GetString("LBL_HeatingCoil")
        CoolingCoilField.Name = tpdxGlobals.RM.GetString("LBL_CoolingCoil")
        PreHeatCoilField.Name = tpdxGlobals.RM.GetString("LBL_PreHeatCoil")
        FreshAirFanField.FanType = tpdxEnums.FanType.Sized
        ExtractFanField.FanType = tpdxEnums.FanType.Sized
        ' Called last, so that Components holds the objects just created and named.
        InitComponents()
    End Sub
    Public Overrides Sub InitComponents()
        ' Clearing first lets this method run repeatedly, for example after each read in
        ' Serialise, without leaving duplicate or stale entries.
        Components.Clear()
        Components.Add(PreHeatCoilField)
        Components.Add(ExchangerField)
        Components.Add(FreshAirFanField)
        Components.Add(ExtractFanField)
        Components.Add(OptimiserField)
        Components.Add(HeatingCoilField)
        Components.Add(CoolingCoilField)
        ' HasSetpoint is set on every call, because after a read the coils may be new objects.
        HeatingCoilField.HasSetpoint = True
        CoolingCoilField.HasSetpoint = True
        ' The base call comes after the list is filled, so the base implementation sees all seven
        ' components.
        MyBase.InitComponents()
    End Sub

    ''' <summary>
    ''' Passes the same init type to each of the seven components; the zone is left untouched.
    ''' </summary>
    Public Overrides Sub InitSpecial(type As tpdxEnums.InitType)
        Exchanger.InitSpecial(type)
        FreshAirFan.InitSpecial(type)
        ExtractFan.InitSpecial(type)
        Optimiser.InitSpecial(type)
        HeatingCoil.InitSpecial(type)
        CoolingCoil.InitSpecial(type)
        PreHeatCoil.InitSpecial(type)
    End Sub

    ''' <summary>
    ''' Replacing a component through these setters does not refresh Components; call InitComponents
    ''' afterwards.
    ''' </summary>
    <OurCategory("LBL_Components"), OurDisplayName("LBL_ExtractFan")>
    Public Property ExtractFan() As compFan
        Get
            Return ExtractFanField
        End Get
        Set
            ExtractFanField = Value
        End Set
    End Property

    <OurCategory("LBL_Components"), OurDisplayName("LBL_SupplyFan")>
    Public Property FreshAirFan() As compFan
        Get
            Return FreshAirFanField
        End Get
        Set
            FreshAirFanField = Value
        End Set
    End Property
    <OurCategory("LBL_Components"), OurDisplayName("LBL_PreHeatCoil")>
    Public Property PreHeatCoil() As compPreHeat
        Get
            Return PreHeatCoilField
        End Get
        Set
            PreHeatCoilField = Value
        End Set
    End Property
    <OurCategory("LBL_Components"), OurDisplayName("LBL_Exchanger")>
    Public Property Exchanger() As compExchanger
        Get
            Return ExchangerField
        End Get
        Set
            ExchangerField = Value
        End Set
    End Property
    <OurCategory("LBL_Components"), OurDisplayName("LBL_MixingBox")>
    Public Property Optimiser() As compOptimiser
        Get
            Return OptimiserField
        End Get
        Set
            OptimiserField = Value
        End Set
    End Property
    <OurCategory("LBL_Components"), OurDisplayName("LBL_HeatingCoil")>
    Public Property HeatingCoil() As compHeatCoil
        Get
            Return HeatingCoilField
        End Get
        Set
            HeatingCoilField = Value
        End Set
    End Property
    <OurCategory("LBL_Components"), OurDisplayName("LBL_CoolingCoil")>
    Public Property CoolingCoil() As compCoolCoil
        Get
            Return CoolingCoilField
        End Get
        Set
            CoolingCoilField = Value
        End Set
    End Property

    <OurCategory("LBL_Components"), OurDisplayName("LBL_Zone")>
    Public Overrides Property Zone() As Zone
        Get
            Return ZoneField
        End Get
        Set
            ZoneField = Value
        End Set
    End Property

    Public Overrides Sub ApplyOccupancySchedule(sched As TPD.PlantSchedule)
        ' The occupancy schedule reaches the mixing box only when its behaviour is Optimiser; in
        ' any other mode, an existing schedule is removed.
        If (Optimiser.Behaviour = tpdxEnums.MixingBoxType.Optimiser) Then
            Optimiser.TPDObject.SetSchedule(sched)
        Else
            Optimiser.TPDObject.RemoveSchedule()
        End If

        Optimiser.TPDObject.ScheduleMode = CType(2, TPD.tpdOptimiserScheduleMode)

        ' Both fans lose any schedule, whatever the mixing box mode.
        FreshAirFan.TPDObject.RemoveSchedule()
        ExtractFan.TPDObject.RemoveSchedule()
    End Sub

    ''' <summary>
    ''' Passed to SerialiseIndex as the callback that assigns the zone once its index has been
    ''' resolved.
    ''' </summary>
    Public Sub SetZone(y As Zone)
        ZoneField = y
    End Sub

    Public Overrides Sub Serialise(node As XmlWrapper)
        ' Base data is handled first, then the components, each with this member passed as a
        ' construction argument.
        MyBase.Serialise(node)
        node.Serialise("Exchanger", ExchangerField, New Object() {Me})
        node.Serialise("FreshAirFan", FreshAirFanField, New Object() {Me})
        node.Serialise("ExtractFan", ExtractFanField, New Object() {Me})
        node.Serialise("Optimiser", OptimiserField, New Object() {Me})
        node.Serialise("HeatingCoil", HeatingCoilField, New Object() {Me})
        node.Serialise("CoolingCoil", CoolingCoilField, New Object() {Me})
        node.Serialise("PreHeatCoil", PreHeatCoilField, New Object() {Me})
        ' Only the zone's position in Project.Zones is stored, so the zone must already exist in
        ' that list when a read runs.
        node.SerialiseIndex("Zone", Project.Zones, ZoneField, AddressOf SetZone)
        If (node.Type = XmlWrapper.WRType.Read) Then
            ' On a read, the component fields may now hold new objects, so the Components list is
            ' rebuilt from them.
            InitComponents()
        End If
    End Sub
End Class

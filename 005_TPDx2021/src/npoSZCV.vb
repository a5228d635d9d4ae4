' Models a constant-volume air system with one unit per zone, in which each zone gets a member
' holding its own exchanger, supply and extract fans, cooling, heating and preheat coils, and
' mixing box. Assigning or adding zones creates and removes members so that there is one per zone.
' SetupMember then links every member's coils to shared chilled-water plant and to either
' hot-water or electric heating, and applies fixed sizing and control values. Type selects the
' heating branch: baseline 12 uses the water circuit and baseline 13 the electric group. Serialise
' writes components and index references, and on read it rebuilds the component lists.
Option Strict Off
Option Explicit On
Option Infer On

Imports System.ComponentModel
Imports TPDx2021.tpdxEnums
Imports TPDx2021.tpdxGlobals
Imports TPDx2021.tpdxMisc

''' <summary>
''' One zone's share of the system, which owns the seven components that serve that zone and lists
''' them in Components for the base class.
''' </summary>
Public Class npoOneZoneCAVMember
    Inherits HVACSystemMember

    Sub New(parent As npoOneZoneCAV)
        MyBase.New(parent)
        Init()
    End Sub

    ''' <summary>
    ''' All seven fields must exist before InitComponents runs, because that method adds the fields
    ''' to Components as they stand. The -1000 shutoff is only the starting value; SetupMember
    ''' replaces it for members of npoSZCV.
    ''' </summary>
    Private Sub Init()
        ExchangerField = New compExchanger(Me, False)
        FreshAirFanField = New compFan(Me, False, True, True)
        ExtractFanField = New compFan(Me, False, True, True)
        CoolingCoilField = New compCoolCoil(Me)
        HeatingCoilField = New compHeatCoil(Me)
        OptimiserField = New compOptimiser(Me)
        PreHeatCoilField = New compPreHeat(Me)

        Exchanger.Name = RM.GetString("LBL_Exchanger")
        FreshAirFan.Name = RM.GetString("LBL_SupplyFan")
        ExtractFan.Name = RM.GetString("LBL_ExtractFan")
        CoolingCoil.Name = RM.GetString("LBL_CoolingCoil")
        HeatingCoil.Name = RM.GetString("LBL_HeatingCoil")
        Optimiser.Name = RM.GetString("LBL_MixingBox")
        PreHeatCoil.Name = RM.GetString("LBL_PreHeatCoil")

        FreshAirFan.FanType = tpdxEnums.FanType.Sized
        ExtractFan.FanType = tpdxEnums.FanType.Sized

        Optimiser.HighLimitShutoff = -1000.0

        InitComponents()
    End Sub

    ''' <summary>
    ''' Forwards the init request to each of the seven components, in the same order as the fields
    ''' are created.
    ''' </summary>
    Public Overrides Sub InitSpecial(type As InitType)
        Exchanger.InitSpecial(type)
        FreshAirFan.InitSpecial(type)
        ExtractFan.InitSpecial(type)
        CoolingCoil.InitSpecial(type)
        HeatingCoil.InitSpecial(type)
        Optimiser.InitSpecial(type)
        PreHeatCoil.InitSpecial(type)
    End Sub

    ''' <summary>
    ''' Components is cleared first so that repeated calls do not duplicate entries. This method
    ''' runs again after a read and after AddZone replaces fields with clones. MyBase runs last, so
    ''' it sees the complete list.
    ''' </summary>
    Public Overrides Sub InitComponents()
        Components.Clear()
        Components.Add(ExchangerField)
        Components.Add(FreshAirFanField)
        Components.Add(ExtractFanField)
        Components.Add(CoolingCoilField)
        Components.Add(HeatingCoilField)
        Components.Add(PreHeatCoilField)
        Components.Add(OptimiserField)
        CoolingCoilField.HasSetpoint = True
        HeatingCoilField.HasSetpoint = True

        MyBase.InitComponents()
    End Sub

    ''' <summary>
    ''' The setter only swaps the field; Components keeps the old object until InitComponents is
    ''' called again, as AddZone does after cloning.
    ''' </summary>
    <OurCategory("LBL_Components"), OurDisplayName("LBL_ExtractFan")> Public Property ExtractFan As compFan
        Get
            Return ExtractFanField
        End Get
        Set(ByVal y As compFan)
            ExtractFanField = y
        End Set
    End Property

    <OurCategory("LBL_Components"), OurDisplayName("LBL_SupplyFan")> Public Property FreshAirFan As compFan
        Get
            Return FreshAirFanField
        End Get
        Set(ByVal y As compFan)
            FreshAirFanField = y
        End Set
    End Property

    <OurCategory("LBL_Components"), OurDisplayName("LBL_PreHeatCoil")> Public Property PreHeatCoil As compPreHeat
        Get
            Return PreHeatCoilField
        End Get
        Set(ByVal y As compPreHeat)
            PreHeatCoilField = y
        End Set
    End Property

    <OurCategory("LBL_Components"), OurDisplayName("LBL_Exchanger")> Public Property Exchanger As compExchanger
        Get
            Return ExchangerField
        End Get
        Set(ByVal y As compExchanger)
            ExchangerField = y
        End Set
    End Property

    <OurCategory("LBL_Components"), OurDisplayName("LBL_HeatingCoil")> Public Property HeatingCoil As compHeatCoil
        Get
            Return HeatingCoilField
        End Get
        Set(ByVal y As compHeatCoil)
            HeatingCoilField = y
        End Set
    End Property

    <OurCategory("LBL_Components"), OurDisplayName("LBL_CoolingCoil")> Public Property CoolingCoil As compCoolCoil
        Get
            Return CoolingCoilField
        End Get
        Set(ByVal y As compCoolCoil)
            CoolingCoilField = y
        End Set
    End Property

    <OurCategory("LBL_Components"), OurDisplayName("LBL_MixingBox")> Public Property Optimiser As compOptimiser
        Get
            Return OptimiserField
        End Get
        Set(ByVal y As compOptimiser)
            OptimiserField = y
        End Set
    End Property

    <OurCategory("LBL_Components"), OurDisplayName("LBL_Zone")> Public Overrides Property Zone As Zone
        Get
            Return ZoneField
        End Get
        Set(ByVal y As Zone)
            ZoneField = y
        End Set
    End Property

    ''' <summary>
    ''' The occupancy schedule is attached only when the mixing box behaves as an optimiser, and is
    ''' otherwise removed. ScheduleMode is set to the same value in both cases.
    ''' </summary>
    Public Overrides Sub ApplyOccupancySchedule(sched As TPD.PlantSchedule)
        If Optimiser.Behaviour = MixingBoxType.Optimiser Then
            Optimiser.TPDObject.SetSchedule(sched)
        Else
            Optimiser.TPDObject.RemoveSchedule()
        End If
        Optimiser.TPDObject.ScheduleMode = CType(2, TPD.tpdOptimiserScheduleMode)
    End Sub

    Dim ExchangerField As compExchanger = Nothing
    Dim FreshAirFanField As compFan = Nothing
    Dim ExtractFanField As compFan = Nothing
    Dim CoolingCoilField As compCoolCoil = Nothing
    Dim HeatingCoilField As compHeatCoil = Nothing
    Dim PreHeatCoilField As compPreHeat = Nothing
    Dim OptimiserField As compOptimiser = Nothing
    Dim ZoneField As Zone = Nothing

    ''' <summary>
    ''' Callback for SerialiseIndex on read, which assigns the resolved zone without going through
    ''' the overridable Zone property.
    ''' </summary>
    Public Sub SetZone(y As Zone)
        ZoneField = y
    End Sub

    ''' <summary>
    ''' The same call reads or writes depending on node.Type. The zone is stored as an index into
    ''' Project.Zones and restored through SetZone. Reading replaces the component fields, so
    ''' InitComponents must follow to repoint Components at the new objects.
    ''' </summary>
    Public Overrides Sub Serialise(node As XmlWrapper)
        MyBase.Serialise(node)

        node.Serialise("Exchanger", ExchangerField, Me)
        node.Serialise("FreshAirFan", FreshAirFanField, Me)
        node.Serialise("ExtractFan", ExtractFanField, Me)
        node.Serialise("CoolingCoil", CoolingCoilField, Me)
        node.Serialise("HeatingCoil", HeatingCoilField, Me)
        node.Serialise("PreHeatCoil", PreHeatCoilField, Me)
        node.Serialise("Optimiser", OptimiserField, Me)
        node.SerialiseIndex("Zone", Project.Zones, ZoneField, AddressOf SetZone)
        If node.Type = XmlWrapper.WRType.Read Then InitComponents()
    End Sub

End Class

''' <summary>
''' B12 & B13 - Non-Process - Water or All-electric, One zone per AHU, CAV, optimum outside air up to 100%
''' </summary>
Public Class npoSZCV
    Inherits npoOneZoneCAV

    ''' <summary>
    ''' The circuit fields stay Nothing here until Serialise or the Set methods fill them.
    ''' SetupMember dereferences coolCircField, so members cannot be set up before that.
    ''' </summary>
    Sub New(model As Model)
        MyBase.New(model)
    End Sub

    ''' <summary>
    ''' Type is overridable, so during this base constructor npoSZCVER already reports baseline 13
    ''' and takes the electric branch. Only one of heatWaterField and heatElecField is filled.
    ''' </summary>
    Sub New(model As Model, CreateNewCircuits As Boolean)
        MyBase.New(model)
        coolCircField = GetNPOSharedChilledWaterCircuit(Me, CreateNewCircuits)
        If Type = SystemType.sysBaseline12 Then
            heatWaterField = GetNPOSharedHotWaterCircuit(Me, CreateNewCircuits)
        Else
            heatElecField = GetNPOSharedElectricGroup(Me, CreateNewCircuits)
        End If
    End Sub

    Dim coolCircField As npoCooling = Nothing
    ''' <summary>
    ''' Exposes the shared chilled-water circuit that SetupMember links to every member's cooling
    ''' coil.
    ''' </summary>
    Public ReadOnly Property CoolCircuit As BaseCircuit
        Get
            Return coolCircField
        End Get
    End Property

    Dim heatWaterField As npoHeating = Nothing
    ''' <summary>
    ''' Stays Nothing on the electric branch, because the constructor fills only one heating source.
    ''' </summary>
    Public ReadOnly Property HeatCircuit As BaseCircuit
        Get
            Return heatWaterField
        End Get
    End Property

    Dim heatElecField As ElecGroup = Nothing
    Public ReadOnly Property ElecCircuit As ElecGroup
        Get
            Return heatElecField
        End Get
    End Property

    Public Overrides ReadOnly Property IsAshrae As Boolean
        Get
            Return True
        End Get
    End Property

    ''System Types & names
    <OurCategory("LBL_System"), Browsable(False)> Public Overrides ReadOnly Property Type As SystemType
        Get
            Return SystemType.sysBaseline12
        End Get
    End Property

    <Browsable(False)> Public Overrides ReadOnly Property TypeStr As String
        Get
            Return FmtStr("FMT_BaselineSystemNo", "12")
        End Get
    End Property

    ''' <summary>
    ''' The setter works in three passes. First it removes members whose zone left the list, walking
    ''' backwards so that removals do not skip indices. Next it adds a member for each zone without
    ''' one; "delete" is True when a member already exists. Finally it runs SetupMember on every
    ''' member. Example: members for zones A and B with a new list of B and C leave B's member, drop
    ''' A's and create one for C. Existing members have their coil groups and defaults reset as
    ''' well.
    ''' </summary>
    Public Overrides Property Zones As Collections.ObjectModel.Collection(Of Zone)
        Get
            Return ZonesField
        End Get
        Set(y As Collections.ObjectModel.Collection(Of Zone))
            MyBase.Zones = y
            ' create systems
            Dim delete As Boolean
            Dim mem As npoOneZoneCAVMember
            For i = Members.Count - 1 To 0 Step -1
                mem = CType(Members(i), npoOneZoneCAVMember)
                If Not Zones.Contains(mem.Zone) Then
                    Members.Remove(mem)
                End If
            Next
            Dim _zone As Zone
            For i = Zones.Count - 1 To 0 Step -1
                _zone = Zones(i)
                _zone.System = Me
                delete = False
                For j = 0 To Members.Count - 1
                    If Members(j).Zone Is _zone Then
                        delete = True
                        Exit For
                    End If
                Next
                If Not delete Then
                    Dim mem2 = New npoOneZoneCAVMember(Me)
                    mem2.Zone = _zone
                    Members.Add(mem2)
                End If
            Next
            For Each mem3 As npoOneZoneCAVMember In Members
                SetupMember(mem3)
            Next
        End Set
    End Property

    ''' <summary>
    ''' A zone already in Zones is ignored. Otherwise the zone joins the list, and a member is made
    ''' unless one already points at it.
    ''' </summary>
    Public Overrides Sub AddZone(_zone As Zone)
        If Not Zones.Contains(_zone) Then
            Zones.Add(_zone)
            _zone.System = Me

            Dim make As Boolean = False
            For j = 0 To Members.Count - 1
                If Members(j).Zone Is _zone Then
                    make = True
                    Exit For
                End If
            Next
            If Not make Then
                Dim mem = New npoOneZoneCAVMember(Me)
                mem.Zone = _zone
                ' With no existing member, the new one keeps the defaults from its constructor.
                ' Otherwise it copies the first member's description and clones of its components,
                ' and keeps that member's group links.
                If Members.Count > 0 Then
                    Dim first = CType(Members.First, npoOneZoneCAVMember)

                    mem.Description = first.Description
                    ' Each clone is given the new member as its owner. The mixing box is not
                    ' cloned and stays as the constructor built it until SetupMember sets it.
                    mem.ExtractFan = CType(first.ExtractFan.Clone(mem, Nothing, Nothing), compFan)
                    mem.FreshAirFan = CType(first.FreshAirFan.Clone(mem, Nothing, Nothing), compFan)
                    mem.HeatingCoil = CType(first.HeatingCoil.Clone(mem, Nothing, Nothing), compHeatCoil)
                    mem.CoolingCoil = CType(first.CoolingCoil.Clone(mem, Nothing, Nothing), compCoolCoil)
                    mem.Exchanger = CType(first.Exchanger.Clone(mem, Nothing, Nothing), compExchanger)
                    mem.PreHeatCoil = CType(first.PreHeatCoil.Clone(mem, Nothing, Nothing), compPreHeat)
                    If first.ExtractFan.ElecGroup IsNot Nothing Then
                        mem.ExtractFan.ElecGroup = first.ExtractFan.ElecGroup
                    End If
                    If first.FreshAirFan.ElecGroup IsNot Nothing Then
                        mem.FreshAirFan.ElecGroup = first.FreshAirFan.ElecGroup
                    End If
                    If first.HeatingCoil.HeatingGroup IsNot Nothing Then
                        mem.HeatingCoil.HeatingGroup = first.HeatingCoil.HeatingGroup
                    End If
                    If first.CoolingCoil.CoolGroup IsNot Nothing Then
                        mem.CoolingCoil.CoolGroup = first.CoolingCoil.CoolGroup
                    End If
                    If first.PreHeatCoil.HeatingGroup IsNot Nothing Then
                        mem.PreHeatCoil.HeatingGroup = first.PreHeatCoil.HeatingGroup
                    End If
                    ' Needed because the setters above replaced fields that Components still
                    ' referenced.
                    mem.InitComponents()
                    mem.Zone.System = Me
                End If
                Members.Add(mem)
                ' SetupMember runs after the copy, so the coil group links copied above are
                ' overwritten by the shared plant. The fan electrical groups are left as copied.
                SetupMember(mem)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Applies the baseline values to one member. The cooling coil is sized at 1.15 and the heating
    ''' coil at 1.25. Both coils use a 20 °F difference converted to Celsius, about 11.1. The
    ''' exchanger is set to 0.5 sensible and latent efficiency, and the mixing box to optimiser
    ''' behaviour with a 70 °F high limit, about 21.1 °C. Type decides whether both heating coils go
    ''' to the hot-water group or the electric group.
    ''' </summary>
    Private Sub SetupMember(_mem As npoOneZoneCAVMember)
        _mem.CoolingCoil.CoolGroup = coolCircField.CoolGroup
        If Type = SystemType.sysBaseline12 Then
            _mem.HeatingCoil.HeatingGroup = heatWaterField.HeatGroup
            _mem.PreHeatCoil.HeatingGroup = heatWaterField.HeatGroup
        Else
            _mem.HeatingCoil.ElecGroup = heatElecField
            _mem.PreHeatCoil.ElecGroup = heatElecField
        End If
        _mem.CoolingCoil.SizeFraction = 1.15
        _mem.HeatingCoil.SizeFraction = 1.25
        _mem.CoolingCoil.DeltaT = DeltaT_CfromF(20.0)
        _mem.HeatingCoil.DeltaT = DeltaT_CfromF(20.0)
        _mem.Exchanger.SensibleEfficiency = 0.5
        _mem.Exchanger.LatentEfficiency = 0.5
        _mem.Exchanger.EnthLatentExchange = True
        _mem.Optimiser.Behaviour = MixingBoxType.Optimiser
        _mem.Optimiser.HighLimitShutoff = Temperature_CfromF(70.0)
        _mem.Optimiser.SpecialOptions = 1
    End Sub

    ''' <summary>
    ''' Shared plant is removed only when MustClearShared allows it for the new type. For the water
    ''' circuits the group is taken out of its list before the circuit itself. The electric branch
    ''' removes only the electric group.
    ''' </summary>
    Public Overrides Sub ClearSystem(newType As SystemType)
        ''get old and new always shared groups
        If MustClearShared(Me, newType, GetNPOSharedPlant(GroupType.Cooling)) Then
            Project.Plantroom.CoolGroups.Remove(coolCircField.CoolGroup)
            Project.Plantroom.Circuits.Remove(coolCircField)
        End If
        If Type = SystemType.sysBaseline12 Then
            If MustClearShared(Me, newType, GetNPOSharedPlant(GroupType.Heating)) Then
                Project.Plantroom.HeatGroups.Remove(heatWaterField.HeatGroup)
                Project.Plantroom.Circuits.Remove(heatWaterField)
            End If
        Else
            '' electric - check newType if electric
            If MustClearShared(Me, newType, GetNPOSharedPlant(GroupType.Electrical)) Then
                Project.Plantroom.ElectricGroups.Remove(heatElecField)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Creates an empty store; this class records no properties in it.
    ''' </summary>
    Public Overrides Sub UpdatePropertyTransferStore()
        PropertyTransferStore = New PropertyTransferStore
    End Sub

    ''' <summary>
    ''' Discards the store without applying anything from it.
    ''' </summary>
    Public Overrides Sub ApplyPropertyTransferStore()
        PropertyTransferStore = Nothing
    End Sub

    ''' <summary>
    ''' These setters serve as SerialiseIndex callbacks, assigning fields that have no property
    ''' setter.
    ''' </summary>
    Public Sub SetCoolCirc(y As npoCooling)
        coolCircField = y
    End Sub

    Public Sub SetHeatCirc(y As npoHeating)
        heatWaterField = y
    End Sub

    Public Sub SetElecCirc(y As ElecGroup)
        heatElecField = y
    End Sub

    ''' <summary>
    ''' All three references are written whichever heating branch is in use. Circuits are stored as
    ''' indices into the plant room's Circuits and ElectricGroups lists, and InitComponents runs
    ''' once they are restored on read.
    ''' </summary>
    Public Overrides Sub Serialise(node As XmlWrapper)
        MyBase.Serialise(node)

        node.SerialiseIndex(Of BaseCircuit)("coolCirc", Project.Plantroom.Circuits, coolCircField, AddressOf SetCoolCirc)
        node.SerialiseIndex(Of BaseCircuit)("heatCirc", Project.Plantroom.Circuits, heatWaterField, AddressOf SetHeatCirc)
        node.SerialiseIndex(Of ElecGroup)("elecCirc", Project.Plantroom.ElectricGroups, heatElecField, AddressOf SetElecCirc)

        If node.Type = XmlWrapper.WRType.Read Then InitComponents()
    End Sub
End Class

''' <summary>
''' Restates baseline 12, so the water-heating branch is taken, as in npoSZCV.
''' </summary>
Public Class npoSZCVHW
    Inherits npoSZCV
    Sub New(model As Model)
        MyBase.New(model)
    End Sub

    Sub New(model As Model, CreateNewCircuits As Boolean)
        MyBase.New(model, CreateNewCircuits)
    End Sub

    ''System Types & names
    <OurCategory("LBL_System"), Browsable(False)> Public Overrides ReadOnly Property Type As SystemType
        Get
            Return SystemType.sysBaseline12
        End Get
    End Property

    <Browsable(False)> Public Overrides ReadOnly Property TypeStr As String
        Get
            Return FmtStr("FMT_BaselineSystemNo", "12")
        End Get
    End Property
End Class

''' <summary>
''' Reporting baseline 13 sends the constructor, SetupMember and ClearSystem down the
''' electric-heating branch.
''' </summary>
Public Class npoSZCVER
    Inherits npoSZCV
    Sub New(model As Model)
        MyBase.New(model)
    End Sub

    Sub New(model As Model, CreateNewCircuits As Boolean)
        MyBase.New(model, CreateNewCircuits)
    End Sub
    ''System Types & names
    <OurCategory("LBL_System"), Browsable(False)> Public Overrides ReadOnly Property Type As SystemType
        Get
            Return SystemType.sysBaseline13
        End Get
    End Property

    <Browsable(False)> Public Overrides ReadOnly Property TypeStr As String
        Get
            Return FmtStr("FMT_BaselineSystemNo", "13")
        End Get
    End Property
End Class

' Configures a system built on sysPFPVAV as baseline system 6, with cooling on a heat-pump circuit
' and refrigerant group, and heating on an electric group from GetNPOSharedElectricGroup. The
' constructor that creates circuits reuses the heat-pump circuit of the first other system of
' exactly this type, or builds and registers a new one. SetupMember then points each zone member's
' coils at that plant and applies fixed sizing, delta-T, fan and heat-recovery values; AddZone and
' the Zones setter call it as members appear. ClearSystem removes the plant when the MustClear
' checks say so, and Serialise stores both circuits as plantroom indexes.
Imports System.ComponentModel
Public Class npoPackVAVPFP
    Inherits sysPFPVAV

    ''' <summary>
    ''' Leaves both circuit fields Nothing. They must be filled through SetCoolCirc and SetHeatCirc,
    ''' as Serialise does on read, before SetupMember runs, because SetupMember dereferences the
    ''' cooling circuit.
    ''' </summary>
    Public Sub New(model As Model)
        MyBase.New(model)
        ' Both constructors apply the same coil and fan options, so a system built either way
        ' starts with identical central components.
        CoolingCoil.SetExtraOption(2, False)
        CoolingCoil.SetExtraOption(1, True)

        CoolingCoil.dehumdewpoint = DeltaT_CfromF(5)
        FreshAirFan.SetExtraOption(2, False)
        FreshAirFan.SetExtraOption(1, True)
    End Sub

    Public Sub New(model As Model, CreateNewCircuits As Boolean)
        MyBase.New(model)
        CoolingCoil.SetExtraOption(2, False)
        CoolingCoil.SetExtraOption(1, True)

        CoolingCoil.dehumdewpoint = DeltaT_CfromF(5)
        FreshAirFan.SetExtraOption(2, False)
        FreshAirFan.SetExtraOption(1, True)
        If CreateNewCircuits Then
            Dim refGroupIsNew As Boolean = True
            Dim rg As RefGroup = Nothing
            ' Compares runtime types with GetType, so a subclass of npoPackVAVPFP does not match.
            ' The first match supplies both the heat-pump circuit and its refrigerant group, and
            ' this system joins them.
            For Each s As HVACSystem In model.Systems()
                ' Skips this instance in case the model already lists it, so it never adopts its
                ' own still-empty circuit.
                If s Is Me Then
                    Continue For
                End If
                If s.GetType Is GetType(npoPackVAVPFP) Then
                    refGroupIsNew = False
                    Dim npoSys = CType(s, npoPackVAVPFP)
                    coolCircField = CType(npoSys.CoolingCircuit, hcHeatPump)
                    rg = coolCircField.RefrigerantGroup
                    Exit For
                End If
            Next
            ' No other system of this type was found, so a new refrigerant group and a locked
            ' heat-pump circuit are created and added to the plantroom. The size fractions are set
            ' only in this branch, so a reused circuit keeps the values it already has.
            If refGroupIsNew Then
                rg = New RefGroup(model.Plantroom)
                coolCircField = New hcHeatPump(model.Plantroom, rg, True, 6)
                coolCircField.Locked = True
                model.Plantroom.Circuits.Add(coolCircField)
                coolCircField.HeatPump.CoolingSizeFraction = 1.15
                coolCircField.HeatPump.HeatingSizeFraction = 1.25
            End If
            ' Runs in both branches, so a reused refrigerant group is also forced to cooling only.
            rg.CoolingOnly = True
            heatCircField = GetNPOSharedElectricGroup(Me, True)
        End If
    End Sub
    ''' <summary>
    ''' The initialiser runs right after MyBase.New, before the constructor body, so it does not
    ''' erase the constructor's assignments even though it appears below them.
    ''' </summary>
    Dim coolCircField As hcHeatPump = Nothing
    ''' <summary>
    ''' The shared cooling circuit
    ''' </summary>
    Public ReadOnly Property CoolingCircuit As BaseCircuit
        Get
            Return coolCircField
        End Get
    End Property


    Dim heatCircField As ElecGroup = Nothing
    ''' <summary>
    ''' The shared heating circuit
    ''' </summary>
    Public ReadOnly Property HeatingCircuit As ElecGroup
        Get
            Return heatCircField
        End Get
    End Property

    Public Overrides ReadOnly Property IsAshrae As Boolean
        Get
            Return True
        End Get
    End Property
    <OurCategory("LBL_System")>
    <Browsable(False)>
    Public Overrides ReadOnly Property Type As tpdxEnums.SystemType
        Get
            Return tpdxEnums.SystemType.sysBaseline6
        End Get
    End Property
    <Browsable(False)>
    Public Overrides ReadOnly Property TypeStr As String
        Get
            Return FmtStr("FMT_BaselineSystemNo", "6")
        End Get
    End Property
    Public Overrides Sub AddZone(_zone As Zone)
        MyBase.AddZone(_zone)
        Dim mem As sysPFPVAVMember = Nothing
        ' Picks the first member whose zone GUID matches the added zone. If the base call created
        ' no member for it, nothing is configured.
        For Each m As sysPFPVAVMember In Members
            If m.Zone.GUID = _zone.GUID Then
                mem = m
                Exit For
            End If
        Next
        If Not mem Is Nothing Then
            SetupMember(mem)
        End If
    End Sub
    Public Overrides Property Zones As Collections.ObjectModel.Collection(Of Zone)
        Get
            Return MyBase.Zones
        End Get
        Set(value As Collections.ObjectModel.Collection(Of Zone))
            ' After the base replaces the zones, every member is set up again, including members
            ' that already existed, so their sizing and efficiency values are reset to the fixed
            ' ones in SetupMember.
            MyBase.Zones = value
            For Each m As sysPFPVAVMember In Members
                SetupMember(m)
            Next
        End Set
    End Property
    Private Sub SetupMember(_mem As sysPFPVAVMember)
        ' Throws if coolCircField is Nothing. The member's coils and radiator all attach to the
        ' same refrigerant group and electric group as the rest of the system.
        _mem.CoolingCoil.RefrigerantGroup = coolCircField.RefrigerantGroup
        _mem.HeatingCoil.ElecGroup = heatCircField
        _mem.PreHeatCoil.ElecGroup = heatCircField
        _mem.Radiator.ElecGroup = heatCircField

        _mem.CoolingCoil.SizeFraction = 1.15
        _mem.HeatingCoil.SizeFraction = 1.25
        _mem.Radiator.SizeFraction = 1.25

        _mem.HeatingCoil.DeltaT = DeltaT_CfromF(20)
        _mem.CoolingCoil.DeltaT = DeltaT_CfromF(20)

        _mem.TerminalFan.SFP = 0.741608
        _mem.Exchanger.SensibleEfficiency = 0.5
        _mem.Exchanger.LatentEfficiency = 0.5
        _mem.Exchanger.EnthLatentExchange = True

        _mem.Optimiser.HighLimitShutoff = Temperature_CfromF(70)
        _mem.Optimiser.SpecialOptions = 1
    End Sub
    Public Overrides Sub ClearSystem(newType As tpdxEnums.SystemType)
        ' The electric group and the heat-pump circuit are checked separately, so either can
        ' outlive the type change. The refrigerant group is removed together with its circuit.
        If MustClearShared(Me, newType, GetNPOSharedPlant(tpdxEnums.GroupType.Electrical)) Then
            Project.Plantroom.ElectricGroups.Remove(heatCircField)
        End If
        If CBool(MustClearSeparate(Me)) Then
            Project.Plantroom.RefrigerantGroups.Remove(coolCircField.RefrigerantGroup)
            Project.Plantroom.Circuits.Remove(coolCircField)
        End If
    End Sub
    Public Overrides Sub UpdatePropertyTransferStore()
        ' No properties are carried across a type change: the store is created empty, and
        ' ApplyPropertyTransferStore just discards it.
        PropertyTransferStore = New PropertyTransferStore
    End Sub

    Public Overrides Sub ApplyPropertyTransferStore()
        PropertyTransferStore = Nothing
    End Sub

    Public Sub SetCoolCirc(y As hcHeatPump)
        coolCircField = y
    End Sub

    Public Sub SetHeatCirc(y As ElecGroup)
        heatCircField = y
    End Sub

    Public Overrides Sub Serialise(node As XmlWrapper)
        MyBase.Serialise(node)
        ' Each circuit is saved as its position in a plantroom collection. On read, the index is
        ' resolved against that collection and handed to the setter, and InitComponents then
        ' rebuilds the component list from the restored state.
        node.SerialiseIndex(Of BaseCircuit)("coolCirc", Project.Plantroom.Circuits, coolCircField, AddressOf SetCoolCirc)
        node.SerialiseIndex("heatCirc", Project.Plantroom.ElectricGroups, heatCircField, AddressOf SetHeatCirc)
        If node.Type = XmlWrapper.WRType.Read Then
            InitComponents()
        End If
    End Sub

End Class

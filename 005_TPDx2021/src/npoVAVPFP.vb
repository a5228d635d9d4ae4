' Sets up a system built on sysPFPVAV as baseline system 8, cooled by the circuit from
' GetNPOSharedChilledWaterCircuit and heated by the electric group from GetNPOSharedElectricGroup.
' The circuit-creating constructor fetches both. SetupMember links each zone member's coils to
' them and applies fixed sizing, delta-T, terminal-fan and heat-recovery values, and AddZone and
' the Zones setter call it whenever members appear. ClearSystem releases each shared circuit on
' its own test, and Serialise saves both as indexes into plantroom collections.
Imports System.ComponentModel
Public Class npoVAVPFP
    Inherits sysPFPVAV

    ''' <summary>
    ''' Both circuit fields stay Nothing here and must be set through SetCoolCirc and SetHeatCirc
    ''' before any member is set up, or SetupMember throws on the cooling circuit.
    ''' </summary>
    Public Sub New(model As Model)
        MyBase.New(model)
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
        ' Unlike npoPackVAVPFP, this constructor has no search of its own: CreateNewCircuits goes
        ' straight to the shared helpers, which decide whether to reuse or create.
        coolCircField = GetNPOSharedChilledWaterCircuit(Me, CreateNewCircuits)
        heatCircField = GetNPOSharedElectricGroup(Me, CreateNewCircuits)
    End Sub
    Dim coolCircField As npoCooling = Nothing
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
            Return tpdxEnums.SystemType.sysBaseline8
        End Get
    End Property
    <Browsable(False)>
    Public Overrides ReadOnly Property TypeStr As String
        Get
            Return FmtStr("FMT_BaselineSystemNo", "8")
        End Get
    End Property
    Public Overrides Sub AddZone(_zone As Zone)
        MyBase.AddZone(_zone)
        Dim mem As sysPFPVAVMember = Nothing
        ' Only the first member with a matching zone GUID is configured. No match means no setup.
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
            ' Every member is set up again after the zones change, which overwrites any edited
            ' sizing or efficiency values on members that were already present.
            MyBase.Zones = value
            For Each m As sysPFPVAVMember In Members
                SetupMember(m)
            Next
        End Set
    End Property
    Private Sub SetupMember(_mem As sysPFPVAVMember)
        ' The cooling coil takes the CoolGroup of the shared cooling circuit. Heating, pre-heat
        ' and radiator all share the single electric group.
        _mem.CoolingCoil.CoolGroup = coolCircField.CoolGroup
        _mem.HeatingCoil.ElecGroup = heatCircField
        _mem.PreHeatCoil.ElecGroup = heatCircField
        _mem.Radiator.ElecGroup = heatCircField

        _mem.CoolingCoil.SizeFraction = 1.15
        _mem.HeatingCoil.SizeFraction = 1.25
        _mem.Radiator.SizeFraction = 1.25

        _mem.HeatingCoil.DeltaT = DeltaT_CfromF(20)
        _mem.CoolingCoil.DeltaT = DeltaT_CfromF(20)

        ' The terminal-fan SFP and the exchanger settings are fixed values written on every call.
        _mem.TerminalFan.SFP = 0.741608
        _mem.Exchanger.SensibleEfficiency = 0.5
        _mem.Exchanger.LatentEfficiency = 0.5
        _mem.Exchanger.EnthLatentExchange = True

        _mem.Optimiser.HighLimitShutoff = Temperature_CfromF(70)
        _mem.Optimiser.SpecialOptions = 1
    End Sub
    Public Overrides Sub ClearSystem(newType As tpdxEnums.SystemType)
        ' Cooling and electric plant are each tested against the new system type, so one can be
        ' removed while the other stays. The CoolGroup leaves the plantroom along with its
        ' circuit.
        If MustClearShared(Me, newType, GetNPOSharedPlant(tpdxEnums.GroupType.Cooling)) Then
            Project.Plantroom.CoolGroups.Remove(coolCircField.CoolGroup)
            Project.Plantroom.Circuits.Remove(coolCircField)
        End If
        If MustClearShared(Me, newType, GetNPOSharedPlant(tpdxEnums.GroupType.Electrical)) Then
            Project.Plantroom.ElectricGroups.Remove(heatCircField)
        End If
    End Sub
    Public Overrides Sub UpdatePropertyTransferStore()
        ' Creates an empty store, so nothing is transferred when ApplyPropertyTransferStore later
        ' clears it.
        PropertyTransferStore = New PropertyTransferStore
    End Sub

    Public Overrides Sub ApplyPropertyTransferStore()
        PropertyTransferStore = Nothing
    End Sub

    Public Sub SetCoolCirc(y As npoCooling)
        coolCircField = y
    End Sub

    Public Sub SetHeatCirc(y As ElecGroup)
        heatCircField = y
    End Sub

    Public Overrides Sub Serialise(node As XmlWrapper)
        MyBase.Serialise(node)
        ' The cooling circuit is indexed in Plantroom.Circuits and the electric group in
        ' Plantroom.ElectricGroups. InitComponents runs only on read, once the fields are
        ' restored.
        node.SerialiseIndex(Of BaseCircuit)("coolCirc", Project.Plantroom.Circuits, coolCircField, AddressOf SetCoolCirc)
        node.SerialiseIndex("heatCirc", Project.Plantroom.ElectricGroups, heatCircField, AddressOf SetHeatCirc)
        If node.Type = XmlWrapper.WRType.Read Then
            InitComponents()
        End If
    End Sub

End Class

' Sets up a system built on sysVAV as baseline system 7. It is cooled by the circuit from
' GetNPOSharedChilledWaterCircuit and heated by the circuit from GetNPOSharedHotWaterCircuit, so
' both central plants are circuits rather than an electric group. The circuit-creating constructor
' obtains both. SetupMember attaches each zone member's coils and radiator to their groups and
' applies fixed sizing, delta-T and heat-recovery values, triggered from AddZone and the Zones
' setter. ClearSystem removes each circuit with its group when MustClearShared requires it, and
' Serialise stores both as indexes into Plantroom.Circuits.
Imports System.ComponentModel
Public Class npoVAVReheat
    Inherits sysVAV

    ''' <summary>
    ''' Leaves both circuits Nothing until SetCoolCirc and SetHeatCirc supply them, as on a
    ''' Serialise read; SetupMember fails before then.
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
        ' Reuse or creation of both circuits is delegated to the shared helpers according to
        ' CreateNewCircuits.
        coolCircField = GetNPOSharedChilledWaterCircuit(Me, CreateNewCircuits)
        heatCircField = GetNPOSharedHotWaterCircuit(Me, CreateNewCircuits)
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


    ''' <summary>
    ''' Typed as npoHeating so SetupMember can reach HeatGroup, but exposed only as BaseCircuit
    ''' through HeatingCircuit.
    ''' </summary>
    Dim heatCircField As npoHeating = Nothing
    ''' <summary>
    ''' The shared heating circuit
    ''' </summary>
    Public ReadOnly Property HeatingCircuit As BaseCircuit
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
            Return tpdxEnums.SystemType.sysBaseline7
        End Get
    End Property
    <Browsable(False)>
    Public Overrides ReadOnly Property TypeStr As String
        Get
            Return FmtStr("FMT_BaselineSystemNo", "7")
        End Get
    End Property
    Public Overrides Sub AddZone(_zone As Zone)
        MyBase.AddZone(_zone)
        Dim mem As sysVAVMember = Nothing
        ' Configures only the first member whose zone GUID matches, and none if the base added no
        ' member.
        For Each m As sysVAVMember In Members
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
            ' Reapplies SetupMember to every member after the zones are replaced, resetting their
            ' fixed values too.
            MyBase.Zones = value
            For Each m As sysVAVMember In Members
                SetupMember(m)
            Next
        End Set
    End Property
    Private Sub SetupMember(_mem As sysVAVMember)
        ' All heating parts use the HeatGroup of the one heating circuit, with the radiator taking
        ' it through Group. Unlike the sysPFPVAV-based systems, no terminal-fan SFP is set here.
        _mem.CoolingCoil.CoolGroup = coolCircField.CoolGroup
        _mem.HeatingCoil.HeatingGroup = heatCircField.HeatGroup
        _mem.PreHeatCoil.HeatingGroup = heatCircField.HeatGroup
        _mem.Radiator.Group = heatCircField.HeatGroup
        _mem.CoolingCoil.SizeFraction = 1.15
        _mem.HeatingCoil.SizeFraction = 1.25
        _mem.Radiator.SizeFraction = 1.25

        _mem.HeatingCoil.DeltaT = DeltaT_CfromF(20)
        _mem.CoolingCoil.DeltaT = DeltaT_CfromF(20)

        _mem.Exchanger.SensibleEfficiency = 0.5
        _mem.Exchanger.LatentEfficiency = 0.5
        _mem.Exchanger.EnthLatentExchange = True

        _mem.Optimiser.HighLimitShutoff = Temperature_CfromF(70)
        _mem.Optimiser.SpecialOptions = 1
    End Sub
    Public Overrides Sub ClearSystem(newType As tpdxEnums.SystemType)
        ' Each circuit is tested independently against the new type. When removed, its group is
        ' taken out of the plantroom first, then the circuit.
        If MustClearShared(Me, newType, GetNPOSharedPlant(tpdxEnums.GroupType.Cooling)) Then
            Project.Plantroom.CoolGroups.Remove(coolCircField.CoolGroup)
            Project.Plantroom.Circuits.Remove(coolCircField)
        End If
        If MustClearShared(Me, newType, GetNPOSharedPlant(tpdxEnums.GroupType.Heating)) Then
            Project.Plantroom.HeatGroups.Remove(heatCircField.HeatGroup)
            Project.Plantroom.Circuits.Remove(heatCircField)
        End If
    End Sub


    Public Overrides Sub UpdatePropertyTransferStore()
        ' The transfer store is always empty, so a type change carries no properties over.
        PropertyTransferStore = New PropertyTransferStore
    End Sub

    Public Overrides Sub ApplyPropertyTransferStore()
        PropertyTransferStore = Nothing
    End Sub

    Public Sub SetCoolCirc(y As npoCooling)
        coolCircField = y
    End Sub
    Public Sub SetHeatCirc(y As npoHeating)
        heatCircField = y
    End Sub
    Public Overrides Sub Serialise(node As XmlWrapper)
        MyBase.Serialise(node)
        ' Both circuits are looked up in the same Plantroom.Circuits list, so each saved index
        ' points into that one collection.
        node.SerialiseIndex(Of BaseCircuit)("coolCirc", Project.Plantroom.Circuits, coolCircField, AddressOf SetCoolCirc)
        node.SerialiseIndex(Of BaseCircuit)("heatCirc", Project.Plantroom.Circuits, heatCircField, AddressOf SetHeatCirc)
        If node.Type = XmlWrapper.WRType.Read Then
            InitComponents()
        End If
    End Sub

End Class

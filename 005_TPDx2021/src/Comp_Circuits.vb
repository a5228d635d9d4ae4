' Two circuit classes for the plant room: a boiler heating circuit with a CHP loop feeding a heat
' exchanger and two ports, and an absorption-chiller cooling loop with a backup chiller. Each
' class keeps its components in fields. Setting CircuitLength derives the group's design pressure
' drop and the pumps' peak pressures. Export places the already-built TPD objects and pipes them
' into loops. Clone rebuilds the circuit against remapped groups, and Serialise adds the class's
' own members to the base XML. The CircuitLength setters dereference groups, components and ports,
' so those must be assigned before any length is set.
Imports System.ComponentModel

Public Class hcircBoilerCHP2Port
    Inherits hcircBoilerCHPPort

    ''' <summary>
    ''' Starts as Nothing, yet the CircuitLength setter, Export and Clone all dereference it, so a
    ''' port must be assigned or deserialised before any of them runs.
    ''' </summary>
    Private Port2Field As compPort = Nothing

    Public Sub New(parent As BaseCircuit)
        MyBase.New(parent)
    End Sub

    <OurCategory("LBL_Components"), OurDisplayName("LBL_Port2")> _
    Public Property Port2() As compPort
        Get
            Return Port2Field
        End Get
        Set(ByVal Value As compPort)
            Port2Field = Value
        End Set
    End Property

    ''' <summary>
    ''' Overloads shadows the base property only to attach category and display attributes; the
    ''' value is still stored by the base class.
    ''' </summary>
    <OurCategory("LBL_Circuit"), OurDisplayName("LBL_Priority")> _
    Public Overloads Property Priority() As TrigenPriorityType
        Get
            Return MyBase.Priority
        End Get
        Set(ByVal Value As TrigenPriorityType)
            MyBase.Priority = Value
        End Set
    End Property

    Public Overrides ReadOnly Property Type As CircuitType
        Get
            Return CircuitType.H_BoilerCHP2Port
        End Get
    End Property

    ''' <summary>
    ''' Hidden from the property grid, so the length is edited through CircuitLengthConv, whose
    ''' setter routes back here.
    ''' </summary>
    <Browsable(False)>
    Public Overrides Property CircuitLength As Double
        Get
            Return MyBase.CircuitLength
        End Get
        Set(value As Double)
            MyBase.CircuitLength = value

            ' Set design pressure drop for circuit too and reapply peak pressures for pumps.
            HeatGroup.DesignPressureDrop = 17 + CircuitLength / 4

            Boiler.DesignPressureDrop = 25
            HeatExchanger.LeftPort.PressureDrop = 25
            BoilerPump.PeakPressure = (Boiler.DesignPressureDrop + HeatExchanger.LeftPort.PressureDrop + HeatGroup.DesignPressureDrop) / 0.712

            ' The CHP loop uses only fixed drops, so its pump peak is always (25 + 25 + 25 + 25) /
            ' 0.712 ≈ 140.4 whatever the length.
            CHP.DesignPressureDrop = 25
            HeatExchanger.RightPort.PressureDrop = 25
            Port.PressureDrop = 25
            ' Port2 gets the same fixed drop as Port, and it is set before the CHP pump peak is
            ' worked out.
            Port2.PressureDrop = 25
            CHPPump.PeakPressure = (CHP.DesignPressureDrop + HeatExchanger.RightPort.PressureDrop + Port.PressureDrop + Port2.PressureDrop) / 0.712
        End Set
    End Property

    <OurCategory("LBL_Circuit"), OurDisplayName("LBL_BoilerCircuitLength")> _
    Public Property CircuitLengthConv() As String
        Get
            ' Text conversion goes through the shared converter, and assigning the parsed value
            ' calls the CircuitLength setter, so drops and pump peaks are recomputed on every
            ' edit.
            Return converter.GetStringByValue(CircuitLength, 12, 0)
        End Get
        Set(ByVal Value As String)
            Dim d As Double = converter.GetValueByString(Value, 12)
            CircuitLength = d
        End Set
    End Property

    ' Override to ensure the CHP and group are of the correct group type.
    <OurCategory("LBL_Components")>
    Public Overrides Property CHP As compCHP
        Get
            Return MyBase.CHP
        End Get
        Set(value As compCHP)
            ' Whatever group type the incoming CHP had, it is forced to Heating after assignment.
            MyBase.CHP = value

            If MyBase.CHP.GroupType <> GroupType.Heating Then
                MyBase.CHP.GroupType = GroupType.Heating
            End If
        End Set
    End Property

    Public Overrides Sub Export(plnt As TPD.PlantRoom, offset As Point)
        ' Export does not create the heat group or the port owners; it casts their existing
        ' TPDObject, so those must already be exported into the same plant room.
        Dim hg As TPD.HeatingGroup = DirectCast(HeatGroup.TPDObject, TPD.HeatingGroup)
        Dim tpdBoilerPump As TPD.Pump = DirectCast(BoilerPump.Export(plnt, True), TPD.Pump)
        Dim tpdBoiler As TPD.MultiBoiler = DirectCast(Boiler.Export(plnt, True), TPD.MultiBoiler)
        tpdBoiler.Duty.Method = TPD.tpdSizeMethod.tpdSizeFixed
        Dim hEx As TPD.HeatExchanger = DirectCast(HeatExchanger.Export(plnt, True), TPD.HeatExchanger)
        Dim tpdCHPPump As TPD.Pump = DirectCast(CHPPump.Export(plnt, True), TPD.Pump)
        Dim tpdCHP As TPD.CHP = DirectCast(CHP.Export(plnt, True), TPD.CHP)

        ' Set component positions.
        Dim Port1Comp As TPD.PlantComponent = DirectCast(Port.Parent.TPDObject, TPD.PlantComponent)
        Dim Port2Comp As TPD.PlantComponent = DirectCast(Port2.Parent.TPDObject, TPD.PlantComponent)

        hg.SetPosition(offset.X + 130, offset.Y)

        tpdBoilerPump.SetPosition(offset.X + 90, offset.Y + 70)
        tpdBoiler.SetPosition(offset.X, offset.Y + 80)
        hEx.SetPosition(offset.X + 130, offset.Y + 160)
        tpdCHPPump.SetPosition(offset.X + 90, offset.Y + 220)
        tpdCHP.SetPosition(offset.X, offset.Y + 230)

        hg.SetDirection(TPD.tpdDirection.tpdUp)
        hEx.SetDirection(TPD.tpdDirection.tpdDown)

        ' Connect boiler to boiler pump and heat exchanger.
        plnt.AddPipe(hg, 1, hEx, 1)
        plnt.AddPipe(hEx, 1, tpdBoiler, 1)
        plnt.AddPipe(tpdBoiler, 1, tpdBoilerPump, 1)
        plnt.AddPipe(tpdBoilerPump, 1, hg, 1)

        ' Connect CHP to CHP pump to CHP.
        plnt.AddPipe(tpdCHP, 1, tpdCHPPump, 1)

        ' Priority sets the order in which the CHP loop visits its three loads after the pump. The
        ' order matches the case name, with Cooling at Port2, Heating at exchanger side 2 and DHW
        ' at Port. For HeatingCoolingDHW, the loop runs pump, exchanger, Port2, Port, then CHP.
        ' Port2 always uses connection 1, while Port uses its own PortNumber. A value outside
        ' these six cases leaves only the CHP-to-pump pipe.
        Select Case Priority
            Case TrigenPriorityType.CoolingHeatingDHW : plnt.AddPipe(tpdCHPPump, 1, Port2Comp, 1) : plnt.AddPipe(Port2Comp, 1, hEx, 2) : plnt.AddPipe(hEx, 2, Port1Comp, Port.PortNumber) : plnt.AddPipe(Port1Comp, Port.PortNumber, tpdCHP, 1)
            Case TrigenPriorityType.CoolingDHWHeating : plnt.AddPipe(tpdCHPPump, 1, Port2Comp, 1) : plnt.AddPipe(Port2Comp, 1, Port1Comp, Port.PortNumber) : plnt.AddPipe(Port1Comp, Port.PortNumber, hEx, 2) : plnt.AddPipe(hEx, 2, tpdCHP, 1)
            Case TrigenPriorityType.HeatingCoolingDHW : plnt.AddPipe(tpdCHPPump, 1, hEx, 2) : plnt.AddPipe(hEx, 2, Port2Comp, 1) : plnt.AddPipe(Port2Comp, 1, Port1Comp, Port.PortNumber) : plnt.AddPipe(Port1Comp, Port.PortNumber, tpdCHP, 1)
            Case TrigenPriorityType.HeatingDHWCooling : plnt.AddPipe(tpdCHPPump, 1, hEx, 2) : plnt.AddPipe(hEx, 2, Port1Comp, Port.PortNumber) : plnt.AddPipe(Port1Comp, Port.PortNumber, Port2Comp, 1) : plnt.AddPipe(Port2Comp, 1, tpdCHP, 1)
            Case TrigenPriorityType.DHWCoolingHeating : plnt.AddPipe(tpdCHPPump, 1, Port1Comp, Port.PortNumber) : plnt.AddPipe(Port1Comp, Port.PortNumber, Port2Comp, 1) : plnt.AddPipe(Port2Comp, 1, hEx, 2) : plnt.AddPipe(hEx, 2, tpdCHP, 1)
            Case TrigenPriorityType.DHWHeatingCooling : plnt.AddPipe(tpdCHPPump, 1, Port1Comp, Port.PortNumber) : plnt.AddPipe(Port1Comp, Port.PortNumber, hEx, 2) : plnt.AddPipe(hEx, 2, Port2Comp, 1) : plnt.AddPipe(Port2Comp, 1, tpdCHP, 1)
        End Select
    End Sub

    ' Must override the Clone function as this class is here purely for the XML file to contain the correct
    ' Circuit Type.
    Public Overrides Function Clone(parent As BaseCircuit, srcs As Dictionary(Of IFuelSource, IFuelSource), renews As Dictionary(Of Renewable, Renewable), grps As Dictionary(Of BaseGroup, BaseGroup)) As BaseCircuit
        ' The new circuit is parented to the supplied parent, and each component clone receives
        ' the new circuit as its owner.
        Dim circ As New hcircBoilerCHP2Port(parent)
        circ.BRUKL_HVACMonitoring = Me.BRUKL_HVACMonitoring
        circ.Name = Me.Name
        circ.Priority = Me.Priority
        ' The group lookup throws if the group was not cloned into the map first; the circuit then
        ' points at the cloned group rather than the original.
        circ.HeatGroup = grps(Me.HeatGroup)
        circ.Boiler = Me.Boiler.Clone(circ, srcs, Nothing)
        circ.BoilerPump = Me.BoilerPump.Clone(circ, srcs, Nothing)
        circ.HeatExchanger = Me.HeatExchanger.Clone(circ, srcs, Nothing)
        circ.CHPPump = Me.CHPPump.Clone(circ, srcs, Nothing)
        circ.CHP = Me.CHP.Clone(circ, srcs, Nothing)
        circ.Port = Me.Port.Clone
        circ.Port2 = Me.Port2.Clone
        ' Length is copied last because its setter writes into the cloned group, boiler,
        ' exchanger, pumps, CHP and both ports, which must all exist by now.
        circ.CircuitLength = Me.CircuitLength
        ' Override BRUKL regs link so that it's the correct heat group class.
        Dim oldReg As BRUKL_HeatCirc = DirectCast(Me.HeatGroup.RegsObject, BRUKL_HeatCirc)
        Dim newReg As New BRUKL_HeatCirc
        newReg.HeatSource = New BRUKLHeatSource(oldReg.HeatSource.Type)
        newReg.HeatingType = New BRUKLHeatingType(oldReg.HeatingType.Type)
        circ.HeatGroup.RegsObject = newReg
        Return circ
    End Function

    Public Overrides Sub Serialise(node As XmlWrapper)
        ' The base class writes or reads the shared members; only Port2 is added here, and on read
        ' it fills Port2Field directly.
        MyBase.Serialise(node)
        node.Serialise(Of compPort)("Port2", Port2Field)
    End Sub
End Class

Public Class ccircAbs
    Inherits BaseCircuit

    ''' <summary>
    ''' Default components are created with this circuit as their parent, so a new circuit already
    ''' has a chiller, backup chiller and pump but no cooling group.
    ''' </summary>
    Private ChillerField As compAbsChiller = New compAbsChiller(Me)
    Private BackupChillerField As compChiller = New compChiller(Me)
    Private PumpField As compPump = New compPump(Me)
    Private CoolGroupField As CoolGroup = Nothing

    Public Sub New(parent As BaseCircuit)
        MyBase.New(parent)
        Name = RM.GetString("LBL_NewCoolCircuit")
    End Sub

    Public Overrides ReadOnly Property Type As CircuitType
        Get
            Return CircuitType.C_Abs
        End Get
    End Property

    ''' <summary>
    ''' A circuit nested under a parent reports the parent's component collection instead of its
    ''' own.
    ''' </summary>
    Public Overrides ReadOnly Property Components As System.Collections.ObjectModel.Collection(Of compBase)
        Get
            If Parent IsNot Nothing Then
                Return Parent.Components
            Else
                Return MyBase.Components
            End If
        End Get
    End Property

    ''' <summary>
    ''' A nested circuit delegates clearing to its parent. A top-level circuit breaks the group's
    ''' back-link, removes the group from the plant room's list if present, and then drops its own
    ''' reference.
    ''' </summary>
    Public Overrides Sub Clear()
        If Parent IsNot Nothing Then
            Parent.Clear()
        Else
            If CoolGroup IsNot Nothing Then
                CoolGroup.Circuit = Nothing
                If PlantRoom.CoolGroups.Contains(CoolGroup) Then
                    PlantRoom.CoolGroups.Remove(CoolGroup)
                End If
            End If

            CoolGroup = Nothing
        End If
    End Sub

    <Browsable(False)>
    Public Overrides ReadOnly Property GroupTypes As Integer
        Get
            Return GroupType.Cooling
        End Get
    End Property

    ''' <summary>
    ''' The cooling pump peak depends on length: for a length of 100, the group drop is 42, so the
    ''' peak is (42 + 25) / 0.712 ≈ 94.1.
    ''' </summary>
    Public Overrides Property CircuitLength As Double
        Get
            Return MyBase.CircuitLength
        End Get
        Set(value As Double)
            MyBase.CircuitLength = value

            ' Set design pressure drop for circuit too and reapply peak pressures for pumps.
            CoolGroup.DesignPressureDrop = 17 + CircuitLength / 4

            Chiller.RightPort.PressureDrop = 25
            Pump.PeakPressure = (CoolGroup.DesignPressureDrop + Chiller.RightPort.PressureDrop) / 0.712
        End Set
    End Property

    <OurCategory("LBL_Circuit"), OurDisplayName("LBL_ChillerCircuitLength")> _
    Public Property CircuitLengthConv() As String
        Get
            Return converter.GetStringByValue(CircuitLength, 12, 0)
        End Get
        Set(ByVal Value As String)
            Dim d As Double = converter.GetValueByString(Value, 12)
            CircuitLength = d
        End Set
    End Property

    <OurCategory("LBL_Components"), OurDisplayName("LBL_AbsorptionChiller")>
    Public Property Chiller As compAbsChiller
        Get
            Return ChillerField
        End Get
        Set(value As compAbsChiller)
            ChillerField = value
        End Set
    End Property

    <OurCategory("LBL_Components"), OurDisplayName("LBL_BackupChiller")> _
    Public Property BackupChiller As compChiller
        Get
            Return BackupChillerField
        End Get
        Set(value As compChiller)
            BackupChillerField = value
        End Set
    End Property

    <OurCategory("LBL_Components"), OurDisplayName("LBL_Pump")> _
    Public Property Pump As compPump
        Get
            Return PumpField
        End Get
        Set(value As compPump)
            PumpField = value
        End Set
    End Property

    <OurCategory("LBL_Components"), OurDisplayName("LBL_CoolingGroup")> _
    Public Property CoolGroup As CoolGroup
        Get
            Return CoolGroupField
        End Get
        Set(value As CoolGroup)
            CoolGroupField = value
        End Set
    End Property

    Public Overrides Sub Export(plnt As TPD.PlantRoom, offset As Point)
        Dim tpdChiller As TPD.AbsorptionChiller = DirectCast(Me.Chiller.Export(plnt, True), TPD.AbsorptionChiller)
        Dim tpdBackupChiller As TPD.MultiChiller = DirectCast(Me.BackupChiller.Export(plnt, True), TPD.MultiChiller)
        ' Both chillers are set to fixed duty sizing on export; the cooling group must already
        ' have its TPDObject.
        tpdChiller.Duty.Method = TPD.tpdSizeMethod.tpdSizeFixed
        tpdBackupChiller.Duty.Method = TPD.tpdSizeMethod.tpdSizeFixed
        Dim cg As TPD.CoolingGroup = DirectCast(CoolGroup.TPDObject, TPD.CoolingGroup)
        Dim tpdPump As TPD.Pump = DirectCast(Me.Pump.Export(plnt, True), TPD.Pump)
        ' Set component positions.
        tpdChiller.SetPosition(offset.X + 130, offset.Y + 310)
        tpdBackupChiller.SetPosition(offset.X + 230, offset.Y + 310)
        tpdPump.SetPosition(offset.X + 90, offset.Y + 370)
        cg.SetPosition(offset.X + 30, offset.Y + 460)
        tpdChiller.SetDirection(TPD.tpdDirection.tpdDown)
        tpdBackupChiller.SetDirection(TPD.tpdDirection.tpdDown)
        cg.SetDirection(TPD.tpdDirection.tpdDown)
        ' Connect pump to chiller to cooling group.
        plnt.AddPipe(tpdPump, 1, tpdChiller, 2)
        plnt.AddPipe(tpdChiller, 2, tpdBackupChiller, 1)
        plnt.AddPipe(tpdBackupChiller, 1, cg, 1)
        plnt.AddPipe(cg, 1, tpdPump, 1)
    End Sub

    ' Must override the Clone function as this class is here purely for the XML file to contain the correct
    ' Circuit Type.
    Public Overrides Function Clone(parent As BaseCircuit, srcs As Dictionary(Of IFuelSource, IFuelSource), renews As Dictionary(Of Renewable, Renewable), grps As Dictionary(Of BaseGroup, BaseGroup)) As BaseCircuit
        Dim circ As New ccircAbs(parent)
        circ.BRUKL_HVACMonitoring = Me.BRUKL_HVACMonitoring
        circ.Name = Me.Name
        ' The lookup requires the cooling group to be cloned into the map first; the length is set
        ' after the components because its setter touches the group, chiller and pump.
        circ.CoolGroup = grps(Me.CoolGroup)
        circ.Chiller = Me.Chiller.Clone(circ, srcs, Nothing)
        circ.BackupChiller = Me.BackupChiller.Clone(circ, srcs, Nothing)
        circ.Pump = Me.Pump.Clone(circ, srcs, Nothing)
        circ.CircuitLength = Me.CircuitLength
        ' Override BRUKL regs link so that it's the correct cooling group class.
        Dim oldReg As BRUKL_CoolCirc = DirectCast(Me.CoolGroup.RegsObject, BRUKL_CoolCirc)
        Dim newReg As New BRUKL_CoolCirc
        newReg.CoolingType = New BRUKLCoolingType(oldReg.CoolingType.Type)
        circ.CoolGroup.RegsObject = newReg
        Return circ
    End Function

    ''' <summary>
    ''' Used as the callback for index-based deserialisation; it writes the field directly and does
    ''' not set the group's back-link.
    ''' </summary>
    Public Sub SetCoolGroup(y As CoolGroup)
        CoolGroupField = y
    End Sub

    Public Overrides Sub Serialise(node As XmlWrapper)
        MyBase.Serialise(node)

        ' Components are passed this circuit as their owner so that reading restores the parent
        ' link.
        node.Serialise(Of compAbsChiller)("Chiller", ChillerField, Me)
        node.Serialise(Of compChiller)("BackupChiller", BackupChillerField, Me)
        node.Serialise(Of compPump)("Pump", PumpField, Me)

        ' The group is stored as its index in the plant room's cooling group list, and on read
        ' SetCoolGroup receives the resolved group.
        node.SerialiseIndex("CoolGroup", PlantRoom.CoolGroups, CoolGroupField, AddressOf SetCoolGroup)

        If node.Type = XmlWrapper.WRType.Read AndAlso CoolGroupField IsNot Nothing Then
            ' The back-link is only set on read, and only to a group the index resolved.
            CoolGroupField.Circuit = Me
        End If
    End Sub
End Class

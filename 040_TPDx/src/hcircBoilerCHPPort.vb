' Models a heating circuit in which a boiler loop and a CHP loop meet at a plant heat exchanger,
' and exports it as TPD plant room objects. The CHP loop also passes through a port on another
' component, in an order chosen by Priority. Setting CircuitLength derives pressure drops and pump
' peak pressures for both loops, so the heat group and Port must be assigned before it is set.
' Clone remaps the group through a dictionary and clones the other parts. Serialise saves the
' group as an index into the plant room's heat groups.
Imports System.ComponentModel
Imports System.Collections.ObjectModel
Imports TPD

''' <summary>
''' Cascaded CHP unit in series on the return side of the boilers.
''' </summary>
Public Class hcircBoilerCHPPort
    Inherits BaseCircuit

    Private HeatGroupField As New HeatGroup
    Private BoilerField As New compBoiler
    Private BoilerPumpField As New compPump
    Private ExchangerField As New compPlantExchanger
    Private CHPField As New compCHP
    Private CHPPumpField As New compPump
    ''' <summary>
    ''' Unlike the other parts, the port starts as Nothing. CircuitLength and Export both
    ''' dereference it, and Export also needs its Parent.
    ''' </summary>
    Private PortField As compPort = Nothing
    ''' <summary>
    ''' Held as an Integer defaulting to 0 and exposed as PriorityType by the Priority property.
    ''' </summary>
    Private PriorityField As Integer = 0
    Dim rm As System.Resources.ResourceManager = My.Resources.ResourceManager

    Sub New()
        Init()
    End Sub
    Private Sub Init()
        Name = rm.GetString("LBL_NewHeatingCircuit")
    End Sub

    ''' <summary>
    ''' With a parent set, callers get the parent's component list instead of this circuit's own.
    ''' </summary>
    Public Overrides ReadOnly Property Components() As System.Collections.ObjectModel.Collection(Of compBase)
        Get
            If Not Parent Is Nothing Then
                Return Parent.Components
            Else
                Return MyBase.Components
            End If
        End Get
    End Property

    <OurCategory("LBL_Circuit"), OurDisplayName("LBL_Priority")> _
    Public Property Priority() As tpdxEnums.PriorityType
        Get
            Return PriorityField
        End Get
        Set(ByVal value As tpdxEnums.PriorityType)
            PriorityField = value
        End Set
    End Property

    Public Overrides ReadOnly Property Type() As tpdxEnums.CircuitType
        Get
            Return tpdxEnums.CircuitType.H_BoilerCHPPort
        End Get
    End Property

    ''' <summary>
    ''' With a parent, clearing is delegated and this circuit's group is untouched. Otherwise the
    ''' group's back link is cut and the group is removed from the plant room's heat groups if it is
    ''' listed there.
    ''' </summary>
    Public Overrides Sub Clear()
        If Not Parent Is Nothing Then
            Parent.Clear()
        Else
            If Not HeatGroup Is Nothing Then
                HeatGroup.Circuit = Nothing
                If TheProject.Plantroom.HeatGroups.Contains(HeatGroup) Then _
                    TheProject.Plantroom.HeatGroups.Remove(HeatGroup)
            End If
            HeatGroup = Nothing
        End If
    End Sub

    <Browsable(False)> _
    Public Overrides ReadOnly Property GroupTypes() As Integer
        Get
            Return 1
        End Get
    End Property

    ''' <summary>
    ''' Hidden from the property grid. The length is edited through CircuitLengthConv, whose setter
    ''' lands here and recomputes both loops.
    ''' </summary>
    <Browsable(False)> _
    Overrides Property CircuitLength() As Double
        Get
            Return MyBase.CircuitLength
        End Get
        Set(ByVal value As Double)
            MyBase.CircuitLength = value

            ' Example for the boiler loop: a length of 80 gives 17 + 80 / 4 = 37, so the boiler
            ' pump peak is (25 + 25 + 37) / 0.712, about 122.2.
            HeatGroup.DesignPressureDrop = 17 + (CircuitLength / 4)

            Boiler.DesignPressureDrop = 25
            HeatExchanger.LeftPort.PressureDrop = 25
            BoilerPump.PeakPressure = (Boiler.DesignPressureDrop + HeatExchanger.LeftPort.PressureDrop + HeatGroup.DesignPressureDrop) / 0.712

            ' The CHP loop ignores length; its three fixed drops give (25 + 25 + 25) / 0.712,
            ' about 105.3, for the CHP pump.
            CHP.DesignPressureDrop = 25
            HeatExchanger.RightPort.PressureDrop = 25
            Port.PressureDrop = 25
            CHPPump.PeakPressure = (CHP.DesignPressureDrop + HeatExchanger.RightPort.PressureDrop + Port.PressureDrop) / 0.712
        End Set
    End Property

    ''' <summary>
    ''' String view of CircuitLength converted through Converter in both directions. Setting it runs
    ''' the CircuitLength setter, so every pressure there is recalculated.
    ''' </summary>
    <OurCategory("LBL_Circuit"), OurDisplayName("LBL_BoilerCircuitLength")> _
    Public Property CircuitLengthConv() As String
        Get
            Return Converter.GetStringByValue(CircuitLength, 12, 0, -1)
        End Get
        Set(ByVal value As String)
            Dim dd As Double = Converter.GetValueByString(value, 12, -1, 0)
            CircuitLength = dd
        End Set
    End Property

    <OurCategory("LBL_Components"), OurDisplayName("LBL_HeatingGroup")> _
        Public Property HeatGroup() As HeatGroup
        Get
            Return HeatGroupField
        End Get
        Set(ByVal value As HeatGroup)
            HeatGroupField = value
        End Set
    End Property

    <OurCategory("LBL_Components"), OurDisplayName("LBL_BoilerPump")> _
Public Property BoilerPump() As compPump
        Get
            Return BoilerPumpField
        End Get
        Set(ByVal value As compPump)
            BoilerPumpField = value
        End Set
    End Property

    <OurCategory("LBL_Components"), OurDisplayName("LBL_Boiler")> _
    Public Property Boiler() As compBoiler
        Get
            Return BoilerField
        End Get
        Set(ByVal value As compBoiler)
            BoilerField = value
        End Set
    End Property

    <OurCategory("LBL_Components"), OurDisplayName("LBL_HeatExchanger")> _
    Public Property HeatExchanger() As compPlantExchanger
        Get
            Return ExchangerField
        End Get
        Set(ByVal value As compPlantExchanger)
            ExchangerField = value
        End Set
    End Property

    <OurCategory("LBL_Components"), OurDisplayName("LBL_CHP")> _
Public Overridable Property CHP() As compCHP
        Get
            Return CHPField
        End Get
        Set(ByVal value As compCHP)
            CHPField = value
        End Set
    End Property

    <OurCategory("LBL_Components"), OurDisplayName("LBL_CHPPump")> _
    Public Property CHPPump() As compPump
        Get
            Return CHPPumpField
        End Get
        Set(ByVal value As compPump)
            CHPPumpField = value
        End Set
    End Property

    <OurCategory("LBL_Components")> _
    Public Property Port() As compPort
        Get
            Return PortField
        End Get
        Set(ByVal value As compPort)
            PortField = value
        End Set
    End Property


    ''' <summary>
    ''' The group's existing TPDObject is used rather than exported here. The CHP loop is piped
    ''' through the TPD object of the port's parent, so Port and its Parent must be set. The boiler
    ''' loop is laid out from offset.Y to offset.Y + 80 and the CHP loop from offset.Y + 160 to
    ''' offset.Y + 230.
    ''' </summary>
    Public Overrides Sub Export(ByVal plnt As TPD.PlantRoom, ByVal offset As System.Drawing.Point)
        Dim hg As TPD.HeatingGroup = HeatGroup.TPDObject
        Dim pp As TPD.Pump = BoilerPump.Export(plnt, True)
        Dim bo As TPD.MultiBoiler = Boiler.Export(plnt, True)
        bo.Duty.Method = tpdSizeMethod.tpdSizeAsRecorded

        Dim hx As TPD.HeatExchanger = HeatExchanger.Export(plnt, True)
        Dim cp As TPD.Pump = CHPPump.Export(plnt, True)
        Dim chpUnit As TPD.CHP = CHP.Export(plnt, True)

        'Connect to the port before the CHP
        Dim prt As TPD.PlantComponent
        prt = Port.Parent.TPDObject

        hg.SetPosition(offset.X + 130, offset.Y)
        pp.SetPosition(offset.X + 90, offset.Y + 70)
        bo.SetPosition(offset.X, offset.Y + 80)
        hx.SetPosition(offset.X + 130, offset.Y + 160)
        cp.SetPosition(offset.X + 90, offset.Y + 220)
        chpUnit.SetPosition(offset.X, offset.Y + 230)

        'Connect all components
        hg.SetDirection(tpdDirection.tpdDown) 'To account for pipe re-routing
        hx.SetDirection(tpdDirection.tpdRight) 'Export.vb does not have this connection causing the exchanger flow arrow to be on the CHP loop
        ' Boiler loop: group, exchanger port 1, boiler, boiler pump, and back to the group.
        plnt.AddPipe(hg, 1, hx, 1)
        plnt.AddPipe(hx, 1, bo, 1)
        plnt.AddPipe(bo, 1, pp, 1)
        plnt.AddPipe(pp, 1, hg, 1)

        ' Only Heating and DHW add pipes; any other Priority value leaves the CHP loop unpiped.
        Select Case Priority
            Case tpdxEnums.PriorityType.Heating 'Wire to heating first
                ' With heating priority the port is met on Port.PortNumber, before the CHP. With DHW
                ' priority it is met on Port.PortNumber, after the CHP pump.
                plnt.AddPipe(hx, 2, prt, Port.PortNumber)
                plnt.AddPipe(prt, Port.PortNumber, chpUnit, 1)
                plnt.AddPipe(chpUnit, 1, cp, 1)
                plnt.AddPipe(cp, 1, hx, 2)

            Case tpdxEnums.PriorityType.DHW 'Wire DHW first
                plnt.AddPipe(hx, 2, chpUnit, 1)
                plnt.AddPipe(chpUnit, 1, cp, 1)
                plnt.AddPipe(cp, 1, prt, Port.PortNumber)
                plnt.AddPipe(prt, Port.PortNumber, hx, 2)
        End Select
    End Sub

    Public Overrides Function Clone(ByVal srcs As System.Collections.Generic.Dictionary(Of FuelSource, FuelSource), _
                                    ByVal renews As System.Collections.Generic.Dictionary(Of Renewable, Renewable), _
                                    ByVal grps As System.Collections.Generic.Dictionary(Of BaseGroup, BaseGroup)) As BaseCircuit
        ' Initialiser members are assigned in the order written, so CircuitLength comes after the
        ' remapped group and the cloned Port that its setter dereferences. grps must hold this
        ' circuit's group or the lookup throws KeyNotFoundException.
        Dim nc As New hcircBoilerCHPPort With {.BRUKL_HVACMonitoring = BRUKL_HVACMonitoring, .Name = Name, _
                                               .Priority = Priority, _
                                               .HeatGroup = grps(Me.HeatGroup), _
                                               .Boiler = Boiler.Clone(Nothing, srcs, Nothing, Nothing), _
                                               .BoilerPump = BoilerPump.Clone(Nothing, srcs, Nothing, Nothing), _
                                               .HeatExchanger = HeatExchanger.Clone(Nothing, srcs, Nothing, Nothing), _
                                               .CHPPump = CHPPump.Clone(Nothing, srcs, Nothing, Nothing), _
                                               .CHP = CHP.Clone(Nothing, srcs, Nothing, Nothing), _
                                               .Port = Port.Clone, _
                                               .CircuitLength = Me.CircuitLength}

        ' The mapped group receives a new regulations object, with only the heat source and
        ' heating type copied by type from this circuit's group.
        Dim hc1 As BRUKL_HeatCirc = Me.HeatGroup.RegsObject
        Dim hc2 As New BRUKL_HeatCirc
        hc2.HeatSource = New BRUKLHeatSource(hc1.HeatSource.Type)
        hc2.HeatingType = New BRUKLHeatingType(hc1.HeatingType.Type)
        nc.HeatGroup.RegsObject = hc2
        Return nc
    End Function

    Public Overrides Function RetrieveResults(ByVal doc As TPD.TPDDoc) As System.Collections.ObjectModel.Collection(Of ResultContainer)
        ' Results come from the parent when one is set.
        If Not Parent Is Nothing Then Return Parent.RetrieveResults(doc)
        Return MyBase.RetrieveResults(doc)
    End Function

    ''' <summary>
    ''' Callback through which SerialiseIndex assigns the group resolved from its stored index,
    ''' bypassing the property setter.
    ''' </summary>
    Public Sub SetGroup(ByVal y As HeatGroup)
        HeatGroupField = y
    End Sub

    Public Overrides Sub Serialise(ByVal node As XmlWrapper)
        MyBase.Serialise(node)
        ' The stored index is resolved against the plant room's heat groups, so that list must be
        ' loaded before this circuit is read.
        node.SerialiseIndex(Of HeatGroup)("HeatGroup", TheProject.Plantroom.HeatGroups, HeatGroupField, AddressOf SetGroup)
        node.Serialise(Of compBoiler)("Boiler", BoilerField)
        node.Serialise(Of compPump)("BoilerPump", BoilerPumpField)
        node.Serialise(Of compPlantExchanger)("Exchanger", ExchangerField)
        node.Serialise(Of compCHP)("CHP", CHPField)
        node.Serialise(Of compPump)("CHPPump", CHPPumpField)
        node.Serialise(Of compPort)("Port", PortField)
        node.Serialise("Priority", PriorityField)

        ' The group's back link to this circuit is not stored, so it is restored after reading a group.
        If node.Type = XmlWrapper.WRType.Read AndAlso HeatGroupField IsNot Nothing Then
            HeatGroupField.Circuit = Me
        End If
    End Sub
End Class

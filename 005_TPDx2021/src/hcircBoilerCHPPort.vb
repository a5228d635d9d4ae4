' Models a heating circuit with two loops joined by a plant exchanger: a boiler loop with its pump
' serving a heating group, and a CHP loop with its pump that passes through a connection port.
' Setting CircuitLength derives every design pressure drop and both pump peak pressures, so the
' heating group, the components and Port must all exist first. Export pipes the boiler loop
' unconditionally and routes the CHP loop through the port's parent component in the order that
' Priority selects. A circuit that has a parent hands Components, Clear, results and property
' transfer to that parent. Clone, Serialise and the property-transfer pair copy state in both
' directions.
Imports System.ComponentModel

Public Class hcircBoilerCHPPort
    Inherits BaseCircuit

    Private HeatGroupField As New HeatGroup(Me)
    Private BoilerField As New compBoiler(Me)
    Private BoilerPumpField As New compPump(Me)
    Private ExchangerField As New compPlantExchanger(Me)
    Private CHPField As New compCHP(Me)
    Private CHPPumpField As New compPump(Me)
    ''' <summary>
    ''' Unlike the other components it starts as Nothing; the CircuitLength setter, Export and Clone
    ''' all dereference Port, so it must be assigned before any of them runs.
    ''' </summary>
    Private PortField As compPort = Nothing
    ''' <summary>
    ''' Stored as an Integer but exposed as tpdxEnums.PriorityType; the default 0 is serialised as
    ''' that raw number, and Export adds CHP-loop pipes only for the Heating and DHW cases.
    ''' </summary>
    Private PriorityField As Integer = 0


    ''' <summary>
    ''' Intitialisation
    ''' </summary>
    ''' <param name="parent"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal parent As BaseCircuit)
        MyBase.New(parent)
        ' Init only sets the default name; the components are created by the field initialisers
        ' before this body runs.
        Me.Init()
    End Sub

    ''' <summary>
    ''' Internal Initialisation
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Init()
        Name = RM.GetString("LBL_NewHeatingCircuit")
    End Sub

    ''' <summary>
    ''' Get the components that are part of the same heating circuit in this group
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides ReadOnly Property Components() As System.Collections.ObjectModel.Collection(Of compBase)
        Get
            ' A nested circuit returns its parent's collection, so both circuits share one
            ' component list.
            If Not Parent Is Nothing Then Return Parent.Components
            Return MyBase.Components
        End Get
    End Property

    ''' <summary>
    ''' Gets/Sets the Priority
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <OurCategory("LBL_Circuit")> _
    <OurDisplayName("LBL_Priority")> _
    Public Property Priority() As tpdxEnums.PriorityType
        Get
            Return PriorityField
        End Get
        Set(ByVal Value As tpdxEnums.PriorityType)
            PriorityField = Value
        End Set
    End Property

    ''' <summary>
    ''' Get the string describing the circuit
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides ReadOnly Property Type() As tpdxEnums.CircuitType
        Get
            Return tpdxEnums.CircuitType.H_BoilerCHPPort
        End Get
    End Property

    ''' <summary>
    ''' Clear Connections
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub Clear()
        ' With a parent, clearing is handed over completely and this circuit's heat group is left
        ' as it is.
        If Not Parent Is Nothing Then
            Parent.Clear()
        Else
            If Not Me.HeatGroup Is Nothing Then
                Me.HeatGroup.Circuit = Nothing
                ' The Contains check makes a second clear, or a group already removed elsewhere, a
                ' no-op instead of a failed removal.
                If PlantRoom.HeatGroups.Contains(Me.HeatGroup) Then PlantRoom.HeatGroups.Remove(Me.HeatGroup)
            End If
            Me.HeatGroup = Nothing
        End If
    End Sub

    ''' <summary>
    ''' What group types do we need for the circuit: Heating
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Browsable(False)> _
    Public Overrides ReadOnly Property GroupTypes() As Integer
        Get
            ' Always yields 1; dcircBoilerExch yields 4 through the same pattern.
            Dim typ As Integer = 0
            typ += 1
            Return typ
        End Get
    End Property

    ''' <summary>
    ''' Gets/Sets the circuit length
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Browsable(False)> _
    Public Overrides Property CircuitLength() As Double
        Get
            Return MyBase.CircuitLength
        End Get
        Set(ByVal Value As Double)
            MyBase.CircuitLength = Value

            ' Worked example: a length of 100 gives 17 + 100 / 4 = 42, the only drop that depends
            ' on the length.
            HeatGroup.DesignPressureDrop = 17 + CircuitLength / 4

            ' Set design pressure drops for boiler and CHP chain
            Boiler.DesignPressureDrop = 25
            HeatExchanger.LeftPort.PressureDrop = 25
            ' Continuing the example: (25 + 25 + 42) / 0.712 = 92 / 0.712 ≈ 129.21 for the boiler
            ' pump.
            BoilerPump.PeakPressure = (Boiler.DesignPressureDrop + HeatExchanger.LeftPort.PressureDrop + HeatGroup.DesignPressureDrop) / 0.712

            CHP.DesignPressureDrop = 25
            HeatExchanger.RightPort.PressureDrop = 25
            Port.PressureDrop = 25
            ' Every term here is fixed at 25, so the CHP pump always gets 75 / 0.712 ≈ 105.34
            ' whatever the length; this line throws if Port is still Nothing.
            CHPPump.PeakPressure = (CHP.DesignPressureDrop + HeatExchanger.RightPort.PressureDrop + Port.PressureDrop) / 0.712
        End Set
    End Property

    <OurCategory("LBL_Circuit")> _
<OurDisplayName("LBL_BoilerCircuitLength")> _
    Public Property CircuitLengthConv() As String
        Get
            ' The string form shown in the property grid; both directions go through Converter
            ' with the fixed arguments shown.
            Return Converter.GetStringByValue(CircuitLength, 12, 0, -1)
        End Get
        Set(ByVal Value As String)
            Dim cl As Double = Converter.GetValueByString(Value, 12, -1, 0)
            ' Assigning through CircuitLength rather than the base value makes an edit in the grid
            ' recompute all derived pressure drops.
            CircuitLength = cl
        End Set
    End Property

    ''' <summary>
    ''' Gets/Sets the heating group
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <OurCategory("LBL_Components")> _
    <OurDisplayName("LBL_HeatingGroup")> _
    Public Property HeatGroup() As HeatGroup
        Get
            Return HeatGroupField
        End Get
        Set(ByVal Value As HeatGroup)
            HeatGroupField = Value
        End Set
    End Property

    ''' <summary>
    ''' Gets/Sets the Boiler Pump
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <OurCategory("LBL_Components")> _
<OurDisplayName("LBL_BoilerPump")> _
    Public Property BoilerPump() As compPump
        Get
            Return BoilerPumpField
        End Get
        Set(ByVal Value As compPump)
            BoilerPumpField = Value
        End Set
    End Property

    ''' <summary>
    ''' Gets/Sets the Boiler
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <OurCategory("LBL_Components")> _
<OurDisplayName("LBL_Boiler")> _
    Public Property Boiler() As compBoiler
        Get
            Return BoilerField
        End Get
        Set(ByVal Value As compBoiler)
            BoilerField = Value
        End Set
    End Property

    ''' <summary>
    ''' Gets/Sets the Boiler/CHP Heat Exchanger
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <OurCategory("LBL_Components")> _
<OurDisplayName("LBL_HeatExchanger")> _
    Public Property HeatExchanger() As compPlantExchanger
        Get
            Return ExchangerField
        End Get
        Set(ByVal Value As compPlantExchanger)
            ExchangerField = Value
        End Set
    End Property


    ''' <summary>
    ''' Gets/Sets the CHP
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <OurCategory("LBL_Components")> _
<OurDisplayName("LBL_CHP")> _
    Public Overridable Property CHP() As compCHP
        Get
            Return CHPField
        End Get
        Set(ByVal Value As compCHP)
            CHPField = Value
        End Set
    End Property

    ''' <summary>
    ''' Gets/Sets the CHP Pump
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <OurCategory("LBL_Components")> _
<OurDisplayName("LBL_CHPPump")> _
    Public Property CHPPump() As compPump
        Get
            Return CHPPumpField
        End Get
        Set(ByVal Value As compPump)
            CHPPumpField = Value
        End Set
    End Property

    ''' <summary>
    ''' Gets/Sets the connection Port
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <OurCategory("LBL_Components")> _
    Public Property Port() As compPort
        Get
            Return PortField
        End Get
        Set(ByVal Value As compPort)
            PortField = Value
        End Set
    End Property

#Region "Export"
    ''' <summary>
    ''' Export the circuit into the TPD plant room.
    ''' </summary>
    ''' <param name="plnt"></param>
    ''' <param name="offset"></param>
    ''' <remarks></remarks>
    Public Overrides Sub Export(ByVal plnt As TPD.PlantRoom, ByVal offset As Point)
        ' The heating group is not exported by this method, so its TPDObject must already exist.
        Dim hg As TPD.HeatingGroup = CType(HeatGroup.TPDObject, TPD.HeatingGroup)

        Dim bp As TPD.Pump = CType(BoilerPump.Export(plnt, True), TPD.Pump)
        Dim blr As TPD.MultiBoiler = CType(Boiler.Export(plnt, True), TPD.MultiBoiler)
        blr.Duty.Method = CType(2, TPD.tpdSizeMethod)
        Dim pe As TPD.HeatExchanger = CType(HeatExchanger.Export(plnt, True), TPD.HeatExchanger)
        Dim cp As TPD.Pump = CType(CHPPump.Export(plnt, True), TPD.Pump)
        Dim tpdChp As TPD.CHP = CType(CHP.Export(plnt, True), TPD.CHP)

        ' The port itself gets no plant object; pipes attach to the TPD object of the port's
        ' parent at Port.PortNumber, so that parent must be exported before this circuit.
        Dim prt As TPD.PlantComponent = CType(Port.Parent.TPDObject, TPD.PlantComponent)

        ' With offset (0,0) the heating group sits at (130,0), the boiler at (0,80), the exchanger
        ' at (130,160) and the CHP at (0,230), so the boiler loop lies above the CHP loop.
        hg.SetPosition(offset.X + 130, offset.Y)
        bp.SetPosition(offset.X + 90, offset.Y + 70)
        blr.SetPosition(offset.X, offset.Y + 80)
        pe.SetPosition(offset.X + 130, offset.Y + 160)
        cp.SetPosition(offset.X + 90, offset.Y + 220)
        tpdChp.SetPosition(offset.X, offset.Y + 230)

        hg.SetDirection(CType(3, TPD.tpdDirection))
        pe.SetDirection(CType(2, TPD.tpdDirection))

        ' These four pipes close the boiler loop: heating group → exchanger port 1 → boiler →
        ' boiler pump → heating group.
        plnt.AddPipe(hg, 1, pe, 1) ' Heating Group to Exchanger
        plnt.AddPipe(pe, 1, blr, 1) ' Exchanger to Boiler
        plnt.AddPipe(blr, 1, bp, 1)
        plnt.AddPipe(bp, 1, hg, 1)

        ' Heating priority joins the port on Port.PortNumber between the exchanger and the CHP. DHW
        ' priority places it on Port.PortNumber between the pump and the exchanger. Any other
        ' value adds no CHP loop pipes.
        Select Case Priority
            Case tpdxEnums.PriorityType.Heating
                plnt.AddPipe(pe, 2, prt, Port.PortNumber)
                plnt.AddPipe(prt, Port.PortNumber, tpdChp, 1)
                plnt.AddPipe(tpdChp, 1, cp, 1)
                ' In both cases the CHP loop starts and ends on exchanger port 2, so that port is
                ' the only link between the two loops.
                plnt.AddPipe(cp, 1, pe, 2)

            Case tpdxEnums.PriorityType.DHW
                plnt.AddPipe(pe, 2, tpdChp, 1)
                plnt.AddPipe(tpdChp, 1, cp, 1)
                plnt.AddPipe(cp, 1, prt, Port.PortNumber)
                plnt.AddPipe(prt, Port.PortNumber, pe, 2)
        End Select
    End Sub
#End Region

#Region "Clone"
    ''' <summary>
    ''' Create a deep copy of the circuit.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function Clone(ByVal parent As BaseCircuit, ByVal srcs As Dictionary(Of IFuelSource, IFuelSource), ByVal renews As Dictionary(Of Renewable, Renewable), ByVal grps As Dictionary(Of BaseGroup, BaseGroup)) As BaseCircuit
        Dim res As New hcircBoilerCHPPort(parent)
        res.BRUKL_HVACMonitoring = BRUKL_HVACMonitoring
        res.Name = Name
        res.Priority = Priority
        ' grps must map this circuit's heat group or the indexer throws KeyNotFoundException.
        res.HeatGroup = CType(grps(HeatGroup), HeatGroup)
        res.Boiler = CType(Boiler.Clone(res, srcs, Nothing), compBoiler)
        res.BoilerPump = CType(BoilerPump.Clone(res, srcs, Nothing), compPump)
        res.HeatExchanger = CType(HeatExchanger.Clone(res, srcs, Nothing), compPlantExchanger)
        res.CHPPump = CType(CHPPump.Clone(res, srcs, Nothing), compPump)
        res.CHP = CType(CHP.Clone(res, srcs, Nothing), compCHP)
        ' Port is cloned without an owner, unlike the components, and must not be Nothing here.
        res.Port = Port.Clone()
        ' Kept last because the setter writes into the heat group, the cloned components and Port,
        ' which must all be assigned by now.
        res.CircuitLength = CircuitLength

        ' The regs object must be a BRUKL_HeatCirc; the copy gets fresh heat-source and
        ' heating-type objects built from the old Type values only.
        Dim oldreg As BRUKL_HeatCirc = CType(HeatGroup.RegsObject, BRUKL_HeatCirc)
        Dim newreg As New BRUKL_HeatCirc
        newreg.HeatSource = New BRUKLHeatSource(oldreg.HeatSource.Type)
        newreg.HeatingType = New BRUKLHeatingType(oldreg.HeatingType.Type)
        res.HeatGroup.RegsObject = newreg

        Return res
    End Function
#End Region

    ''' <summary>
    ''' Return the results associated with this circuit
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function RetrieveResults(ByVal doc As TPD.TPDDoc) As System.Collections.ObjectModel.Collection(Of ResultContainer)
        ' Results come from the parent when one is set.
        If Not Parent Is Nothing Then Return Parent.RetrieveResults(doc)
        ' A standalone circuit uses the base implementation.
        Return MyBase.RetrieveResults(doc)
    End Function

    ''' <summary>
    ''' Set the Heating Group
    ''' </summary>
    ''' <param name="y"></param>
    ''' <remarks></remarks>
    Public Sub SetGroup(ByVal y As HeatGroup)
        ' Used as the SerialiseIndex callback; it sets only the field, and Serialise restores the
        ' group's Circuit link afterwards.
        HeatGroupField = y
    End Sub

    ''' <summary>
    ''' Serialise this object.
    ''' </summary>
    ''' <param name="node"></param>
    ''' <remarks></remarks>
    Public Overrides Sub Serialise(ByVal node As XmlWrapper)
        MyBase.Serialise(node)
        ' Here the heat group index comes before the components; read and write share this order,
        ' so it must not change. Port is serialised without an owner argument, and Priority as its
        ' raw Integer.
        node.SerialiseIndex(Of HeatGroup)("HeatGroup", PlantRoom.HeatGroups, HeatGroupField, AddressOf SetGroup)
        node.Serialise("Boiler", BoilerField, Me)
        node.Serialise("BoilerPump", BoilerPumpField, Me)
        node.Serialise("Exchanger", ExchangerField, Me)
        node.Serialise("CHP", CHPField, Me)
        node.Serialise("CHPPump", CHPPumpField, Me)
        node.Serialise("Port", PortField)
        node.Serialise("Priority", PriorityField)
        ' On read, restores the back-reference of a group that was resolved.
        If node.Type = XmlWrapper.WRType.Read AndAlso HeatGroupField IsNot Nothing Then
            HeatGroupField.Circuit = Me
        End If
    End Sub

#Region "Property Transfer"
    Public Overrides Sub ApplyPropertyTransferStorePlant(ByVal ptsp As PropertyTransferStorePlant)
        ' A nested circuit applies the store to its parent and changes nothing on itself.
        If Not Parent Is Nothing Then
            Parent.ApplyPropertyTransferStorePlant(ptsp)
            Exit Sub
        End If

        ' Any exception jumps to the base implementation, but the assignments made before the
        ' failure remain applied.
        Try
            ' Each section is copied only when its Set flag is true, so a store can carry
            ' heating-group data, boiler data, or both.
            If ptsp.HeatingGroupSet Then
                Me.HeatGroup.DistributionEfficiency = ptsp.HeatingGroupDistributionEfficiency
                Me.HeatGroup.DistributionHeatLoss = ptsp.HeatingGroupDistributionLoss
                Me.HeatGroup.UseDistributionHeatLossProfile = ptsp.HeatingGroupUseDistributionHeatLossProfile
            End If

            If ptsp.BoilerSet Then

                Boiler.ControlStrategy = ptsp.BoilerControlStrategy
                Boiler.NewDistrictHeating = ptsp.BoilerNewDistrictHeating
                ' Standard and custom profiles go through their setter methods and are read from
                ' the profiles member of each stored object.
                Boiler.SetBoilerProfiles(ptsp.BoilerProfiles.profiles)
                Boiler.SetCustomBoilerProfiles(ptsp.BoilerCustomProfiles.profiles)

                Boiler.SupplyTempReset = ptsp.BoilerSupplyTempReset
            End If

        Catch ex As Exception
            ' On failure the base class applies the store instead.
            DBGMSG("Something went wrong")

            MyBase.ApplyPropertyTransferStorePlant(ptsp)


        End Try

    End Sub

    Public Overrides Function CreatePropertyTransferStorePlant() As PropertyTransferStorePlant
        ' A nested circuit returns its parent's store.
        If Not Parent Is Nothing Then
            Return Parent.CreatePropertyTransferStorePlant()
        End If

        Dim ptsp As New PropertyTransferStorePlant

        Try
            ' Get existing heating group and boiler properties
            ptsp.HeatingGroupSet = True
            ptsp.HeatingGroupUseDistributionHeatLossProfile = Me.HeatGroup.UseDistributionHeatLossProfile
            ptsp.HeatingGroupDistributionLoss = Me.HeatGroup.DistributionHeatLoss
            ptsp.HeatingGroupDistributionEfficiency = Me.HeatGroup.DistributionEfficiency

            ptsp.BoilerSet = True
            ptsp.BoilerControlStrategy = Boiler.ControlStrategy
            ptsp.BoilerNewDistrictHeating = Boiler.NewDistrictHeating
            ptsp.BoilerProfiles = New compBoiler.BoilerProfilesObject(Boiler.Profiles)
            ' Built after BoilerProfiles because it takes its Project from that object; swapping
            ' the two lines would dereference Nothing.
            ptsp.BoilerCustomProfiles = New compBoiler.BoilerProfilesObject(ptsp.BoilerProfiles.Project, Boiler.CustomBoilerProfiles)

            ptsp.BoilerSupplyTempReset = Boiler.SupplyTempReset

            Return ptsp

        Catch ex As Exception
            DBGMSG("Something went wrong")

            ' Any failure while reading the group or the boiler returns the base class's store in
            ' place of the partly filled one.
            Return MyBase.CreatePropertyTransferStorePlant()
        End Try

    End Function
#End Region

End Class

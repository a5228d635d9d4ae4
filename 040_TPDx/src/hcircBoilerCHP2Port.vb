' Models a heating circuit with a boiler loop and a CHP loop that meet at a plant heat exchanger,
' adding a second external port to the single-port base circuit. Setting the circuit length fixes
' the component pressure drops and derives both pump peak pressures, so every component, Port2
' included, must be assigned first. Export positions the exported components and builds the boiler
' loop. It then routes the CHP loop through the exchanger and the two ports in an order chosen by
' Priority. Clone and Serialise extend the base behaviour with the second port.
Imports TPDx.tpdxEnums

Public Class hcircBoilerCHP2Port
    Inherits hcircBoilerCHPPort

    ''' <summary>
    ''' Starts as Nothing; CircuitLength, Export and Clone all dereference it, so a port has to be
    ''' assigned before any of them runs.
    ''' </summary>
    Private Port2Field As compPort = Nothing

    <OurCategory("LBL_Components"), OurDisplayName("LBL_Port2")> _
    Public Property Port2 As compPort
        Get
            Return Port2Field
        End Get
        Set(v As compPort)
            Port2Field = v
        End Set
    End Property

    ''' <summary>
    ''' Re-declares the base priority so it can carry this class's category and display name; reads
    ''' and writes pass straight through to the base.
    ''' </summary>
    <OurCategory("LBL_Circuit"), OurDisplayName("LBL_Priority")> _
    Public Overloads Property Priority As TrigenPriorityType
        Get
            Return MyBase.Priority
        End Get
        Set(v As TrigenPriorityType)
            MyBase.Priority = v
        End Set
    End Property

    Public Overrides ReadOnly Property Type As CircuitType
        Get
            Return CircuitType.H_BoilerCHP2Port
        End Get
    End Property

    ''' <summary>
    ''' Hidden from the property grid; CircuitLengthConv is the visible, converted form.
    ''' </summary>
    <System.ComponentModel.Browsable(False)>
    Public Overrides Property CircuitLength As Double
        Get
            Return MyBase.CircuitLength
        End Get
        Set(v As Double)
            MyBase.CircuitLength = v
            HeatGroup.DesignPressureDrop = 17 + (CircuitLength / 4)
            Boiler.DesignPressureDrop = 25
            HeatExchanger.LeftPort.PressureDrop = 25

            ' For a length of 100 the group drop is 17 + 25 = 42, so the boiler pump peak is (25 +
            ' 25 + 42) / 0.712, about 129.2.
            BoilerPump.PeakPressure = (Boiler.DesignPressureDrop + HeatExchanger.LeftPort.PressureDrop + HeatGroup.DesignPressureDrop) / 0.712

            CHP.DesignPressureDrop = 25
            HeatExchanger.RightPort.PressureDrop = 25

            Port.PressureDrop = 25

            Port2.PressureDrop = 25

            ' The CHP pump sums the CHP, exchanger right port, Port and Port2 drops. At the fixed
            ' values this is 100 / 0.712, about 140.4.
            CHPPump.PeakPressure = (CHP.DesignPressureDrop + HeatExchanger.RightPort.PressureDrop + Port.PressureDrop + Port2.PressureDrop) / 0.712
        End Set
    End Property

    <OurCategory("LBL_Circuit"), OurDisplayName("LBL_BoilerCircuitLength")> _
    Public Property CircuitLengthConv As String
        Get
            Return Converter.GetStringByValue(CircuitLength, 12, 0, -1)
        End Get
        Set(v As String)
            ' The text passes through CircuitLength, so all pressure values are recalculated.
            Dim db As Double = Converter.GetValueByString(v, 12, -1, 0)
            CircuitLength = db
        End Set
    End Property

    <OurCategory("LBL_Components")> _
    Public Overrides Property CHP As compCHP
        Get
            ' Each read forces the CHP's group type to Heating, so a CHP assigned with another
            ' type is corrected the first time it is fetched.
            If MyBase.CHP.GroupType <> GroupType.Heating Then MyBase.CHP.GroupType = GroupType.Heating
            Return MyBase.CHP
        End Get
        Set(v As compCHP)
            MyBase.CHP = v
        End Set
    End Property

    Overrides Sub Export(plnt As TPD.PlantRoom, offset As System.Drawing.Point)

        ' The heat group and the ports' parent components are not exported here; their existing
        ' TPDObjects are used.
        Dim hg = CType(HeatGroup.TPDObject, TPD.HeatingGroup)
        Dim bp = CType(BoilerPump.Export(plnt, True), TPD.Pump)
        Dim b = CType(Boiler.Export(plnt, True), TPD.MultiBoiler)
        b.Duty.Method = TPD.tpdSizeMethod.ccSpecified
        Dim hex = CType(HeatExchanger.Export(plnt, True), TPD.HeatExchanger)
        Dim p = CType(CHPPump.Export(plnt, True), TPD.Pump)
        Dim chpObj = CType(CHP.Export(plnt, True), TPD.CHP)

        Dim portComp = CType(Port.Parent.TPDObject, TPD.PlantComponent)
        ' Port pipes into its parent at Port.PortNumber, while Port2 always joins its parent at
        ' connection 1.
        Dim port2Comp = CType(Port2.Parent.TPDObject, TPD.PlantComponent)

        hg.SetPosition(offset.X + 130, offset.Y)
        bp.SetPosition(offset.X + 90, offset.Y + 70)

        b.SetPosition(offset.X, offset.Y + 80)

        hex.SetPosition(offset.X + 130, offset.Y + 160)

        p.SetPosition(offset.X + 90, offset.Y + 220)
        chpObj.SetPosition(offset.X, offset.Y + 230)

        hg.SetDirection(TPD.tpdDirection.tpdRight)
        hex.SetDirection(TPD.tpdDirection.tpdLeft)

        ' The boiler loop runs from the group to exchanger side 1, then through the boiler and
        ' boiler pump and back to the group.
        plnt.AddPipe(hg, 1, hex, 1)
        plnt.AddPipe(hex, 1, b, 1)
        plnt.AddPipe(b, 1, bp, 1)
        plnt.AddPipe(bp, 1, hg, 1)

        plnt.AddPipe(chpObj, 1, p, 1)

        ' Each case pipes the CHP pump through exchanger side 2, Port and Port2 once each and back
        ' to the CHP. The order follows the enum name, with Port2 in the Cooling place, the
        ' exchanger in Heating and Port in DHW. For CoolingHeatingDHW the path is pump, Port2,
        ' exchanger, Port, CHP.
        Select Case Priority
            Case TrigenPriorityType.CoolingHeatingDHW
                plnt.AddPipe(p, 1, port2Comp, 1)
                plnt.AddPipe(port2Comp, 1, hex, 2)
                plnt.AddPipe(hex, 2, portComp, Port.PortNumber)
                plnt.AddPipe(portComp, Port.PortNumber, chpObj, 1)
            Case TrigenPriorityType.CoolingDHWHeating
                plnt.AddPipe(p, 1, port2Comp, 1)
                plnt.AddPipe(port2Comp, 1, portComp, Port.PortNumber)
                plnt.AddPipe(portComp, Port.PortNumber, hex, 2)
                plnt.AddPipe(hex, 2, chpObj, 1)
            Case TrigenPriorityType.HeatingCoolingDHW
                plnt.AddPipe(p, 1, hex, 2)
                plnt.AddPipe(hex, 2, port2Comp, 1)
                plnt.AddPipe(port2Comp, 1, portComp, Port.PortNumber)
                plnt.AddPipe(portComp, Port.PortNumber, chpObj, 1)
            Case TrigenPriorityType.HeatingDHWCooling
                plnt.AddPipe(p, 1, hex, 2)
                plnt.AddPipe(hex, 2, portComp, Port.PortNumber)
                plnt.AddPipe(portComp, Port.PortNumber, port2Comp, 1)
                plnt.AddPipe(port2Comp, 1, chpObj, 1)
            Case TrigenPriorityType.DHWCoolingHeating
                plnt.AddPipe(p, 1, portComp, Port.PortNumber)
                plnt.AddPipe(portComp, Port.PortNumber, port2Comp, 1)
                plnt.AddPipe(port2Comp, 1, hex, 2)
                plnt.AddPipe(hex, 2, chpObj, 1)
            Case TrigenPriorityType.DHWHeatingCooling
                plnt.AddPipe(p, 1, portComp, Port.PortNumber)
                plnt.AddPipe(portComp, Port.PortNumber, hex, 2)
                plnt.AddPipe(hex, 2, port2Comp, 1)
                plnt.AddPipe(port2Comp, 1, chpObj, 1)
        End Select

    End Sub

    Public Overrides Function Clone(srcs As Dictionary(Of FuelSource, FuelSource), renews As Dictionary(Of Renewable, Renewable), grps As Dictionary(Of BaseGroup, BaseGroup)) As BaseCircuit
        ' Priority and the components are set ahead of CircuitLength, since the initialiser
        ' assigns in order and the length setter reads them all; a heat group missing from grps
        ' makes the indexer throw.
        Dim c As hcircBoilerCHP2Port = New hcircBoilerCHP2Port() With {
            .BRUKL_HVACMonitoring = BRUKL_HVACMonitoring,
            .Name = Name,
            .Priority = Priority,
            .HeatGroup = CType(grps(HeatGroup), HeatGroup),
            .Boiler = CType(Boiler.Clone(Nothing, srcs, Nothing, Nothing), compBoiler),
            .BoilerPump = CType(BoilerPump.Clone(Nothing, srcs, Nothing, Nothing), compPump),
            .HeatExchanger = CType(HeatExchanger.Clone(Nothing, srcs, Nothing, Nothing), compPlantExchanger),
            .CHPPump = CType(CHPPump.Clone(Nothing, srcs, Nothing, Nothing), compPump),
            .CHP = CType(CHP.Clone(Nothing, srcs, Nothing, Nothing), compCHP),
            .Port = Port.Clone(),
            .Port2 = Port2.Clone(),
            .CircuitLength = CircuitLength
        }

        ' The mapped heat group gets a fresh regulations object that copies only the heat source
        ' and heating type from the source group's.
        Dim m As BRUKL_HeatCirc = CType(HeatGroup.RegsObject, BRUKL_HeatCirc)
        Dim n As New BRUKL_HeatCirc()
        n.HeatSource = New BRUKLHeatSource(m.HeatSource.Type)
        n.HeatingType = New BRUKLHeatingType(m.HeatingType.Type)
        c.HeatGroup.RegsObject = n

        Return c
    End Function

    Public Overrides Sub Serialise(node As XmlWrapper)
        MyBase.Serialise(node)
        ' Only Port2 is added; everything else is left to the base serialiser.
        node.Serialise("Port2", Port2Field)
    End Sub
End Class

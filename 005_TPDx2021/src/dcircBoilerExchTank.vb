' Models a hot water circuit in which a boiler heats an accumulator tank through a plant heat
' exchanger driven by a primary pump, while a secondary pump circulates water from the tank to a
' DHW group. When the circuit has a parent, its component list and Clear are both handed to that
' parent. Setting CircuitLength recomputes pressure drops and pump peak pressures on the
' components and the group, so those objects must already exist; Clone keeps that order. Export
' lays the components out in a TPD plant room and pipes them into primary and secondary loops.
' Serialise writes the components and stores the group as an index into the plant room's DHW
' groups.
Imports BaseClasses
Imports TPD
Imports BaseClasses.tpdxGlobals
Imports System.Windows.Forms
Imports System.ComponentModel

Public Class dcircBoilerExchTank
    Inherits BaseSecondaryCirculationCircuit

    'Components

    ''' <summary>
    ''' The secondary source (boiler) for indirect DHW circuits.  NOT For direct circuits.
    ''' </summary>
    ''' <remarks>This may be either a boiler or a plantroom for a District Heating circuit</remarks>
    Private BoilerField As New compBoiler(Me)

    ''' <summary>
    ''' The CL&CHT heat exchanger for the circuit.
    ''' </summary>
    ''' <remarks>Should be null for a direct DHW circuit</remarks>
    Private ExchangerField As New compPlantExchanger(Me)

    ''' <summary>
    ''' The CL&CHT pump for the circuit.
    ''' </summary>
    ''' <remarks>Should be null for a direct DHW circuit</remarks>
    Private PrimaryPumpField As New compPump(Me)

    ''' <summary>
    ''' The DHW Accumulator tank.
    ''' </summary>
    Public TankField As New compTank(Me)

    ''' <summary>
    ''' The group, or OutputGroup of the circuit
    ''' </summary>
    Private DHWGroupField As DHWGroup = Nothing

    Public Sub New(ByVal parent As BaseCircuit)
        MyBase.New(parent)
        ' The default name follows LCUKBR(): the hot water services label when it returns true,
        ' otherwise the DHW label.
        If LCUKBR() Then Name = RM.GetString("LBL_NewHWSCircuit") Else Name = RM.GetString("LBL_NewDHWCircuit")
    End Sub

    Public Overrides ReadOnly Property Type As CircuitType
        Get
            Return CircuitType.D_BoilerTank
        End Get
    End Property

    Public Overrides ReadOnly Property Components As Collections.ObjectModel.Collection(Of compBase)

        Get
            'make the secondary components shared
            If Parent IsNot Nothing Then Return Parent.Components
            ' Returning the parent's collection makes a child circuit share the parent's
            ' components. Only a circuit with no parent uses its own base collection.
            Return MyBase.Components

        End Get
    End Property

    Public Overrides Sub Clear()

        ' A child circuit passes clearing entirely to its parent. Only a top-level circuit unlinks
        ' and removes its DHW group.
        If Parent IsNot Nothing Then
            Parent.Clear()
        Else
            'then only do stuff for the 1ary
            If DHWGroup IsNot Nothing Then
                ' The group's back-link to this circuit is cut before the plant room drops the
                ' group, so the removed group no longer refers to the circuit.
                DHWGroup.Circuit = Nothing
                PlantRoom.RemoveDHWGroup(DHWGroup)
            End If
            DHWGroup = Nothing
        End If
    End Sub

    <Browsable(False)>
    Public Overrides ReadOnly Property GroupTypes As Integer
        Get
            Return 4
        End Get
    End Property

    <OurCategory("LBL_Circuit"), OurDisplayName("LBL_CircuitLength")>
    Public Overrides Property CircuitLength As Double
        Get
            Return MyBase.CircuitLength
        End Get
        Set(ByVal value As Double)
            MyBase.CircuitLength = value
            ' The setter dereferences DHWGroup, so the group must be assigned first. For example,
            ' a length of 100 gives 17 + 100/4 = 42 for the group's design pressure drop.
            DHWGroup.DesignPressureDrop = 17 + CircuitLength / 4
            Boiler.DesignPressureDrop = 25
            Exchanger.RightPort.PressureDrop = 25
            Tank.DesignPressureDropTank = 25 'this is the pd allowed though the tanks (K from flow sensor to connection)
            ' The primary pump covers the boiler, exchanger and tank drops. With each set to 25,
            ' this gives 75 / 0.712 ≈ 105.3.
            PrimaryPump.PeakPressure = (Boiler.DesignPressureDrop + Exchanger.RightPort.PressureDrop + Tank.DesignPressureDropTank) / 0.712
            ' The secondary pump covers only the group and tank drops. With a length of 100, this
            ' gives (42 + 25) / 0.712 ≈ 94.1.
            SecondaryPump.PeakPressure = (DHWGroup.DesignPressureDrop + Tank.DesignPressureDropTank) / 0.712
        End Set
    End Property
    <OurCategory("LBL_Components")>
    Public Property Exchanger As compPlantExchanger
        Get
            Return ExchangerField
        End Get
        Set(value As compPlantExchanger)
            ExchangerField = value
        End Set
    End Property

    <OurCategory("LBL_Components"), OurDisplayName("LBL_Boiler")>
    Public Property Boiler As compBoiler
        Get
            Return BoilerField
        End Get
        Set(ByVal value As compBoiler)
            BoilerField = value
        End Set
    End Property

    <OurCategory("LBL_Components"), OurDisplayName("LBL_BoilerPump")>
    Public Property PrimaryPump As compPump
        Get
            Return PrimaryPumpField
        End Get
        Set(ByVal value As compPump)
            PrimaryPumpField = value
        End Set
    End Property

    <OurCategory("LBL_Components"), OurDisplayName("LBL_DHWGroupPump")>
    Public Property SecondaryPump As compPump
        Get
            ' There is no separate field for this pump; it reads and writes the base class's
            ' GroupPump.
            Return MyBase.GroupPump
        End Get
        Set(ByVal value As compPump)
            MyBase.GroupPump = value
        End Set
    End Property

    <OurCategory("LBL_Components"), OurDisplayName("LBL_Tank")>
    Public Property Tank As compTank
        Get
            Return TankField
        End Get
        Set(ByVal value As compTank)
            TankField = value
        End Set
    End Property

    <OurCategory("LBL_Components"), OurDisplayName("LBL_DHWGroup")>
    Public Property DHWGroup As DHWGroup
        Get
            Return DHWGroupField
        End Get
        Set(ByVal value As DHWGroup)
            DHWGroupField = value
        End Set
    End Property


    Public Overrides Sub Export(plnt As TPD.PlantRoom, offset As Point)

        Dim ex = Exchanger.Export(plnt, True)
        ' The group is not exported here. Its existing TPD object is placed and piped, so DHWGroup
        ' and its TPDObject must already be set.
        Dim G = DHWGroup.TPDObject
        Dim pmp = PrimaryPump.Export(plnt, True)
        Dim pmp2 = SecondaryPump.Export(plnt, True)
        Dim tnk = Tank.Export(plnt, True)
        Dim blr = Boiler.Export(plnt, True)
        ' The exported boiler is cast to TPD.MultiBoiler, and its duty is sized to its inputs
        ' rather than to a fixed value.
        DirectCast(blr, TPD.MultiBoiler).Duty.Method = tpdSizeMethod.SizeToInputs
        blr.SetPosition(offset.X + 90, offset.Y + 370)

        ex.SetPosition(offset.X + 200, offset.Y + 310)
        pmp.SetPosition(offset.X + 220, offset.Y + 370)
        G.SetPosition(offset.X + 460, offset.Y + 370)
        pmp2.SetPosition(offset.X + 360, offset.Y + 370)
        tnk.SetPosition(offset.X + 300, offset.Y + 370)

        ex.SetDirection(tpdDirection.tpdLeft)
        G.SetDirection(tpdDirection.tpdUp)
        blr.SetDirection(tpdDirection.tpdUp)

        ' These four pipes close the primary loop: tank port 3, exchanger port 2, boiler, primary
        ' pump, then back to tank port 3.
        plnt.AddPipe(tnk, 3, ex, 2)
        plnt.AddPipe(ex, 2, blr, 1)
        plnt.AddPipe(blr, 1, pmp, 1)
        plnt.AddPipe(pmp, 1, tnk, 3)
        ' The secondary path runs from tank port 1 through the secondary pump to the group.
        plnt.AddPipe(tnk, 1, pmp2, 1)
        plnt.AddPipe(pmp2, 1, G, 1)

        ' When LCUKBR() is true, the group's return is piped straight back to tank port 1.
        ' Otherwise, two positioned junctions are added, one piped to tank port 1 and one fed by
        ' the group.
        If LCUKBR() Then
            plnt.AddPipe(G, 1, tnk, 1)
        Else
            Dim junc1 = plnt.AddJunction
            Dim junc2 = plnt.AddJunction
            junc1.SetPosition(offset.X + 340, offset.Y + 500)
            junc2.SetPosition(offset.X + 400, offset.Y + 430)
            junc1.SetDirection(tpdDirection.tpdRight)
            junc2.SetDirection(tpdDirection.tpdDown)

            plnt.AddPipe(junc1, 1, tnk, 1)
            plnt.AddPipe(G, 1, junc2, 1)
        End If


    End Sub

    Public Overrides Function Clone(ByVal parent As BaseCircuit, ByVal srcs As Dictionary(Of IFuelSource, IFuelSource), ByVal renews As Dictionary(Of Renewable, Renewable), ByVal grps As Dictionary(Of BaseGroup, BaseGroup)) As BaseCircuit

        Dim d = New dcircBoilerExchTank(parent)
        d.BRUKL_HVACMonitoring = Me.BRUKL_HVACMonitoring
        d.Name = Me.Name
        ' The grps map must hold the source circuit's group. The dictionary indexer throws if that
        ' key is missing.
        d.DHWGroup = grps(Me.DHWGroup)
        d.Boiler = Me.Boiler.Clone(d, srcs, Nothing)
        d.Exchanger = DirectCast(Me.Exchanger.Clone(d, srcs, Nothing), compPlantExchanger)
        d.PrimaryPump = Me.PrimaryPump.Clone(d, srcs, Nothing)
        d.SecondaryPump = Me.SecondaryPump.Clone(d, srcs, Nothing)
        d.Tank = Me.Tank.Clone(d, srcs, Nothing)

        d.BRUKLGroupPumpPeakPower = Me.BRUKLGroupPumpPeakPower
        d.SecondaryCirculationTimerSwitch = Me.SecondaryCirculationTimerSwitch

        ' InitComponents runs before CircuitLength is assigned, because the length setter writes
        ' pressure drops onto the cloned components and the mapped group.
        d.InitComponents()
        d.CircuitLength = Me.CircuitLength

        ' A fresh BRUKL_DHWCirc is put on the mapped group. Only the DHW type is carried over from
        ' the source group's regs object, so every other regulatory setting starts from its
        ' defaults.
        Dim r = DirectCast(DHWGroup.RegsObject, BRUKL_DHWCirc)
        Dim circ As New BRUKL_DHWCirc
        circ.DHWType = New BRUKLDHWType(r.DHWType.Type)
        d.DHWGroup.RegsObject = circ


        Return d

    End Function

    ''' <summary>
    ''' This is the callback given to SerialiseIndex, so reading a file can assign the group field
    ''' directly.
    ''' </summary>
    Public Sub SetDHWGroup(ByVal y As DHWGroup)
        DHWGroupField = y
    End Sub

    Public Overrides Sub Serialise(node As XmlWrapper)

        MyBase.Serialise(node)

        node.Serialise("Boiler", BoilerField, Me)
        node.Serialise("Exchanger", ExchangerField, Me)
        node.Serialise("PrimaryPump", PrimaryPumpField, Me)
        node.Serialise("Tank", TankField, Me)

        ' The group is written as its position in PlantRoom.DHWGroups rather than as a nested
        ' object. On reading, SetDHWGroup receives the resolved group.
        node.SerialiseIndex("DHWGroup", PlantRoom.DHWGroups, DHWGroupField, AddressOf SetDHWGroup)

        ' The group's Circuit link back to this circuit is set only when node.Type is 0, and
        ' only when a group was read.
        If node.Type = 0 AndAlso DHWGroupField IsNot Nothing Then
            DHWGroupField.Circuit = Me
        End If


    End Sub

End Class

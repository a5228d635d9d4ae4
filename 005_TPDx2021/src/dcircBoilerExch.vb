' Models a domestic hot water circuit in which a boiler and a pump feed a plant exchanger, and
' that exchanger serves a DHW group. Setting CircuitLength derives the design pressure drops and
' the pump's peak pressure from the length. Export turns the components into TPD plant-room
' objects, places them relative to an offset and pipes them into one chain. Clone and Serialise
' rebuild the same structure and relink the DHW group back to this circuit. A circuit that has a
' parent passes Components and Clear on to that parent.
Imports System.ComponentModel

Public Class dcircBoilerExch
    Inherits BaseCircuit

    Private BoilerField As New compBoiler(Me)
    Private ExchangerField As New compPlantExchanger(Me)
    Private PumpField As New compPump(Me)
    ''' <summary>
    ''' Starts as Nothing and is filled through DHWGroup, SetDHWGroup or a serialisation read; the
    ''' CircuitLength setter, Export and Clone dereference it without checking, so a group must be
    ''' assigned before any of them runs.
    ''' </summary>
    Private DHWGroupField As DHWGroup = Nothing


    Public Sub New(ByVal parent As BaseCircuit)
        MyBase.New(parent)
        ' Only the resource key for the default name depends on the LCUKBR result; the rest of
        ' construction is the same.
        If LCUKBR() Then
            Name = RM.GetString("LBL_NewHWSCircuit")
        Else
            Name = RM.GetString("LBL_NewDHWCircuit")
        End If
    End Sub

    Public Overrides ReadOnly Property Type() As tpdxEnums.CircuitType
        Get
            Return tpdxEnums.CircuitType.D_BoilerExch
        End Get
    End Property

    Public Overrides ReadOnly Property Components() As System.Collections.ObjectModel.Collection(Of compBase)
        Get
            ' A nested circuit returns its parent's collection, so components added through either
            ' circuit land in one shared list.
            If Not Parent Is Nothing Then Return Parent.Components
            Return MyBase.Components
        End Get
    End Property

    Public Overrides Sub Clear()
        ' With a parent, the whole clear is handed to the parent and this circuit's own group is
        ' not touched; standalone, the group's back-reference is cut before it is removed from the
        ' plant room.
        If Not Parent Is Nothing Then
            Parent.Clear()
        Else
            If Not Me.DHWGroup Is Nothing Then
                Me.DHWGroup.Circuit = Nothing
                PlantRoom.RemoveDHWGroup(Me.DHWGroup)
            End If
            Me.DHWGroup = Nothing
        End If
    End Sub


    ''' <summary>
    ''' What group types do we need for the circuit: DHW
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>

    <Browsable(False)> _
Public Overrides ReadOnly Property GroupTypes() As Integer
        Get
            ' Always yields 4; hcircBoilerCHPPort yields 1 through the same pattern.
            Dim typ As Integer = 0
            typ += 4
            Return typ
        End Get
    End Property


    ''' <summary>
    ''' Gets/Sets the circuit length
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <OurCategory("LBL_Circuit")> _
    <OurDisplayName("LBL_CircuitLength")> _
    Public Overrides Property CircuitLength() As Double
        Get
            Return MyBase.CircuitLength
        End Get
        Set(ByVal Value As Double)
            MyBase.CircuitLength = Value

            ' Worked example: a length of 100 gives 17 + 100 / 4 = 42.
            DHWGroup.DesignPressureDrop = 17 + CircuitLength / 4

            ' Set design pressure drops for boiler chain
            Boiler.DesignPressureDrop = 25
            Exchanger.RightPort.PressureDrop = 25
            ' Continuing the example: (42 + 25 + 25) / 0.712 = 92 / 0.712 ≈ 129.21.
            Pump.PeakPressure = (DHWGroup.DesignPressureDrop + Boiler.DesignPressureDrop + Exchanger.RightPort.PressureDrop) / 0.712
        End Set
    End Property

    <OurCategory("LBL_Components")> _
    Public Property Exchanger() As compPlantExchanger
        Get
            Return ExchangerField
        End Get
        Set(ByVal Value As compPlantExchanger)
            ExchangerField = Value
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
    ''' Gets/Sets the Pump
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <OurCategory("LBL_Components")> _
<OurDisplayName("LBL_Pump")> _
    Public Property Pump() As compPump
        Get
            Return PumpField
        End Get
        Set(ByVal Value As compPump)
            PumpField = Value
        End Set
    End Property

    ''' <summary>
    ''' Gets/Sets the DHW Group
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <OurCategory("LBL_Components")> _
<OurDisplayName("LBL_DHWGroup")> _
    Public Property DHWGroup() As DHWGroup
        Get
            Return DHWGroupField
        End Get
        Set(ByVal Value As DHWGroup)
            DHWGroupField = Value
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
        ' The two junctions are the open ends of the chain; exchanger, pump and boiler are
        ' exported here, while the DHW group reuses an object that already exists.
        Dim jt As TPD.PlantJunction = plnt.AddJunction()
        Dim jtx As TPD.PlantJunction = plnt.AddJunction()
        Dim pe As TPD.HeatExchanger = CType(Exchanger.Export(plnt, True), TPD.HeatExchanger)
        ' The DHW group is not exported by this method, so its TPDObject must already have been
        ' created or the cast yields Nothing and SetPosition fails.
        Dim dg As TPD.DHWGroup = CType(Me.DHWGroup.TPDObject, TPD.DHWGroup)
        Dim p As TPD.Pump = CType(Pump.Export(plnt, True), TPD.Pump)
        Dim blr As TPD.MultiBoiler = CType(Boiler.Export(plnt, True), TPD.MultiBoiler)
        blr.Duty.Method = CType(2, TPD.tpdSizeMethod)


        ' With offset (0,0) the boiler sits at (130,460), the exchanger above it at (130,310) and
        ' the DHW group to its left at (30,460).
        blr.SetPosition(offset.X + 130, offset.Y + 460)
        pe.SetPosition(offset.X + 130, offset.Y + 310)
        p.SetPosition(offset.X + 90, offset.Y + 370)
        dg.SetPosition(offset.X + 30, offset.Y + 460)
        jt.SetPosition(offset.X + 10, offset.Y + 390)
        jtx.SetPosition(offset.X + 10, offset.Y + 430)

        pe.SetDirection(CType(2, TPD.tpdDirection))
        dg.SetDirection(CType(2, TPD.tpdDirection))
        blr.SetDirection(CType(3, TPD.tpdDirection))
        jtx.SetDirection(CType(1, TPD.tpdDirection))

        ' Flow runs jt → pump → exchanger port 2 → boiler → DHW group → jtx; only the exchanger
        ' uses port 2, every other connection uses port 1.
        plnt.AddPipe(jt, 1, p, 1) ' Central Heating Circuit
        plnt.AddPipe(p, 1, pe, 2)

        plnt.AddPipe(pe, 2, blr, 1) ' Exchanger
        plnt.AddPipe(blr, 1, dg, 1)

        plnt.AddPipe(dg, 1, jtx, 1) ' Cylinder Circuit
    End Sub
#End Region

#Region "Clone"
    ''' <summary>
    ''' Create a deep copy of the circuit.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function Clone(ByVal parent As BaseCircuit, ByVal srcs As Dictionary(Of IFuelSource, IFuelSource), ByVal renews As Dictionary(Of Renewable, Renewable), ByVal grps As Dictionary(Of BaseGroup, BaseGroup)) As BaseCircuit
        Dim res As New dcircBoilerExch(parent)
        res.BRUKL_HVACMonitoring = BRUKL_HVACMonitoring
        res.Name = Name
        ' grps must contain this circuit's group or the indexer throws KeyNotFoundException; the
        ' group and the components are assigned before CircuitLength because its setter writes
        ' into all of them.
        res.DHWGroup = CType(grps(DHWGroup), DHWGroup)
        res.Boiler = CType(Boiler.Clone(res, srcs, Nothing), compBoiler)
        res.Exchanger = CType(Exchanger.Clone(res, srcs, Nothing), compPlantExchanger)
        res.Pump = CType(Pump.Clone(res, srcs, Nothing), compPump)
        ' Kept last so the setter recomputes pressure drops on the freshly cloned boiler,
        ' exchanger and pump.
        res.CircuitLength = CircuitLength

        ' The group's regs object must be a BRUKL_DHWCirc; the copy gets a fresh object that
        ' carries over only the DHW type's Type value.
        Dim oldreg As BRUKL_DHWCirc = CType(DHWGroup.RegsObject, BRUKL_DHWCirc)
        Dim newreg As New BRUKL_DHWCirc
        newreg.DHWType = New BRUKLDHWType(oldreg.DHWType.Type)
        res.DHWGroup.RegsObject = newreg

        Return res
    End Function
#End Region

    ''' <summary>
    ''' Set the DHW Group
    ''' </summary>
    ''' <param name="y"></param>
    ''' <remarks></remarks>
    Public Sub SetDHWGroup(ByVal y As DHWGroup)
        ' Used as the SerialiseIndex callback; it sets only the field, and Serialise restores the
        ' group's Circuit link afterwards.
        DHWGroupField = y
    End Sub

    ''' <summary>
    ''' Serialise this object.
    ''' </summary>
    ''' <param name="node"></param>
    ''' <remarks></remarks>
    Public Overrides Sub Serialise(ByVal node As XmlWrapper)
        ' One method both writes and reads, so the order of the named entries below must stay
        ' fixed for older data to load.
        MyBase.Serialise(node)

        node.Serialise("Boiler", BoilerField, Me)
        node.Serialise("Exchanger", ExchangerField, Me)
        node.Serialise("Pump", PumpField, Me)
        ' The group index is read after the components. On read, the back-reference below is set
        ' only when the index found a group.
        node.SerialiseIndex(Of DHWGroup)("DHWGroup", PlantRoom.DHWGroups, DHWGroupField, AddressOf SetDHWGroup)
        If node.Type = XmlWrapper.WRType.Read AndAlso DHWGroupField IsNot Nothing Then
            DHWGroupField.Circuit = Me
        End If
    End Sub

End Class

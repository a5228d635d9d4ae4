' Models a domestic hot water circuit in which a boiler and a plant heat exchanger are piped in
' one loop with a pump and a DHW group, and exports it as TPD plant room objects. Setting
' CircuitLength derives the group and component pressure drops and the pump's peak pressure, so
' the DHW group must be assigned first. Export lays the objects out from an offset and pipes them
' between two new junctions. Clone remaps the group through a dictionary. Serialise stores the
' group as an index and restores its back link on read.
Imports System.ComponentModel
Imports System.Collections.ObjectModel
Imports TPD

''' <summary>
''' A boiler and exchanger combination variant exclusive to DHW circuits.
''' </summary>
Public Class dcircBoilerExch
    Inherits BaseCircuit

    ''' <summary>
    ''' The components start as new instances, but the group starts as Nothing and is dereferenced
    ''' by both CircuitLength and Export.
    ''' </summary>
    Private BoilerField As New compBoiler
    Private ExchangerField As New compPlantExchanger
    Private PumpField As New compPump
    Private DHWGroupField As DHWGroup = Nothing
    Dim rm As System.Resources.ResourceManager = My.Resources.ResourceManager

    Sub New()
        Name = rm.GetString("LBL_NewDHWCircuit")
    End Sub

    Public Overrides ReadOnly Property Type() As tpdxEnums.CircuitType
        Get
            Return tpdxEnums.CircuitType.D_BoilerExch
        End Get
    End Property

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

    ''' <summary>
    ''' With a parent, clearing is delegated and this circuit's group is untouched. Otherwise the
    ''' group's back link is cut and the group is removed from the plant room's DHW groups if it is
    ''' listed there.
    ''' </summary>
    Public Overrides Sub Clear()
        If Not Parent Is Nothing Then
            Parent.Clear()
        Else
            If Not DHWGroup Is Nothing Then
                DHWGroup.Circuit = Nothing
                If TheProject.Plantroom.DHWGroups.Contains(DHWGroup) Then _
                    TheProject.Plantroom.DHWGroups.Remove(DHWGroup)
            End If
            DHWGroup = Nothing
        End If
    End Sub

    <Browsable(False)> _
    Public Overrides ReadOnly Property GroupTypes() As Integer
        Get
            Return 4
        End Get
    End Property

    <OurCategory("LBL_Circuit"), OurDisplayName("LBL_CircuitLength")> _
    Public Overrides Property CircuitLength() As Double
        Get
            Return MyBase.CircuitLength
        End Get
        Set(ByVal value As Double)
            MyBase.CircuitLength = value

            ' Example: a length of 100 gives 17 + 100 / 4 = 42. With the two fixed drops of 25,
            ' the pump peak is (42 + 25 + 25) / 0.712, about 129.2. These values are recomputed on
            ' every set, replacing any set directly on the parts.
            DHWGroup.DesignPressureDrop = 17 + (CircuitLength / 4)
            Boiler.DesignPressureDrop = 25
            Exchanger.RightPort.PressureDrop = 25
            Pump.PeakPressure = (DHWGroup.DesignPressureDrop + Boiler.DesignPressureDrop + Exchanger.RightPort.PressureDrop) / 0.712
        End Set
    End Property

    <OurCategory("LBL_Components")> _
Public Property Exchanger() As compPlantExchanger
        Get
            Return ExchangerField
        End Get
        Set(ByVal value As compPlantExchanger)
            ExchangerField = value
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

    <OurCategory("LBL_Components"), OurDisplayName("LBL_Pump")> _
    Public Property Pump() As compPump
        Get
            Return PumpField
        End Get
        Set(ByVal value As compPump)
            PumpField = value
        End Set
    End Property

    <OurCategory("LBL_Components"), OurDisplayName("LBL_DHWGroup")> _
    Public Property DHWGroup() As DHWGroup
        Get
            Return DHWGroupField
        End Get
        Set(ByVal value As DHWGroup)
            DHWGroupField = value
        End Set
    End Property

    ''' <summary>
    ''' Only the exchanger's second port is piped, giving the chain j1, pump, exchanger, boiler, DHW
    ''' group, j2. The group's existing TPDObject is used rather than exported here.
    ''' </summary>
    Public Overrides Sub Export(ByVal plnt As TPD.PlantRoom, ByVal offset As System.Drawing.Point)
        Dim j1 As TPD.PlantJunction = plnt.AddJunction
        Dim j2 As TPD.PlantJunction = plnt.AddJunction
        Dim hx As TPD.HeatExchanger = Exchanger.Export(plnt, True)
        Dim hg As TPD.DHWGroup = DHWGroup.TPDObject
        Dim pp As TPD.Pump = Pump.Export(plnt, True)
        Dim bo As TPD.MultiBoiler = Boiler.Export(plnt, True)
        bo.Duty.Method = tpdSizeMethod.tpdSizeAsRecorded

        bo.SetPosition(offset.X + 130, offset.Y + 460)
        hx.SetPosition(offset.X + 130, offset.Y + 310)
        pp.SetPosition(offset.X + 90, offset.Y + 370)
        hg.SetPosition(offset.X + 30, offset.Y + 460)
        j1.SetPosition(offset.X + 10, offset.Y + 390)
        j2.SetPosition(offset.X + 10, offset.Y + 430)

        hx.SetDirection(tpdDirection.tpdRight)
        hg.SetDirection(tpdDirection.tpdRight)
        bo.SetDirection(tpdDirection.tpdDown)
        j2.SetDirection(tpdDirection.tpdUp)

        plnt.AddPipe(j1, 1, pp, 1)
        plnt.AddPipe(pp, 1, hx, 2)

        plnt.AddPipe(hx, 2, bo, 1)
        plnt.AddPipe(bo, 1, hg, 1)

        plnt.AddPipe(hg, 1, j2, 1)
    End Sub

    Public Overrides Function Clone(ByVal srcs As System.Collections.Generic.Dictionary(Of FuelSource, FuelSource), _
                                    ByVal renews As System.Collections.Generic.Dictionary(Of Renewable, Renewable), _
                                    ByVal grps As System.Collections.Generic.Dictionary(Of BaseGroup, BaseGroup)) As BaseCircuit
        ' Initialiser members are assigned in the order written, so CircuitLength comes last and
        ' its setter finds the remapped group and cloned parts in place. grps must contain this
        ' circuit's group or the lookup throws KeyNotFoundException.
        Dim nc As New dcircBoilerExch With {.BRUKL_HVACMonitoring = BRUKL_HVACMonitoring, _
                                            .Name = Name, _
                                            .DHWGroup = grps(Me.DHWGroup), _
                                             .Boiler = Boiler.Clone(Nothing, srcs, Nothing, Nothing), _
                                             .Exchanger = Exchanger.Clone(Nothing, srcs, Nothing, Nothing), _
                                             .Pump = Pump.Clone(Nothing, srcs, Nothing, Nothing), _
                                                   .CircuitLength = Me.CircuitLength}

        ' The mapped group gets a new regulations object that carries over only the DHW type of
        ' this circuit's group.
        Dim hc1 As BRUKL_DHWCirc = Me.DHWGroup.RegsObject
        Dim hc2 As New BRUKL_DHWCirc
        hc2.DHWType = New BRUKLDHWType(hc1.DHWType.Type)
        nc.DHWGroup.RegsObject = hc2
        Return nc
    End Function

    Public Sub SetDHWGroup(ByVal y As DHWGroup)
        DHWGroupField = y
    End Sub

    Public Overrides Sub Serialise(ByVal node As XmlWrapper)
        MyBase.Serialise(node)
        node.Serialise(Of compBoiler)("Boiler", BoilerField)
        node.Serialise(Of compPlantExchanger)("Exchanger", ExchangerField)
        node.Serialise(Of compPump)("Pump", PumpField)
        ' The group is saved as its index in the plant room's DHW groups and resolved from that
        ' list through SetDHWGroup on read, so that list must already be loaded.
        node.SerialiseIndex(Of DHWGroup)("DHWGroup", TheProject.Plantroom.DHWGroups, DHWGroupField, AddressOf SetDHWGroup)
        ' After reading, the group is linked back to this circuit, mirroring the link that Clear
        ' cuts.
        If node.Type = XmlWrapper.WRType.Read AndAlso DHWGroupField IsNot Nothing Then
            DHWGroupField.Circuit = Me
        End If
    End Sub
End Class

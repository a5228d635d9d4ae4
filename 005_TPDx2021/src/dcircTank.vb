' Models a hot water secondary circulation circuit that adds a storage tank and a group pump to a
' DHW group. When a parent circuit is set, the components, clearing and property transfer calls
' all go to the parent instead. Setting the circuit length recalculates the pressure drops of the
' group, the tank and the pump. Export places the tank, pump and group in a row and pipes them
' into a loop. Clone and the property-transfer store copy the tank, group and secondary pump
' settings to another circuit.
Option Strict Off
Option Explicit On

Public Class dcircTank
    Inherits BaseSecondaryCirculationCircuit

    '"Type","What?","Aspects Input Directly","Auxiliaries"
    '24,"DHW C2C Circuit - with Storage","Properties","None"

    Private _Tank As compTank

    <OurCategory("LBL_Components"),
    OurDisplayName("LBL_Tank")>
    Public Property Tank() As compTank
        Get
            Return _Tank
        End Get
        Set(ByVal value As compTank)
            _Tank = value
        End Set
    End Property
    Sub New(ByVal parent As BaseCircuit)
        MyBase.New(parent)
        If LCUKBR() Then
            Name = RM.GetString("LBL_NewHWSCircuit")
        Else
            Name = RM.GetString("LBL_NewDHWCircuit")
        End If
        ' The constructor creates a new tank and pump owned by this circuit, so each instance
        ' starts with its own components.
        Tank = New compTank(Me)
        GroupPump = New compPump(Me)
    End Sub


    ''' <summary>
    ''' A child circuit reports its parent's component list, so it adds none of its own.
    ''' </summary>
    Public Overrides ReadOnly Property Components() As ObjectModel.Collection(Of compBase)
        Get
            If Parent IsNot Nothing Then
                Return Parent.Components
            End If
            Return MyBase.Components
        End Get
    End Property

    Public Overrides ReadOnly Property Type() As tpdxEnums.CircuitType
        Get
            Return tpdxEnums.CircuitType.D_Tank
        End Get
    End Property

    ''' <summary>
    ''' A child circuit clears its parent and leaves its own DHWGroup reference alone. A standalone
    ''' circuit unlinks the group and removes it from the plant room.
    ''' </summary>
    Public Overrides Sub Clear()
        'Clears any group assignments, ready to be deleted

        If Parent IsNot Nothing Then
            Parent.Clear()
            Return
        End If


        If DHWGroup IsNot Nothing Then
            DHWGroup.Circuit = Nothing
            PlantRoom.RemoveDHWGroup(DHWGroup)
        End If
        DHWGroup = Nothing
    End Sub

    <System.ComponentModel.Browsable(False)>
    Public Overrides ReadOnly Property GroupTypes() As Integer
        Get
            'return the kinds of group types available
            Return tpdxEnums.GroupType.DHW
        End Get
    End Property

    <OurCategory("LBL_Circuit"),
    OurDisplayName("LBL_CircuitLength")>
    Public Overrides Property CircuitLength() As Double
        Get
            Return MyBase.CircuitLength
        End Get
        Set(ByVal value As Double)
            MyBase.CircuitLength = value
            ' DHWGroup must already be assigned, because it is dereferenced here. Example: length
            ' 40 gives 17 + 40/4 = 27.
            DHWGroup.DesignPressureDrop = 17 + CircuitLength / 4
            ' The tank drop is fixed at 25 whatever the length. It is rewritten on every set so
            ' the pump figure below always uses it.
            Tank.DesignPressureDropTank = 25
            ' Continuing the example, (25 + 27) / 0.712 gives a pump peak pressure of about 73.03.
            GroupPump.PeakPressure = (Tank.DesignPressureDropTank + DHWGroup.DesignPressureDrop) / 0.712
        End Set
    End Property

    Public Overrides Sub Export(ByVal plnt As TPD.PlantRoom, ByVal offset As Point)
        ' The tank and pump are exported here, but the group is not. Its existing TPD object is
        ' reused and only repositioned.
        Dim tnk = DirectCast(Tank.Export(plnt, True), TPD.Tank)
        Dim group = DirectCast(DHWGroup.TPDObject, TPD.DHWGroup)
        Dim pump = DirectCast(GroupPump.Export(plnt, True), TPD.Pump)

        ' The tank, pump and group sit on one row at offsets 200, 300 and 400.
        tnk.SetPosition(offset.X + 200, offset.Y)

        pump.SetPosition(offset.X + 300, offset.Y)

        group.SetPosition(offset.X + 400, offset.Y)

        ' The return leg from the group to the tank is either one pipe bent through two nodes 120
        ' below the row, or two pipes through a pair of junctions.
        If LCUKBR() Then
            With plnt.AddPipe(group, 1, tnk, 1)
                .AddNode(offset.X + 370, offset.Y + 120)
                .AddNode(offset.X + 230, offset.Y + 120)
            End With
        Else
            'Delta-T
            'Create sensible size pipe connections
            Dim jin = plnt.AddJunction()
            Dim jout = plnt.AddJunction()

            jin.SetPosition(offset.X + 220, offset.Y + 120)
            jout.SetPosition(offset.X + 360, offset.Y + 70)
            jin.SetDirection(TPD.tpdDirection.tpdWEST)
            jout.SetDirection(TPD.tpdDirection.tpdEAST)

            plnt.AddPipe(group, 1, jout, 1)
            plnt.AddPipe(jin, 1, tnk, 1)
        End If


        ' These two pipes form the flow leg tank to pump to group. With the return leg above, they
        ' close the loop.
        plnt.AddPipe(tnk, 1, pump, 1)
        plnt.AddPipe(pump, 1, group, 1)
    End Sub

    Public Overrides Function Clone(ByVal parent As BaseCircuit, ByVal srcs As Dictionary(Of IFuelSource, IFuelSource), ByVal renews As Dictionary(Of Renewable, Renewable), ByVal grps As Dictionary(Of BaseGroup, BaseGroup)) As BaseCircuit
        Dim result As New dcircTank(parent)
        result.BRUKL_HVACMonitoring = BRUKL_HVACMonitoring

        'Copy basic properties
        result.Name = Name
        ' grps must contain this circuit's DHWGroup as a key, or the dictionary lookup throws.
        result.DHWGroup = DirectCast(grps(DHWGroup), DHWGroup)
        result.Tank = DirectCast(Tank.Clone(result, srcs, Nothing), compTank)
        result.GroupPump = DirectCast(GroupPump.Clone(result, srcs, Nothing), compPump)
        result.SecondaryCirculationTimerSwitch = SecondaryCirculationTimerSwitch
        result.BRUKLGroupPumpPeakPower = BRUKLGroupPumpPeakPower
        ' Length is copied last because its setter writes to the DHWGroup, Tank and GroupPump that
        ' were just assigned to the clone.
        result.CircuitLength = CircuitLength

        'Now recreate the BRUKL config object - circ type name may differ between parent and child circuit classes (e.g. for CWC circuits)
        Dim dhwgrprg As BRUKL_DHWCirc = DirectCast(DHWGroup.RegsObject, BRUKL_DHWCirc)
        ' The fresh BRUKL_DHWCirc carries over only the DHWType's Type. It replaces the RegsObject
        ' on the mapped group, not on the source group.
        Dim newregs As New BRUKL_DHWCirc
        newregs.DHWType = New BRUKLDHWType(dhwgrprg.DHWType.Type)
        result.DHWGroup.RegsObject = newregs

        Return result
    End Function

    Public Overrides Sub Serialise(ByVal node As XmlWrapper)
        MyBase.Serialise(node)
        ' The tank is the only member this class adds to the base serialisation.
        node.Serialise(Of compTank)("Tank", _Tank, Me)


    End Sub

    ''' <summary>
    ''' A child circuit passes the store to its parent. Otherwise each section is applied only when
    ''' its Set flag is true.
    ''' </summary>
    Public Overrides Sub ApplyPropertyTransferStorePlant(ByVal ptsp As PropertyTransferStorePlant)
        If Parent IsNot Nothing Then
            Parent.ApplyPropertyTransferStorePlant(ptsp)
            Return
        End If

        Try
            If ptsp.DHWGroupSet Then
                'apply to group
                DHWGroup.DistributionEfficiency = ptsp.DHWGroupDistributionEfficiency
                DHWGroup.DistributionHeatLoss = ptsp.DHWGroupDistributionLoss
                DHWGroup.UseDistributionHeatLossProfile = ptsp.DHWGroupUseDistributionHeatLossProfile
            End If
            If ptsp.TankSet Then
                Tank.HeatLossForInsulationSizing = ptsp.TankDesignHeatLoss
                Tank.InsulationSizeType = ptsp.TankHeatLossMethod
                Tank.Height = ptsp.TankHeight
                Tank.InsulationConductivity = ptsp.TankInsulationConductivity
                Tank.InsulationThickness = ptsp.TankInsulationThickness
                Tank.Volume = ptsp.TankVolume
            End If
            If ptsp.SecondarySet Then
                BRUKLGroupPumpPeakPower = ptsp.SecondaryPumpPower
                SecondaryCirculationTimerSwitch = ptsp.SecondaryTimerSwitch
            End If

        Catch ex As Exception
            ' Any exception falls back to the base behaviour. Assignments made before the failure
            ' are not undone.
            DBGMSG("Something went wrong")

            'do default
            MyBase.ApplyPropertyTransferStorePlant(ptsp)
        End Try
    End Sub
    Public Overrides Function CreatePropertyTransferStorePlant() As PropertyTransferStorePlant
        If Parent IsNot Nothing Then
            Return Parent.CreatePropertyTransferStorePlant()
        End If
        Dim ptsp As PropertyTransferStorePlant
        Try

            ' All three Set flags are true, so applying this store to a circuit of the same kind
            ' copies every section.
            ptsp = New PropertyTransferStorePlant With {.DHWGroupSet = True, .DHWGroupUseDistributionHeatLossProfile = DHWGroup.UseDistributionHeatLossProfile, .DHWGroupDistributionLoss = DHWGroup.DistributionHeatLoss, .DHWGroupDistributionEfficiency = DHWGroup.DistributionEfficiency,
                                    .TankSet = True, .TankDesignHeatLoss = Tank.HeatLossForInsulationSizing, .TankHeatLossMethod = Tank.InsulationSizeType, .TankHeight = Tank.Height, .TankInsulationConductivity = Tank.InsulationConductivity, .TankInsulationThickness = Tank.InsulationThickness, .TankVolume = Tank.Volume,
                                    .SecondarySet = True, .SecondaryPumpPower = BRUKLGroupPumpPeakPower, .SecondaryTimerSwitch = SecondaryCirculationTimerSwitch}

        Catch ex As Exception
            DBGMSG("Something went wrong")

            'do default
            ptsp = MyBase.CreatePropertyTransferStorePlant()
        End Try
        Return ptsp
    End Function

End Class

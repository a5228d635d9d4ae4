''' <summary>
''' Models a hot-water circuit made of a primary tank, a secondary tank, a pump and a linked
''' DHWGroup, and draws it into a TPD.PlantRoom. Setting CircuitLength recomputes the tanks' and the
''' group's design pressure drops and the pump's peak pressure, so the tanks, the pump and DHWGroup
''' must all exist before it is set. Clone rebuilds the group link through the supplied dictionary.
''' Serialise stores the group as an index into PlantRoom.DHWGroups and resolves it back through
''' SetDHWGroup. When a Parent is given, Components and Clear act on the parent instead of this
''' circuit.
''' </summary>
Public Class dcirc2Tank
    Inherits BaseCircuit

    ''' <summary>
    ''' Creates both tanks and the pump but leaves DHWGroup empty; Clone, Serialise or SetDHWGroup
    ''' supplies it later.
    ''' </summary>
    Public Sub New(parent As BaseCircuit)
        MyBase.New(parent)
        If tpdxMisc.LCUKBR Then
            Name = RM.GetString("LBL_NewHWSCircuit")
        Else
            Name = RM.GetString("LBL_NewDHWCircuit")
        End If
        PrimaryTankField = New compTank(Me)
        SecondaryTankField = New compTank(Me)
        PrimaryTank.Name = RM.GetString("LBL_PrimaryTank")
        SecondaryTank.Name = RM.GetString("LBL_SecondaryTank")
        PumpField = New compPump(Me)
    End Sub

    Public Overrides ReadOnly Property Type As tpdxEnums.CircuitType
        Get
            Return tpdxEnums.CircuitType.D_2Tank
        End Get
    End Property

    <OurCategory("LBL_Circuit"), OurDisplayName("LBL_CircuitLength")>
    Public Property CircuitLengthConv As String
        Get
            Return Converter.GetStringByValue(CircuitLength, 12, 0, -1)
        End Get
        Set(value As String)
            Dim v As Double
            v = Converter.GetValueByString(value, 12, -1, 0)
            ' Assigning through the property rather than the base value triggers the pressure
            ' recalculation in the CircuitLength setter.
            CircuitLength = v
        End Set
    End Property

    Public Overrides ReadOnly Property Components As ObjectModel.Collection(Of compBase)
        Get
            ' A nested circuit shares its parent's component list instead of keeping its own.
            If Parent IsNot Nothing Then
                Return Parent.Components
            End If
            Return MyBase.Components
        End Get
    End Property

    Private PrimaryTankField As compTank = Nothing
    Private SecondaryTankField As compTank = Nothing

    Public Overrides Sub Clear()
        ' A nested circuit passes clearing to its parent and leaves its own group link untouched.
        If Parent IsNot Nothing Then
            Parent.Clear()
            Return
        End If
        If DHWGroup IsNot Nothing Then
            ' The group's back-reference is cleared before it is removed from the plant room, so
            ' the removed group no longer points at this circuit.
            DHWGroup.Circuit = Nothing
            PlantRoom.RemoveDHWGroup(DHWGroup)
        End If

        DHWGroup = Nothing
    End Sub

    <System.ComponentModel.Browsable(False)>
    Public Overrides ReadOnly Property GroupTypes As Integer
        Get
            Return 0 + 4
        End Get
    End Property

    <OurCategory("LBL_Components"), OurDisplayName("LBL_PrimaryTank")>
    Public Property PrimaryTank As compTank
        Get
            Return PrimaryTankField
        End Get
        Set(value As compTank)
            PrimaryTankField = value
        End Set
    End Property


    <OurCategory("LBL_Components"), OurDisplayName("LBL_SecondaryTank")>
    Public Property SecondaryTank As compTank
        Get
            Return SecondaryTankField
        End Get
        Set(value As compTank)
            SecondaryTankField = value
        End Set
    End Property

    Private PumpField As compPump = Nothing

    <OurCategory("LBL_Components")>
    Public Property Pump As compPump
        Get
            Return PumpField
        End Get
        Set(value As compPump)
            PumpField = value
        End Set
    End Property


    <System.ComponentModel.Browsable(False)>
    Public Overrides Property CircuitLength As Double
        Get
            Return MyBase.CircuitLength
        End Get
        Set(value As Double)
            ' Requires PrimaryTank, SecondaryTank, DHWGroup and Pump to be non-null, because each
            ' is dereferenced below.
            MyBase.CircuitLength = value
            ' Both tanks are reset to a fixed drop of 25 on every length change, replacing any
            ' earlier value.
            PrimaryTank.DesignPressureDropTank = 25
            SecondaryTank.DesignPressureDropTank = 25
            ' The group's drop grows linearly with length: for a length of 40 it is 17 + 40 / 4 =
            ' 27.
            DHWGroup.DesignPressureDrop = 17 + CircuitLength / 4
            ' Peak pressure is the summed drops divided by 0.712; for a length of 40 that is (25 +
            ' 25 + 27) / 0.712 ≈ 108.15.
            Pump.PeakPressure = (PrimaryTank.DesignPressureDropTank _
                             + SecondaryTank.DesignPressureDropTank _
                             + DHWGroup.DesignPressureDrop) / 0.712
        End Set
    End Property

    Private DHWGroupField As DHWGroup = Nothing

    <OurCategory("LBL_Components"), OurDisplayName("LBL_DHWGroup")>
    Public Property DHWGroup As DHWGroup
        Get
            Return DHWGroupField
        End Get
        Set(value As DHWGroup)
            DHWGroupField = value
        End Set
    End Property

    Public Overrides Sub Export(plnt As TPD.PlantRoom, offset As Drawing.Point)
        Dim sf1 As TPD.PlantJunction
        sf1 = plnt.AddJunction ' has to be out here

        Dim sf2 As TPD.PlantJunction
        sf2 = plnt.AddJunction ' has to be out here

        ' The tanks and the pump are exported here, but the DHWGroup's existing TPD object is
        ' reused as it is, so the group must already exist in the plant room.
        Dim tpdTankPrimary As TPD.Tank = PrimaryTank.Export(plnt, True)
        Dim tpdTankSecondary As TPD.Tank = SecondaryTank.Export(plnt, True)

        Dim tpdDHWGroup As TPD.DHWGroup
        tpdDHWGroup = DHWGroup.TPDObject

        Dim tpdPump As TPD.Pump
        tpdPump = Pump.Export(plnt, True)

        ' Everything is placed at fixed distances from offset, so each circuit keeps its own area
        ' of the drawing.
        tpdTankPrimary.SetPosition(offset.X + 200, offset.Y)
        tpdTankSecondary.SetPosition(offset.X + 200, offset.Y + 200)
        tpdPump.SetPosition(offset.X + 300, offset.Y)
        tpdDHWGroup.SetPosition(offset.X + 400, offset.Y)

        sf1.SetPosition(offset.X + 220, offset.Y + 220)
        sf2.SetPosition(offset.X + 360, offset.Y + 70)

        sf1.SetDirection(CType(3, TPD.tpdDirection))
        sf2.SetDirection(CType(1, TPD.tpdDirection))

        ' The pipes form one chain: sf1, secondary tank, primary tank, pump, DHW group, sf2.
        plnt.AddPipe(sf1, 1, tpdTankSecondary, 1)
        plnt.AddPipe(tpdTankSecondary, 1, tpdTankPrimary, 1)

        plnt.AddPipe(tpdTankPrimary, 1, tpdPump, 1)
        plnt.AddPipe(tpdPump, 1, tpdDHWGroup, 1)

        plnt.AddPipe(tpdDHWGroup, 1, sf2, 1)
    End Sub

    Public Overrides Function Clone(parent As BaseCircuit, srcs As Dictionary(Of FuelSource, FuelSource), renews As Dictionary(Of Renewable, Renewable), grps As Dictionary(Of BaseGroup, BaseGroup)) As BaseCircuit
        Dim dsType As New dcirc2Tank(parent)
        dsType.BRUKL_HVACMonitoring = BRUKL_HVACMonitoring
        dsType.Name = Name
        ' grps must contain this circuit's DHWGroup, otherwise the lookup throws
        ' KeyNotFoundException.
        dsType.DHWGroup = grps(DHWGroup)
        dsType.PrimaryTank = PrimaryTank.Clone(dsType, srcs, Nothing)
        dsType.SecondaryTank = SecondaryTank.Clone(dsType, srcs, Nothing)
        dsType.Pump = Pump.Clone(dsType, srcs, Nothing)

        ' Set last because the CircuitLength setter dereferences the tanks, the pump and the
        ' DHWGroup assigned above.
        dsType.CircuitLength = CircuitLength

        Dim bdsrcemit As BRUKL_DHWCirc
        bdsrcemit = DHWGroup.RegsObject
        ' The cloned group gets a fresh BRUKL_DHWCirc that carries only a new BRUKLDHWType built
        ' from the source group's type.
        Dim r As New BRUKL_DHWCirc
        r.DHWType = New BRUKLDHWType(bdsrcemit.DHWType.Type)
        dsType.DHWGroup.RegsObject = r

        Return dsType
    End Function

    ''' <summary>
    ''' Callback that SerialiseIndex uses to assign the resolved group.
    ''' </summary>
    Public Sub SetDHWGroup(y As DHWGroup)
        DHWGroup = y
    End Sub

    Public Overrides Sub Serialise(node As XmlWrapper)
        MyBase.Serialise(node)
        node.Serialise(Of compTank)("PrimaryTank", PrimaryTankField, Me)
        node.Serialise(Of compTank)("SecondaryTank", SecondaryTankField, Me)
        node.Serialise(Of compPump)("Pump", PumpField, Me)
        ' The group is written as a position in PlantRoom.DHWGroups rather than as a copy, and is
        ' read back through SetDHWGroup.
        node.SerialiseIndex(Of DHWGroup)("DHWGroup", PlantRoom.DHWGroups, DHWGroupField, AddressOf SetDHWGroup)
        ' When node.Type is 0, a resolved group is pointed back at this circuit.
        If node.Type = 0 AndAlso DHWGroupField IsNot Nothing Then
            DHWGroupField.Circuit = Me
        End If

    End Sub

End Class

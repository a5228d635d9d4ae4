' Models an air-source heat pump refrigerant circuit: one air-source heat pump component tied to a
' refrigerant group that it adds to the plant room and links back to itself. A third constructor
' marks the circuit Locked and stores a baseline system number, which changes the reported circuit
' type and default name. On Export it also writes a numeric classification into the energy
' centre's data store. Export places the heat pump and group and pipes them together both ways,
' while Clone carries over the lock state and baseline number. Serialise restores the group by
' index and re-links it on read, and the property-transfer methods move heat pump settings in and
' out, deferring to Parent when set.
Imports TPDx2021.tpdxMisc
Imports TPDx2021.tpdxEnums
Imports TPDx2021.tpdxGlobals

Public Class hcHeatPump
    Inherits BaseCircuit

    ''' <summary>
    ''' The only component; after Clone or the HeatPump setter replaces it, InitComponents must run
    ''' again for Components to hold the new object.
    ''' </summary>
    Private HeatPumpField As compAirSourceHeatPump = New compAirSourceHeatPump(Me)
    Private GroupField As RefGroup = Nothing

    ' ASHP baseline classifications
    Private BaselineSystemNumber As Integer = -1
    ''' <summary>
    ''' Values that Export writes to the data store; NoneSelected is never assigned in this class.
    ''' </summary>
    Private Enum PlantASHPType As Integer
        NoneSelected = 0
        PTAC = 1
        PTHP = 2
        RooftopAC = 3
        RooftopHP = 4
    End Enum


    ''' <summary>
    ''' The name is assigned after Init, which does not touch it.
    ''' </summary>
    Public Sub New(pl As Plantroom)
        MyBase.New(pl)
        Init()
        Name = RM.GetString("LBL_NewRefrigerantCircuit")
    End Sub

    ''' <summary>
    ''' The group is set before Init so InitComponents can link it back, and it is added to the
    ''' plant room list only if absent.
    ''' </summary>
    Public Sub New(pl As Plantroom, refgrp As RefGroup)
        MyBase.New(pl)
        RefrigerantGroup = refgrp
        Init()
        Name = RM.GetString("LBL_NewRefrigerantCircuit")
        If Not PlantRoom.RefrigerantGroups.Contains(refgrp) Then
            PlantRoom.RefrigerantGroups.Add(refgrp)
        End If
    End Sub

    ''' <summary>
    ''' Locked and BaselineSystemNumber are set before naming, so a locked circuit gets a name
    ''' formatted with BLnum (e.g. 3) and an unlocked one gets the generic label.
    ''' </summary>
    Public Sub New(pl As Plantroom, refgrp As RefGroup, isLocked As Boolean, BLnum As Integer)
        MyBase.New(pl)
        RefrigerantGroup = refgrp
        Locked = isLocked
        BaselineSystemNumber = BLnum
        Init()

        If Locked Then
            Name = FmtStr("FMT_BaselineRefrigerantCircuitForX", BLnum)
        Else
            Name = RM.GetString("LBL_NewRefrigerantCircuit")
        End If

        If Not PlantRoom.RefrigerantGroups.Contains(refgrp) Then
            PlantRoom.RefrigerantGroups.Add(refgrp)
        End If
    End Sub

    Private Sub Init()
        HeatPumpField.GroupType = GroupType.Refrigerant
        InitComponents()
    End Sub

    ''' <summary>
    ''' Rebuilds the list from the current field and re-links the group, so it must rerun whenever
    ''' the heat pump is replaced.
    ''' </summary>
    Public Overrides Sub InitComponents()
        Components.Clear()
        Components.Add(HeatPumpField)

        If RefrigerantGroup IsNot Nothing Then
            RefrigerantGroup.Circuit = Me
        End If
    End Sub

    Public Overrides ReadOnly Property Type As CircuitType
        Get
            ' The lock flag alone decides which circuit type callers see.
            If Locked Then
                Return CircuitType.HC_NPOASHP
            Else
                Return CircuitType.HC_HP
            End If
        End Get
    End Property

    ''' <summary>
    ''' Detaches the group both ways: its Circuit link is cleared and it is removed from the plant
    ''' room list.
    ''' </summary>
    Public Overrides Sub Clear()
        If GroupField IsNot Nothing Then
            GroupField.Circuit = Nothing
            If PlantRoom.RefrigerantGroups.Contains(GroupField) Then
                PlantRoom.RefrigerantGroups.Remove(GroupField)
            End If
        End If
        GroupField = Nothing
    End Sub

    <System.ComponentModel.Browsable(False)>
    Public Overrides ReadOnly Property GroupTypes As Integer
        Get
            ' Evaluates to 3.
            Return 0 + 2 + 1
        End Get
    End Property

    <System.ComponentModel.Browsable(False)>
    Public Overrides Property CircuitLength As Double
        Get
            Return MyBase.CircuitLength
        End Get
        Set(len As Double)
            MyBase.CircuitLength = len
            RefrigerantGroup.DesignPressureDrop = 17 + CircuitLength / 4
        End Set
    End Property

    <OurCategory("LBL_Circuit")>
    <OurDisplayName("LBL_CircuitLength")>
    Public Property CircuitLengthConv() As String
        Get
            ' Text form of CircuitLength; the setter goes through CircuitLength so the pressure
            ' drop follows edits.
            Return Converter.GetStringByValue(CircuitLength, 12, 0, -1)
        End Get
        Set(value As String)
            Dim len As Double = Converter.GetValueByString(value, 12, -1, 0)
            CircuitLength = len
        End Set
    End Property

    <OurDisplayName("LBL_AirSourceHeatPumpNoDash")>
    <OurCategory("LBL_Components")>
    Public Property HeatPump As compAirSourceHeatPump
        Get
            Return HeatPumpField
        End Get
        Set(value As compAirSourceHeatPump)
            HeatPumpField = value
        End Set
    End Property

    <OurDisplayName("LBL_RefrigerantGroup")>
    <OurCategory("LBL_Components")>
    Public Property RefrigerantGroup As RefGroup
        Get
            ' Checks that a held group names this circuit as its Circuit.
            TasAssert(GroupField Is Nothing OrElse GroupField.Circuit Is Me)
            Return GroupField
        End Get
        Set(value As RefGroup)
            GroupField = value
            ' The back-link is written only when it differs from this circuit.
            If GroupField IsNot Nothing AndAlso GroupField.Circuit IsNot Me Then
                GroupField.Circuit = Me
            End If
        End Set
    End Property

    ''' <summary>
    ''' Only the heat pump is exported; the group's existing TPD object is reused and renamed.
    ''' </summary>
    Public Overrides Sub Export(plnt As TPD.PlantRoom, offset As Drawing.Point)
        HeatPump.Name = FmtStr("FMT_NameHeatPump", Name)

        Dim xrg As TPD.RefrigerantGroup = RefrigerantGroup.TPDObject
        Dim xp As TPD.AirSourceHeatPump = HeatPump.Export(plnt, True)

        xrg.Name = FmtStr("FMT_NameRefrigerantCollection", Name)

        ' The heat pump sits at the offset and the group 210 units to its right, e.g. offset (0,
        ' 0) puts the group at (210, 0).
        xp.SetPosition(offset.X, offset.Y)
        xrg.SetPosition(offset.X + 210, offset.Y)

        ' Port 1 of each is joined in both directions.
        plnt.AddPipe(xp, 1, xrg, 1)
        plnt.AddPipe(xrg, 1, xp, 1)

        ' For locked circuits the classification is stored under a key made from a fixed prefix
        ' and the exported heat pump's GUID. Numbers 4, 5 and 6 all map to RooftopHP, so baseline
        ' 5 stores 4, and numbers outside 1 to 6 store nothing.
        If Locked Then
            Select Case BaselineSystemNumber
                Case 1 '"PTAC"
                    plnt.GetEnergyCentre.DataStore.SetInt("AshraeASHPType" + xp.GUID, PlantASHPType.PTAC)
                Case 2 '"PTHP"
                    plnt.GetEnergyCentre.DataStore.SetInt("AshraeASHPType" + xp.GUID, PlantASHPType.PTHP)
                Case 3 '"RooftopAC"
                    plnt.GetEnergyCentre.DataStore.SetInt("AshraeASHPType" + xp.GUID, PlantASHPType.RooftopAC)
                Case 4, 5, 6 '"RooftopHP"
                    plnt.GetEnergyCentre.DataStore.SetInt("AshraeASHPType" + xp.GUID, PlantASHPType.RooftopHP)
            End Select
        End If
    End Sub

    Overrides Function Clone(pl As Plantroom, srcs As Dictionary(Of IFuelSource, IFuelSource),
                             renews As Dictionary(Of Renewable, Renewable),
                             grps As Dictionary(Of BaseGroup, BaseGroup)) As BaseCircuit
        ' Uses the one-argument constructor, so name, lock flag and baseline number are copied
        ' afterwards; Type then follows the copied Locked.
        Dim circ As New hcHeatPump(pl)

        circ.Name = Name
        circ.Locked = Locked
        circ.BaselineSystemNumber = BaselineSystemNumber
        ' grps must hold this circuit's group as a key, or the lookup throws.
        circ.RefrigerantGroup = grps(RefrigerantGroup)
        circ.HeatPump = HeatPump.Clone(circ, srcs, Nothing)
        circ.InitComponents()
        ' Length is set last because its setter writes the pressure drop into the newly assigned
        ' group.
        circ.CircuitLength = CircuitLength
        Return circ
    End Function

    ''' <summary>
    ''' Serialise callback that writes the field directly, without setting the group's Circuit.
    ''' </summary>
    Sub SetGroup(y As RefGroup)
        GroupField = y
    End Sub
    Public Overrides Sub Serialise(node As XmlWrapper)
        MyBase.Serialise(node)
        node.Serialise("HeatPump", HeatPumpField, Me)
        node.SerialiseIndex(Of RefGroup)("Group", PlantRoom.RefrigerantGroups, GroupField, AddressOf SetGroup)

        ' On read SetGroup bypasses the property setter, so the back-link is restored here to keep
        ' the getter's assert true.
        If node.Type = XmlWrapper.WRType.Read AndAlso GroupField IsNot Nothing Then
            GroupField.Circuit = Me
        End If
    End Sub
    ''' <summary>
    ''' A circuit with a Parent defers wholly to it. Otherwise values are applied only when HPSet is
    ''' true, and an exception falls back to the base implementation.
    ''' </summary>
    Public Overrides Sub ApplyPropertyTransferStorePlant(ptsp As PropertyTransferStorePlant)
        If Parent IsNot Nothing Then
            Parent.ApplyPropertyTransferStorePlant(ptsp)
            Return
        End If
        Try
            If ptsp.HPSet Then
                HeatPump.SetCoolingDuty(ptsp.HPCoolingDuty)
                HeatPump.CoolInputRatio = ptsp.HPCoolingEIR
                HeatPump.SetCoolingPower(ptsp.HPCoolingPower)
                HeatPump.CoolingSizeFraction = ptsp.HPCoolingSizeFraction

                HeatPump.SetHeatingDuty(ptsp.HPHeatingDuty)
                HeatPump.HeatInputRatio = ptsp.HPHeatingEIR
                HeatPump.SetHeatingPower(ptsp.HPHeatingPower)
                HeatPump.HeatingSizeFraction = ptsp.HPHeatingSizeFraction
                HeatPump.SetHeatCoolDutyRatio(ptsp.HPHCDutyRatio)
                HeatPump.StandbyPower = ptsp.HPStandbyPower
                HeatPump.ASHPType = ptsp.HPType
            End If
        Catch ex As Exception
            DBGMSG("Something went wrong")
            MyBase.ApplyPropertyTransferStorePlant(ptsp)
        End Try
    End Sub
    ''' <summary>
    ''' Mirrors ApplyPropertyTransferStorePlant by reading the same heat pump values with HPSet
    ''' true, using Parent's store when nested and the base store if reading throws.
    ''' </summary>
    Public Overrides Function CreatePropertyTransferStorePlant() As PropertyTransferStorePlant
        If Parent IsNot Nothing Then
            Return Parent.CreatePropertyTransferStorePlant()
        End If
        Try
            Return New PropertyTransferStorePlant() With {
                .HPSet = True,
                .HPCoolingDuty = HeatPump.GetCoolingDuty(),
                .HPCoolingEIR = HeatPump.CoolInputRatio,
                .HPCoolingPower = HeatPump.GetCoolingPower(),
                .HPCoolingSizeFraction = HeatPump.CoolingSizeFraction,
                .HPHeatingDuty = HeatPump.GetHeatingDuty(),
                .HPHeatingEIR = HeatPump.HeatInputRatio,
                .HPHeatingPower = HeatPump.GetHeatingPower(),
                .HPHeatingSizeFraction = HeatPump.HeatingSizeFraction,
                .HPHCDutyRatio = HeatPump.GetHeatCoolDutyRatio(),
                .HPStandbyPower = HeatPump.StandbyPower,
                .HPType = HeatPump.ASHPType}
        Catch ex As Exception
            DBGMSG("Something went wrong")
            Return MyBase.CreatePropertyTransferStorePlant()
        End Try
    End Function
End Class

' Models a ground-source heat pump circuit made of a pump, a water-source heat pump and a vertical
' borehole, tied to one refrigerant group that it adds to the plant room and links back to itself.
' The constructors create the components, then Init sets the heat pump's group type and
' InitComponents fills Components in heat pump, pump, borehole order and points the group's
' Circuit here. Export writes the components into a TPD plant room as a piped loop, and Clone
' rebuilds the circuit against remapped groups. Serialise restores the group through SetGroup and
' repeats the back-link on read, and the property-transfer methods copy heat pump settings in and
' out, deferring to Parent when one is set.
Imports TPDx2021.tpdxMisc
Imports TPDx2021.tpdxEnums
Imports TPDx2021.tpdxGlobals

Public Class hcGSHeatPump
    Inherits BaseCircuit

    Private PumpField As compPump = New compPump(Me)
    Private HeatPumpField As compWaterSourceHeatPump = New compWaterSourceHeatPump(Me)
    ''' <summary>
    ''' Backing store for RefrigerantGroup; the getter asserts that this group's Circuit is this
    ''' circuit, so anything that writes the field directly (SetGroup) must restore that link
    ''' afterwards.
    ''' </summary>
    Private GroupField As RefGroup = Nothing
    Private BoreholeField As compVerticalBorehole = New compVerticalBorehole(Me)

    Public Sub New(pl As Plantroom)
        MyBase.New(pl)
        Init()
    End Sub

    ''' <summary>
    ''' The group is assigned before Init so that InitComponents can link it back, and it is added
    ''' to the plant room list only if absent, so passing a group already listed adds no duplicate.
    ''' </summary>
    Public Sub New(pl As Plantroom, refgrp As RefGroup)
        MyBase.New(pl)
        RefrigerantGroup = refgrp
        Init()
        If Not PlantRoom.RefrigerantGroups.Contains(refgrp) Then
            PlantRoom.RefrigerantGroups.Add(refgrp)
        End If
    End Sub

    Private Sub Init()
        Name = RM.GetString("LBL_NewRefrigerantCircuit")
        HeatPumpField.GroupType = GroupType.Refrigerant
        InitComponents()
    End Sub

    ''' <summary>
    ''' Rebuilds the list from the current field values, so after a component is replaced through
    ''' its property (as Clone does) this must run again for Components to hold the new object.
    ''' </summary>
    Public Overrides Sub InitComponents()
        Components.Clear()
        Components.Add(HeatPumpField)
        Components.Add(PumpField)
        Components.Add(BoreholeField)

        If RefrigerantGroup IsNot Nothing Then
            RefrigerantGroup.Circuit = Me
        End If
    End Sub

    Public Overrides ReadOnly Property Type As CircuitType
        Get
            Return CircuitType.HC_GSHP
        End Get
    End Property

    ''' <summary>
    ''' Detaches the group in both directions: its Circuit link is cleared and it is removed from
    ''' the plant room list, leaving this circuit without a group.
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
            ' Text form of CircuitLength for the property grid; the setter goes through
            ' CircuitLength, so the pressure drop follows any edit.
            Return Converter.GetStringByValue(CircuitLength, 12, 0, -1)
        End Get
        Set(value As String)
            Dim len As Double = Converter.GetValueByString(value, 12, -1, 0)
            CircuitLength = len
        End Set
    End Property

    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_Pump")>
    Public Property Pump As compPump
        Get
            Return PumpField
        End Get
        Set(value As compPump)
            PumpField = value
        End Set
    End Property

    <OurDisplayName("LBL_WaterSourceHeatPumpNoDash")>
    <OurCategory("LBL_Components")>
    Public Property HeatPump As compWaterSourceHeatPump
        Get
            Return HeatPumpField
        End Get
        Set(value As compWaterSourceHeatPump)
            HeatPumpField = value
        End Set
    End Property

    <OurDisplayName("LBL_VerticalBorehole")>
    <OurCategory("LBL_Components")>
    Public Property VerticalBorehole As compVerticalBorehole
        Get
            Return BoreholeField
        End Get
        Set(value As compVerticalBorehole)
            BoreholeField = value
        End Set
    End Property

    <OurDisplayName("LBL_RefrigerantGroup")>
    <OurCategory("LBL_Components")>
    Public Property RefrigerantGroup As RefGroup
        Get
            ' Checks the two-way link: a held group must name this circuit as its Circuit.
            TasAssert(GroupField Is Nothing OrElse GroupField.Circuit Is Me)
            Return GroupField
        End Get
        Set(value As RefGroup)
            GroupField = value
            ' The back-link is written only when it differs, so assigning the same group again
            ' changes nothing further.
            If GroupField IsNot Nothing AndAlso GroupField.Circuit IsNot Me Then
                GroupField.Circuit = Me
            End If
        End Set
    End Property

    ''' <summary>
    ''' Names are derived from the circuit name before export so the TPD objects carry them; the
    ''' group is not exported here, and its existing TPD object is fetched and renamed instead.
    ''' </summary>
    Public Overrides Sub Export(plnt As TPD.PlantRoom, offset As Drawing.Point)
        HeatPump.Name = FmtStr("FMT_NameHeatPump", Name)
        Pump.Name = FmtStr("FMT_NamePump", Name)

        Dim xr2 As TPD.GroundSource = VerticalBorehole.Export(plnt, True)
        Dim xp2 As TPD.Pump = Pump.Export(plnt, True)
        Dim xrg As TPD.RefrigerantGroup = RefrigerantGroup.TPDObject
        Dim xp As TPD.HeatPump = HeatPump.Export(plnt, True)

        xrg.Name = FmtStr("FMT_NameRefrigerantCollection", Name)

        ' Items sit in one row 70 units apart: borehole at X, pump at X+70, heat pump at X+140 and
        ' group at X+210, e.g. offset (100, 50) puts the group at (310, 50).
        xr2.SetPosition(offset.X, offset.Y)
        xp2.SetPosition(offset.X + 70, offset.Y)
        xp.SetPosition(offset.X + 140, offset.Y)
        xrg.SetPosition(offset.X + 210, offset.Y)
        ' Port 1 forms a loop from borehole to pump to heat pump and back to the borehole, while
        ' heat pump port 2 is joined to the group in both directions.
        plnt.AddPipe(xr2, 1, xp2, 1)
        plnt.AddPipe(xp2, 1, xp, 1)
        plnt.AddPipe(xp, 1, xr2, 1)
        plnt.AddPipe(xp, 2, xrg, 1)
        plnt.AddPipe(xrg, 1, xp, 2)
    End Sub

    Overrides Function Clone(pl As Plantroom, srcs As Dictionary(Of IFuelSource, IFuelSource),
                             renews As Dictionary(Of Renewable, Renewable),
                             grps As Dictionary(Of BaseGroup, BaseGroup)) As BaseCircuit
        ' The new circuit starts with fresh components from its constructor, which are replaced by
        ' clones owned by the new circuit; InitComponents then runs so Components holds the
        ' clones.
        Dim circ As New hcGSHeatPump(pl)

        circ.Name = Name
        ' grps must map this circuit's group to its copy; a missing key makes the dictionary
        ' lookup throw.
        circ.RefrigerantGroup = grps(RefrigerantGroup)
        circ.PumpField = Pump.Clone(circ, srcs, Nothing)
        circ.HeatPump = HeatPump.Clone(circ, srcs, Nothing)
        circ.VerticalBorehole = VerticalBorehole.Clone(circ, srcs, Nothing)
        circ.InitComponents()
        ' Length is set last because its setter writes the pressure drop into the newly assigned
        ' group.
        circ.CircuitLength = CircuitLength
        Return circ
    End Function

    ''' <summary>
    ''' Callback used by SerialiseIndex; it writes the field directly and does not set the group's
    ''' Circuit.
    ''' </summary>
    Sub SetGroup(y As RefGroup)
        GroupField = y
    End Sub
    Public Overrides Sub Serialise(node As XmlWrapper)
        MyBase.Serialise(node)
        node.Serialise("Pump", PumpField, Me)
        node.Serialise("HeatPump", HeatPumpField, Me)
        ' The group is handled together with the plant room's RefrigerantGroups list and stored
        ' back through SetGroup instead of the property setter.
        node.SerialiseIndex(Of RefGroup)("Group", PlantRoom.RefrigerantGroups, GroupField, AddressOf SetGroup)
        node.SerialiseIndex(Of RefGroup)("Group", PlantRoom.RefrigerantGroups, GroupField, AddressOf SetGroup)
        node.Serialise("Borehole", BoreholeField, Me)

        ' On read SetGroup bypasses the property setter, so the back-link is set here; without it
        ' the RefrigerantGroup getter's assert would fail.
        If node.Type = XmlWrapper.WRType.Read AndAlso GroupField IsNot Nothing Then
            GroupField.Circuit = Me
        End If
    End Sub
    ''' <summary>
    ''' A circuit with a Parent hands the transfer to the parent alone. Otherwise heat pump values
    ''' are applied only when HPSet is true, and any exception falls back to the base
    ''' implementation.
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
    ''' Reads the same heat pump values that ApplyPropertyTransferStorePlant writes, with HPSet
    ''' true, deferring to Parent if there is one and to the base version if reading throws.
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

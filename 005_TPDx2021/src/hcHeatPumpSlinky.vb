' Models a heat pump circuit for heating and cooling that links a slinky coil, a pump and a
' water-source heat pump to a refrigerant group. InitComponents rebuilds the component list from
' the three component fields, so it must run again whenever those fields are replaced. The
' refrigerant group is linked both ways: this circuit holds the group, and the group's Circuit
' points back here. The group is also kept in the plant room's RefrigerantGroups list, and Clear
' undoes both links. Export lays the parts out in a row and pipes the coil, pump and heat pump
' into a loop, with the heat pump's second port looped to the group.
Option Strict Off
Option Explicit On

Public Class hcHeatPumpSlinky
    Inherits BaseCircuit


    '"Heat Pump nn","Heating & Cooling","Circuit Length (m), Main Pump + EEF ",25,"Approved EEF","Source pump","Slinky Coil"

    Private PumpField As compPump = New compPump(Me)

    <OurDisplayName("LBL_Pump"),
    OurCategory("LBL_Components")>
    Public Property Pump() As compPump
        Get
            Return PumpField
        End Get
        Set(ByVal Value As compPump)
            PumpField = Value
        End Set
    End Property

    Private HeatPumpField As compWaterSourceHeatPump = New compWaterSourceHeatPump(Me)

    <OurDisplayName("LBL_WaterSourceHeatPumpNoDash"),
    OurCategory("LBL_Components")>
    Public Property HeatPump() As compWaterSourceHeatPump
        Get
            Return HeatPumpField
        End Get
        Set(ByVal Value As compWaterSourceHeatPump)
            HeatPumpField = Value
        End Set
    End Property

    ''' <summary>
    ''' The group can be set through RefrigerantGroup, which links back, or through SetGroup, which
    ''' does not.
    ''' </summary>
    Private GroupField As RefGroup = Nothing

    Private SlinkyField As compSlinky = New compSlinky(Me)
    <OurDisplayName("LBL_SlinkyCoil"),
    OurCategory("LBL_Components")>
    Public Property Slinky() As compSlinky
        Get
            Return SlinkyField
        End Get
        Set(ByVal Value As compSlinky)
            SlinkyField = Value
        End Set
    End Property

    <OurDisplayName("LBL_RefrigerantGroup"),
    OurCategory("LBL_Components")>
    Public Property RefrigerantGroup() As RefGroup
        Get
            ' The getter checks the two-way link invariant: a held group must name this circuit as
            ' its Circuit.
            TasAssert(GroupField Is Nothing OrElse GroupField.Circuit Is Me)
            Return GroupField
        End Get
        Set(ByVal Value As RefGroup)
            GroupField = Value
            ' Circuit is written only when it differs, so repeated assignments of the same group
            ' leave it untouched.
            If Not GroupField Is Nothing AndAlso GroupField.Circuit IsNot Me Then
                GroupField.Circuit = Me
            End If
        End Set
    End Property

    Public Sub New(ByVal pl As Plantroom)
        MyBase.New(pl)
        Init()
    End Sub

    ''' <summary>
    ''' The group is assigned before Init, so InitComponents sees it. It is then added to the plant
    ''' room only if it is not already listed, which keeps the list free of duplicates.
    ''' </summary>
    Public Sub New(ByVal pl As Plantroom, ByVal refgrp As RefGroup)
        MyBase.New(pl)
        RefrigerantGroup = refgrp
        Init()
        If Not PlantRoom.RefrigerantGroups.Contains(refgrp) Then
            PlantRoom.RefrigerantGroups.Add(refgrp)
        End If
    End Sub

    Private Sub Init()
        Name = RM.GetString("LBL_NewRefrigerantCircuit")
        ' Marking the heat pump with the Refrigerant group type ties it to the refrigerant group
        ' rather than to a water group.
        HeatPump.GroupType = tpdxEnums.GroupType.Refrigerant
        InitComponents()
    End Sub

    ''' <summary>
    ''' The list is cleared and refilled in a fixed order: heat pump, pump, then slinky. The current
    ''' field values are read each time, so replaced components appear only after this runs again.
    ''' </summary>
    Public Overrides Sub InitComponents()
        Components.Clear()
        Components.Add(HeatPump)
        Components.Add(PumpField)
        Components.Add(SlinkyField)
        If RefrigerantGroup IsNot Nothing Then
            RefrigerantGroup.Circuit = Me
        End If
    End Sub

    Public Overrides ReadOnly Property Type() As tpdxEnums.CircuitType
        Get
            Return tpdxEnums.CircuitType.HC_HPSlinky
        End Get
    End Property

    ''' <summary>
    ''' The group is unlinked and removed from the plant room before the reference is dropped, so
    ''' nothing still points at this circuit.
    ''' </summary>
    Public Overrides Sub Clear()
        'Clears any group assignments, ready to be deleted

        If GroupField IsNot Nothing Then
            GroupField.Circuit = Nothing
            If PlantRoom.RefrigerantGroups.Contains(GroupField) Then
                PlantRoom.RefrigerantGroups.Remove(GroupField)
            End If
        End If

        GroupField = Nothing

    End Sub

    <System.ComponentModel.Browsable(False)>
    Public Overrides ReadOnly Property GroupTypes() As Integer
        Get
            ' The two flags are ORed, so both heating and cooling groups are accepted.
            Return tpdxEnums.GroupType.Heating Or tpdxEnums.GroupType.Cooling
        End Get
    End Property

    <System.ComponentModel.Browsable(False)>
    Public Overrides Property CircuitLength() As Double
        Get
            Return MyBase.CircuitLength
        End Get
        Set(ByVal value As Double)
            MyBase.CircuitLength = value
            ' RefrigerantGroup must be set here. Example: length 40 gives 17 + 40/4 = 27.
            RefrigerantGroup.DesignPressureDrop = 17 + CircuitLength / 4
        End Set
    End Property

    <OurCategory("LBL_Circuit"),
  OurDisplayName("LBL_CircuitLength")>
    Public Property CircuitLengthConv() As String
        Get
            ' Converts between the stored length and a user-unit string. The setter goes through
            ' CircuitLength, so the pressure drop is recalculated too.
            Return Converter.GetStringByValue(CircuitLength, TasConv.tpdParameter.tpd_kLengthUser, 0, TasConv.tpdUnits.tpd_default)
        End Get
        Set(ByVal Value As String)
            Dim num As Double
            num = Converter.GetValueByString(Value, TasConv.tpdParameter.tpd_kLengthUser, TasConv.tpdUnits.tpd_default, 0)
            CircuitLength = num
        End Set
    End Property

    Public Overrides Sub Export(ByVal plnt As TPD.PlantRoom, ByVal offset As Point)

        ' Names are set before export so the exported TPD objects carry them.
        HeatPump.Name = FmtStr("FMT_NameHeatPump", Name)
        Pump.Name = FmtStr("FMT_NamePump", Name)

        Dim slink As TPD.SlinkyCoil = SlinkyField.Export(plnt, True)
        Dim pmp As TPD.Pump = Pump.Export(plnt, True)
        ' The group is not exported here. Its existing TPD object is reused and renamed.
        Dim grp As TPD.RefrigerantGroup = RefrigerantGroup.TPDObject
        Dim hp As TPD.HeatPump

        hp = HeatPump.Export(plnt, True)

        grp.Name = FmtStr("FMT_NameRefrigerantCollection", Name)

        ' The parts are spaced 70 apart on one row: coil, pump, heat pump, group.
        slink.SetPosition(offset.X, offset.Y)
        pmp.SetPosition(offset.X + 70, offset.Y)
        hp.SetPosition(offset.X + 140, offset.Y)
        grp.SetPosition(offset.X + 210, offset.Y)


        ' The first three pipes close the source loop coil to pump to heat pump and back to the
        ' coil, using port 1 on each part.
        plnt.AddPipe(slink, 1, pmp, 1)
        plnt.AddPipe(pmp, 1, hp, 1)
        plnt.AddPipe(hp, 1, slink, 1)
        ' One pipe in each direction between heat pump port 2 and the group forms the refrigerant
        ' loop.
        plnt.AddPipe(hp, 2, grp, 1)
        plnt.AddPipe(grp, 1, hp, 2)
    End Sub

    Public Overrides Function Clone(ByVal pl As Plantroom, ByVal srcs As Dictionary(Of IFuelSource, IFuelSource), ByVal renews As Dictionary(Of Renewable, Renewable), ByVal grps As Dictionary(Of BaseGroup, BaseGroup)) As BaseCircuit
        ' The one-argument constructor is used so the copy does not register a group. The mapped
        ' group comes from grps, which must contain the source group as a key.
        Dim result As New hcHeatPumpSlinky(pl)

        result.Name = Name

        result.RefrigerantGroup = DirectCast(grps(RefrigerantGroup), RefGroup)
        ' Component fields are replaced after construction, so InitComponents must run again for
        ' Components to list the clones.
        result.PumpField = DirectCast(Pump.Clone(result, srcs, Nothing), compPump)
        result.HeatPump = DirectCast(HeatPump.Clone(result, srcs, Nothing), compWaterSourceHeatPump)
        result.Slinky = DirectCast(Slinky.Clone(result, srcs, Nothing), compSlinky)
        result.InitComponents()
        ' Length is copied last because its setter needs the clone's RefrigerantGroup.
        result.CircuitLength = CircuitLength

        Return result
    End Function

    ''' <summary>
    ''' SetGroup sets the field without touching the group's Circuit. Serialise uses it as a
    ''' callback and does the linking itself after a read.
    ''' </summary>
    Public Sub SetGroup(ByVal y As RefGroup)
        GroupField = y
    End Sub


    Public Overrides Sub Serialise(ByVal node As XmlWrapper)
        MyBase.Serialise(node)
        node.Serialise(Of compPump)("Pump", PumpField, Me)
        node.Serialise(Of compWaterSourceHeatPump)("HeatPump", HeatPumpField, Me)
        node.Serialise(Of compSlinky)("Slinky", SlinkyField, Me)
        ' The group is stored as its index in the plant room's RefrigerantGroups list, so that
        ' list must be loaded before this circuit is read.
        node.SerialiseIndex("Group", PlantRoom.RefrigerantGroups, GroupField, AddressOf SetGroup)
        If node.Type = XmlWrapper.WRType.Read AndAlso GroupField IsNot Nothing Then
            ' On read, a group the saved index resolved to is linked back to this circuit.
            GroupField.Circuit = Me
        End If
    End Sub


    ''' <summary>
    ''' A child circuit passes the store to its parent. Otherwise only the heat pump section is
    ''' applied, and only when HPSet is true.
    ''' </summary>
    Public Overrides Sub ApplyPropertyTransferStorePlant(ByVal ptsp As PropertyTransferStorePlant)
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
            ' Any exception falls back to the base behaviour, and heat pump values already set
            ' before the failure stay in place.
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

            ' Only the heat pump section is filled and flagged, so the other sections of the store
            ' keep their default flags.
            ptsp = New PropertyTransferStorePlant With {.HPSet = True, .HPCoolingDuty = HeatPump.GetCoolingDuty(), .HPCoolingEIR = HeatPump.CoolInputRatio(), .HPCoolingPower = HeatPump.GetCoolingPower(),
                                    .HPCoolingSizeFraction = HeatPump.CoolingSizeFraction, .HPHeatingDuty = HeatPump.GetHeatingDuty(), .HPHeatingEIR = HeatPump.HeatInputRatio, .HPHeatingPower = HeatPump.GetHeatingPower(),
                                    .HPHeatingSizeFraction = HeatPump.HeatingSizeFraction, .HPHCDutyRatio = HeatPump.GetHeatCoolDutyRatio(), .HPStandbyPower = HeatPump.StandbyPower(),
                                    .HPType = HeatPump.ASHPType}

        Catch ex As Exception
            DBGMSG("Something went wrong")

            'do default
            ptsp = MyBase.CreatePropertyTransferStorePlant()
        End Try
        Return ptsp
    End Function
End Class

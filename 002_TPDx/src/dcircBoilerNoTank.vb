' Models a hot water circuit of one boiler and one pump feeding a DHWGroup, which stays registered
' in the plant room's DHWGroups list while it is linked. Construction fills Components and sets
' the group's back-link, and CircuitLength derives pressure drops for the group, boiler and pump.
' Export lays the three parts out as a TPD loop with three controllers. RetrieveResults rebinds
' the exported components by GUID and turns boiler demand into percentage profiles. Clone and
' Serialise rebuild the same links on copies and on load.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports EDSL.Controls
Imports Tas3D
Imports TPDx.tpdxEnums
Imports TPDx.tpdxDelegates
Imports TPDx.tpdxResources

Public Class dcircBoilerNoTank
    Inherits BaseCircuit

    ' Default constructor for the circuit
    Public Sub New(pl As Plantroom)
        MyBase.New(pl)
        Init()
    End Sub

    Public Sub New(pl As Plantroom, dhwgrp As DHWGroup)
        MyBase.New(pl)
        ' GroupField is set before Init so that InitComponents points the group's Circuit back at
        ' this circuit. The check keeps the group from being added to the plant room list twice.
        GroupField = dhwgrp
        Init()
        If Not PlantRoom.DHWGroups.Contains(dhwgrp) Then
            PlantRoom.DHWGroups.Add(dhwgrp)
        End If
    End Sub

    Private Sub Init()
        If LCUKBR() Then
            Name = RM.GetString("LBL_NewHWSCircuit")
        Else
            Name = RM.GetString("LBL_NewDHWCircuit")
        End If
        ' BoilerField and PumpField already exist here, because field initialisers run right after
        ' MyBase.New. GroupType is assigned first and DHWCircuit is added on top, so both
        ' components carry both values.
        BoilerField.GroupType = GroupType.DHWGroup
        PumpField.GroupType = GroupType.DHWGroup
        Boiler.DesignDeltaT = 0
        Boiler.MinTemp = 60
        BoilerField.GroupType += GroupType.DHWCircuit
        PumpField.GroupType += GroupType.DHWCircuit
        InitComponents()
    End Sub

    ' Component initialisation
    Public Overrides Sub InitComponents()
        ' The list is rebuilt from the current fields, so this must be called again whenever
        ' Boiler or Pump is replaced, as Clone does.
        Components.Clear()
        Components.Add(BoilerField)
        Components.Add(PumpField)
        If DHWGroup IsNot Nothing Then
            DHWGroup.Circuit = Me
        End If
    End Sub

    ' Unique circuit type identifier
    Public Overrides ReadOnly Property Type() As CircuitType
        Get
            Return CircuitType.D_OneBoiler
        End Get
    End Property

    ' Clears the circuit
    Public Overrides Sub Clear()
        ' Unlinks both sides and removes the group from the plant room list; the boiler and pump
        ' are left untouched.
        If GroupField IsNot Nothing Then
            GroupField.Circuit = Nothing
            If PlantRoom.DHWGroups.Contains(GroupField) Then
                PlantRoom.DHWGroups.Remove(GroupField)
            End If
        End If
        GroupField = Nothing
    End Sub

    ' Which component types can be linked to the circuit
    <Browsable(False)>
    Public Overrides ReadOnly Property GroupTypes() As Integer
        Get
            Return GroupType.DHWCircuit
        End Get
    End Property

    ' The circuit length
    <Browsable(False)>
    Public Overrides Property CircuitLength() As Double
        Get
            Return MyBase.CircuitLength
        End Get
        Set(ByVal value As Double)
            MyBase.CircuitLength = value
            ' DHWGroup must be set before this setter runs. Example: a length of 40 gives a group
            ' drop of 17 + 40 / 4 = 27, a boiler drop of 25 and a pump peak of (25 + 27) / 0.712 ≈
            ' 73.03.
            DHWGroup.DesignPressureDrop = 17.0# + CircuitLength / 4
            Boiler.DesignPressureDrop = 25.0#
            Pump.PeakPressure = (Boiler.DesignPressureDrop + DHWGroup.DesignPressureDrop) / 0.712
        End Set
    End Property

    <OurCategory("LBL_Circuit")>
    <OurDisplayName("LBL_CircuitLength")>
    Public Property CircuitLengthConv() As String
        Get
            Return Converter.GetStringByValue(CircuitLength, UnitType.CircuitLength, 0, -1)
        End Get
        Set(ByVal value As String)
            Dim v As Double = Converter.GetValueByString(value, UnitType.CircuitLength, -1, 0)
            CircuitLength = v
        End Set
    End Property

    ' The boiler component
    Private BoilerField As New compBoiler(Me)
    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_Boiler")>
    Public Property Boiler() As compBoiler
        Get
            Return BoilerField
        End Get
        Set(ByVal value As compBoiler)
            BoilerField = value
        End Set
    End Property

    ' The pump component
    Private PumpField As New compPump(Me)
    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_Pump")>
    Public Property Pump() As compPump
        Get
            Return PumpField
        End Get
        Set(ByVal value As compPump)
            PumpField = value
        End Set
    End Property


    Private GroupField As DHWGroup = Nothing
    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_DHWGroup")>
    Public Property DHWGroup() As DHWGroup
        Get
            Return GroupField
        End Get
        Set(ByVal value As DHWGroup)
            GroupField = value
        End Set
    End Property

    ' Export the circuit components to TPD
    Public Overrides Sub Export(plnt As TPD.PlantRoom, offset As Point)
        Pump.Name = FmtStr("FMT_NamePump", Name)
        Boiler.Name = FmtStr("FMT_NameBoiler", Name)

        ' The group isn't exported here, so its TPD object must already exist. The parts are held
        ' as Object, so the calls below are late bound.
        Dim grp As Object = CType(DHWGroup.TPDObject, TPD.DHWGroup)
        Dim pmp As Object = CType(Pump.Export(plnt, True), TPD.Pump)
        Dim bol As Object = CType(Boiler.Export(plnt, True), TPD.MultiBoiler)
        Dim cnprim As Object = plnt.AddJunction()
        Dim cnpsec As Object = plnt.AddJunction()

        grp.Name = FmtStr("FMT_NameDHWCollection", Name)
        bol.SetPosition(offset.X, offset.Y)
        pmp.SetPosition(offset.X + 100, offset.Y)

        grp.SetPosition(offset.X + 200, offset.Y)
        cnprim.SetPosition(offset.X + 100, offset.Y + 70)
        cnpsec.SetPosition(offset.X + 140, offset.Y + 70)

        cnprim.SetDirection(CType(1, TPD.tpdDirection))
        cnpsec.SetDirection(CType(1, TPD.tpdDirection))

        ' The pipes chain junction, boiler, pump, group and junction. The last pipe is kept as the
        ' sensor target of the third controller.
        plnt.AddPipe(cnprim, 1, bol, 1)
        plnt.AddPipe(bol, 1, pmp, 1)
        plnt.AddPipe(pmp, 1, grp, 1)
        Dim pip3 = plnt.AddPipe(grp, 1, cnpsec, 1)

        Dim ctrl1 = plnt.AddController()
        Dim ctrl2 = plnt.AddController()
        Dim ctrl3 = plnt.AddController()

        ' The first controller drives the pump and is chained to the other two. Those two sense
        ' the group and the pipe leaving it, each configured by SetupWSCtrl.
        ctrl1.AddControlArc(pmp)
        ctrl1.AddChainArc(ctrl2)
        ctrl1.AddChainArc(ctrl3)
        Dim sens2 = ctrl2.AddSensorArcToComponent(grp, 1)
        Dim sens3 = ctrl3.AddSensorArc(pip3)

        ctrl1.SetPosition(offset.X + 140, offset.Y + 110)
        ctrl1.ControlType = CType(3, TPD.tpdControlType)
        ctrl2.SetPosition(offset.X + 180, offset.Y + 110)
        ctrl2.SensorArc1 = sens2
        SetupWSCtrl(ctrl2, WSCtrlSetup.Load, 0.1, 0.1)
        ctrl3.SetPosition(offset.X + 170, offset.Y + 140)
        ctrl3.SensorArc1 = sens3
        SetupWSCtrl(ctrl3, WSCtrlSetup.TempLowZero, 10, 0)
        ' Every controller receives each calendar day type, counted from 1.
        For i = 1 To plnt.GetEnergyCentre.GetCalendar.GetDayTypeCount()
            Dim dt As TPD.PlantDayType = plnt.GetEnergyCentre.GetCalendar.GetDayType(i)
            ctrl1.AddDayType(dt)
            ctrl2.AddDayType(dt)
            ctrl3.AddDayType(dt)
        Next
    End Sub

    Public Overrides Function Clone(pl As Plantroom, srcs As Dictionary(Of FuelSource, FuelSource),
                                    renews As Dictionary(Of Renewable, Renewable),
                                    grps As Dictionary(Of BaseGroup, BaseGroup)) As BaseCircuit
        ' The new circuit starts with its own boiler and pump. They are replaced below, and then
        ' InitComponents refreshes Components and sets the cloned group's back-link.
        Dim circ As New dcircBoilerNoTank(pl)
        circ.BRUKL_HVACMonitoring = BRUKL_HVACMonitoring
        circ.Name = Name
        ' grps must already map this group, or the lookup throws. DHWGroup is set before
        ' CircuitLength so the derived pressure drops land on the cloned group.
        circ.DHWGroup = grps(DHWGroup)
        circ.Boiler = Boiler.Clone(circ, srcs, Nothing)
        circ.Pump = Pump.Clone(circ, srcs, Nothing)
        circ.InitComponents()
        circ.CircuitLength = CircuitLength
        'Copy DHW type from umbrella group when cloning
        Dim umbrellaGroupDHWRegs As BRUKL_DHWCirc = DHWGroup.RegsObject
        ' A new regulations object is created for the clone, and only the DHW type is carried over
        ' from the source group.
        Dim circDHWRegs As New BRUKL_DHWCirc
        circDHWRegs.DHWType = New BRUKLDHWType(umbrellaGroupDHWRegs.DHWType.Type)
        circ.DHWGroup.RegsObject = circDHWRegs
        Return circ
    End Function

    ' Retrieve the results from the simulation
    Public Overrides Function RetrieveResults(doc As TPD.TPDDoc) As Collection(Of ResultContainer)
        ' Only the first plant room is scanned. A component whose GUID matches the boiler, pump or
        ' group rebinds that part's TPDObject, so the result calls below read simulated values.
        Dim plnt = doc.EnergyCentre.GetPlantRoom(1)
        Dim comp As TPD.PlantComponent
        For i = 1 To plnt.GetComponentCount()
            comp = plnt.GetComponent(i)
            Dim compGUID As String = GetComponentGUID(comp)
            If compGUID = Boiler.GUID Then Boiler.TPDObject = comp
            If compGUID = Pump.GUID Then Pump.TPDObject = comp
            If compGUID = DHWGroup.GUID Then DHWGroup.TPDObject = comp
        Next
        Dim results = New Collection(Of ResultContainer)
        Dim bolres As Collection(Of ResultContainer) = Boiler.GetResults()
        Dim boidmd As Collection(Of ResultContainer) = Boiler.GetDemand()
        For Each bolr In bolres
            Dim res = New ResultContainer(bolr.Obj, ResultCategoryType.BoilerDHWConsumption, bolr.FuelSource, bolr.Values)
            results.Add(res)
        Next
        'Now work out the of and create custom boiler profiles again
        'based on the actual proportion of primary energy consumption
        Dim boilerDemandTotal As Double = 0.0
        Dim boilerPrimaryEnergyTotals As New Dictionary(Of compBoilerProfile, Double)
        For Each boir In boidmd
            boilerDemandTotal += boir.GetAnnualValue()
            boilerPrimaryEnergyTotals.Add(boir.Obj, boir.GetAnnualValue())
        Next
        Boiler.CustomBoilerProfiles.Clear()
        For Each bpf In Boiler.BoilerProfiles
            Dim peprop As Double = 0.0
            ' Each profile's share of total annual demand is stored as a percentage in the
            ' Capacity of a copy. Example: demands of 300 and 100 give 75 and 25. With a zero
            ' total every share is 0; otherwise every profile needs a demand entry, and a
            ' duplicate profile makes Add throw.
            If boilerDemandTotal <> 0 Then peprop = boilerPrimaryEnergyTotals.Item(bpf) / boilerDemandTotal * 100
            Dim newprof As compBoilerProfile = bpf.Copy()
            newprof.Capacity = peprop
            Boiler.CustomBoilerProfiles.Add(newprof)
        Next
        results.Add(Pump.GetResults())
        results.Add(DHWGroup.GetResults())
        Return results
    End Function


    Public Sub SetGroup(y As DHWGroup)
        GroupField = y
    End Sub

    Public Overrides Sub Serialise(node As XmlWrapper)
        MyBase.Serialise(node)
        node.Serialise("Boiler", BoilerField, New Object() {Me})
        node.Serialise("Pump", PumpField, New Object() {Me})
        ' The group is saved as its index in PlantRoom.DHWGroups, so that list must be loaded
        ' before this circuit. SetGroup receives the resolved group.
        node.SerialiseIndex(Of DHWGroup)("Group", PlantRoom.DHWGroups, GroupField, AddressOf SetGroup)
        If node.Type = SerialiseType.Loading AndAlso GroupField IsNot Nothing Then
            ' Restores the back-link of the group the saved index resolved to.
            GroupField.Circuit = Me
        End If
    End Sub


End Class

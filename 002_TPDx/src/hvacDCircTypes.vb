' Two plant-room circuit types are built on BaseCircuit. One pairs a boiler, boiler pump, tank and
' group pump with a DHW group; the other pairs a water-source heat pump, pump and slinky coil with
' a refrigerant group. Each circuit owns its components and lists them in Components through
' InitComponents. Each also keeps a two-way link with its group: GroupField holds the group, and
' the group's Circuit points back at the circuit. Setting CircuitLength recomputes design pressure
' drops. Export builds the TPD plant network, Clone copies a circuit using maps of already-cloned
' groups and fuel sources, and Serialise reads or writes the components and the group index.
Imports System.ComponentModel


''' <summary>
''' Boiler-to-tank circuit whose group is a DHWGroup that also sits in the plant room's DHWGroups
''' list; the constructor adds the group to that list and Clear removes it.
''' </summary>
Public Class dcircBoilerTank
    Inherits BaseCircuit


    Public Sub New(pl As Plantroom)

        MyBase.New(pl)
        Init()

    End Sub

    ''' <summary>
    ''' The group is stored before Init so InitComponents can point it back at this circuit. It is
    ''' added to DHWGroups only when absent, so passing a group that is already listed does not
    ''' duplicate it.
    ''' </summary>
    Public Sub New(pl As Plantroom, ByVal dhwgrp As DHWGroup)

        MyBase.New(pl)
        GroupField = dhwgrp
        Init()

        If Not PlantRoom.DHWGroups.Contains(dhwgrp) Then
            PlantRoom.DHWGroups.Add(dhwgrp)
        End If

    End Sub

    Private Sub Init()

        ' The default name depends on LCUKBR(); both labels come from the resource manager RM.
        If LCUKBR() Then
            Name = RM.GetString("LBL_NewHWSCircuit")

        Else
            Name = RM.GetString("LBL_NewDHWCircuit")

        End If

        ' Group types are reset to 0 and then raised by 4 below, so each of the four components
        ' ends with GroupType 4, the same value GroupTypes returns.
        BoilerField.GroupType = 0
        BoilerPumpField.GroupType = 0
        TankField.GroupType = 0
        GroupPumpField.GroupType = 0

        ' These boiler defaults apply on every construction, clones included, although Clone then
        ' replaces the boiler with a copy of the source boiler.
        Boiler.DesignDeltaT = 11
        Boiler.MinTemp = 60
        Boiler.Setpoint = 71


        BoilerField.GroupType += 4
        BoilerPumpField.GroupType += 4
        TankField.GroupType += 4
        GroupPumpField.GroupType += 4

        ' Runs last so Components picks up the fields prepared above.
        InitComponents()

    End Sub

    ''' <summary>
    ''' Rebuilds the list from the current fields. Call it again after replacing a component through
    ''' its property, as Clone does; otherwise Components keeps the old objects.
    ''' </summary>
    Public Overrides Sub InitComponents()
        Components.Clear()
        Components.Add(BoilerField)
        Components.Add(BoilerPumpField)
        Components.Add(TankField)
        Components.Add(GroupPumpField)


        ' The back-link is set only when a group exists; the one-argument constructor leaves the
        ' circuit without one.
        If Not DHWGroup Is Nothing Then


            DHWGroup.Circuit = Me

        End If


    End Sub
    Public Overrides ReadOnly Property Type() As CircuitType
        Get
            Return CircuitType.D_BoilerTank
        End Get
    End Property

    ''' <summary>
    ''' Detaches the group by clearing its back-link, removing it from DHWGroups if it is listed,
    ''' and then dropping this circuit's reference. With no group set, it only leaves GroupField as
    ''' Nothing.
    ''' </summary>
    Public Overrides Sub Clear()

        If Not GroupField Is Nothing Then
            GroupField.Circuit = Nothing
            If PlantRoom.DHWGroups.Contains(GroupField) Then
                PlantRoom.DHWGroups.Remove(GroupField)

            End If
        End If

        GroupField = Nothing

    End Sub


    <Browsable(False)>
    Public Overrides ReadOnly Property GroupTypes() As Integer
        Get
            ' Evaluates to 4, matching the amount added to each component's GroupType in Init.
            Return 0 + 4
        End Get
    End Property

    <Browsable(False)>
    Public Overrides Property CircuitLength() As Double
        Get
            Return MyBase.CircuitLength
        End Get
        Set(value As Double)
            MyBase.CircuitLength = value

            ' The group drop grows with length: a length of 100 gives 17 + 100 / 4 = 42. This
            ' setter reads DHWGroup, so a group must be set before CircuitLength is assigned.
            DHWGroup.DesignPressureDrop = 17 + CircuitLength / 4
            Boiler.DesignPressureDrop = 25
            ' Each pump's peak pressure is the sum of the drops it serves divided by 0.712. The
            ' boiler pump gets (25 + 25) / 0.712 ≈ 70.2; with the group drop of 42 from above, the
            ' group pump gets (25 + 42) / 0.712 ≈ 94.1.
            BoilerPump.PeakPressure = (Boiler.DesignPressureDrop + 25) / 0.712
            Tank.DesignPressureDropTank = 25
            GroupPump.PeakPressure = (Tank.DesignPressureDropTank + DHWGroup.DesignPressureDrop) / 0.712

        End Set
    End Property

    ''' <summary>
    ''' Text form of CircuitLength for the property grid. Setting it goes through the CircuitLength
    ''' setter, so every pressure above is recomputed.
    ''' </summary>
    <OurCategory("LBL_Circuit"), OurDisplayName("LBL_CircuitLength")>
    Public Property CircuitLengthConv() As String
        Get
            Return Converter.GetStringByValue(CircuitLength, 12, 0, -1)
        End Get
        Set(value As String)
            Dim nv As Double = Converter.GetValueByString(value, 12, -1, 0)
            CircuitLength = nv
        End Set
    End Property

    ' Components
    Private BoilerField As New compBoiler(Me)
    Private BoilerPumpField As New compPump(Me)
    ''' <summary>
    ''' Unlike the components, the group is not created here. It comes from the constructor, the
    ''' DHWGroup property, SetGroup or Serialise, and is Nothing otherwise.
    ''' </summary>
    Private GroupField As DHWGroup = Nothing
    Private TankField As New compTank(Me)
    Private GroupPumpField As New compPump(Me)

    <OurCategory("LBL_Components"), OurDisplayName("LBL_Boiler")>
    Public Property Boiler() As compBoiler
        Get
            Return BoilerField
        End Get
        Set(value As compBoiler)
            BoilerField = value
        End Set
    End Property

    <OurCategory("LBL_Components"), OurDisplayName("LBL_BoilerPump")>
    Public Property BoilerPump() As compPump
        Get
            Return BoilerPumpField
        End Get
        Set(value As compPump)
            BoilerPumpField = value
        End Set
    End Property

    <OurCategory("LBL_Components"), OurDisplayName("LBL_DHWGroup")>
    Public Property DHWGroup() As DHWGroup
        Get
            Return GroupField
        End Get
        Set(value As DHWGroup)
            ' This is a plain assignment with no back-link; InitComponents or Serialise set the
            ' group's Circuit.
            GroupField = value
        End Set
    End Property

    <OurCategory("LBL_Components"), OurDisplayName("LBL_Tank")>
    Public Property Tank() As compTank
        Get
            Return TankField
        End Get
        Set(value As compTank)
            TankField = value
        End Set
    End Property

    <OurCategory("LBL_Components"), OurDisplayName("LBL_DHWGroupPump")>
    Public Property GroupPump() As compPump
        Get
            Return GroupPumpField
        End Get
        Set(value As compPump)
            GroupPumpField = value
        End Set
    End Property

#Region "TPD API"

    ''' <summary>
    ''' Each component is exported through its own Export. The DHW group is not exported here, so
    ''' its TPDObject must already hold a TPD.DHWGroup.
    ''' </summary>
    Public Overrides Sub Export(plnt As TPD.PlantRoom, ByVal offset As Drawing.Point)

        Dim h As TPD.DHWGroup = DirectCast(DHWGroup.TPDObject, TPD.DHWGroup)
        Dim p As TPD.Pump = DirectCast(BoilerPump.Export(plnt, True), TPD.Pump)
        Dim p2 As TPD.Pump = DirectCast(GroupPump.Export(plnt, True), TPD.Pump)
        Dim k As TPD.Tank = DirectCast(Tank.Export(plnt, True), TPD.Tank)
        Dim hw As TPD.MultiBoiler = DirectCast(Boiler.Export(plnt, True), TPD.MultiBoiler)


        ' The two junctions are the open ends of the group side: jn1 feeds tank port 1, and jn2
        ' receives the group's outlet.
        Dim jn1 As TPD.PlantJunction = plnt.AddJunction()
        Dim jn2 As TPD.PlantJunction = plnt.AddJunction()

        h.Name = FmtStr("FMT_NameDHWCollection", Name)

        ' The layout steps right by 100 from the offset: boiler, boiler pump, tank, group pump and
        ' then the group, with both junctions placed lower down.
        hw.SetPosition(offset.X, offset.Y + 10)

        p.SetPosition(offset.X + 100, offset.Y + 10)

        k.setposition(offset.X + 200, offset.Y)
        p2.setposition(offset.X + 300, offset.Y - 30)

        h.SetPosition(offset.X + 400, offset.Y)

        jn1.SetPosition(offset.X + 220, offset.Y + 120)
        jn2.SetPosition(offset.X + 360, offset.Y + 70)


        jn1.SetDirection(TPD.tpdDirection.dirECELeft)
        jn2.SetDirection(TPD.tpdDirection.dirECERight)

        '' Main Circuit
        plnt.AddPipe(hw, 1, p, 1)
        ' Boiler, boiler pump and tank port 2 close into a loop back to the boiler.
        plnt.AddPipe(p, 1, k, 2)
        plnt.AddPipe(k, 2, hw, 1)

        ' The group path runs from jn1 through tank port 1 and the group pump to the group and on
        ' to jn2. The last pipe is kept in pipe4 because the pool controller senses it.
        plnt.AddPipe(jn1, 1, k, 1)
        plnt.AddPipe(k, 1, p2, 1)
        plnt.AddPipe(p2, 1, h, 1)
        Dim pipe4 As TPD.Pipe = plnt.AddPipe(h, 1, jn2, 1)

        'default control type changed from Normal to Chained
        ' When Chained it does not automatically add the Normal arcs
        Dim chain As TPD.PlantController = plnt.AddController() ' Chained control
        Dim normmain As TPD.PlantController = plnt.AddController() ' Main Circuit control
        Dim normpool As TPD.PlantController = plnt.AddController() ' Pool Circuit control

        ' The chained controller acts on the group pump and links to both normal controllers
        ' through chain arcs.
        chain.AddControlArc(p2)
        chain.AddChainArc(normmain)
        chain.AddChainArc(normpool)

        ' The main controller senses the group's port 1 and the pool controller senses pipe4; each
        ' arc becomes that controller's SensorArc1 below.
        Dim s3 As TPD.PlantSensorArc = normmain.AddSensorArcToComponent(h, 1)

        Dim s4 As TPD.PlantSensorArc = normpool.AddSensorArc(pipe4)

        chain.SetPosition(offset.X + 320, offset.Y + 50)
        chain.ControlType = TPD.tpdControlType.ctChained

        normmain.SetPosition(offset.X + 380, offset.Y + 110)
        normmain.SensorArc1 = s3
        ' The main controller uses the Load setup with 0.1 and 0.1, and the pool controller uses
        ' the TempLowZero setup with 10.0 and 0.0.
        SetupWSCtrl(normmain, WSCtrlSetup.Load, 0.1, 0.1)

        normpool.SetPosition(offset.X + 370, offset.Y + 140)
        normpool.SensorArc1 = s4
        SetupWSCtrl(normpool, WSCtrlSetup.TempLowZero, 10.0, 0.0)

        normmain.AddControlArc(p) ' Strange connection

        '' Allow Controllers to respond to all DayTypes
        For i As Integer = 1 To plnt.GetEnergyCentre().GetCalendar().GetDayTypeCount()
            ' Day types are indexed from 1 to the calendar's count, and every day type is added to
            ' all three controllers.
            Dim dt As TPD.PlantDayType = plnt.GetEnergyCentre().GetCalendar().GetDayType(i)
            chain.AddDayType(dt)
            normmain.AddDayType(dt)
            normpool.AddDayType(dt)
        Next


    End Sub


#End Region

#Region "Clone and Results"
    ''' <summary>
    ''' Builds the copy with the one-argument constructor, so it starts without a group, then maps
    ''' the group through grps. grps must contain this circuit's DHWGroup, or the lookup throws
    ''' KeyNotFoundException.
    ''' </summary>
    Public Overrides Function Clone(ByVal pl As Plantroom, ByVal srcs As Dictionary(Of FuelSource, FuelSource), ByVal renews As Dictionary(Of Renewable, Renewable), ByVal grps As Dictionary(Of BaseGroup, BaseGroup)) As BaseCircuit

        Dim retCct As New dcircBoilerTank(pl)

        retCct.BRUKL_HVACMonitoring = Me.BRUKL_HVACMonitoring
        retCct.Name = Name
        retCct.DHWGroup = grps(DHWGroup)

        retCct.Boiler = Boiler.Clone(retCct, srcs, Nothing)
        retCct.BoilerPump = BoilerPump.Clone(retCct, srcs, Nothing)
        retCct.Tank = Tank.Clone(retCct, srcs, Nothing)
        retCct.GroupPump = GroupPump.Clone(retCct, srcs, Nothing)

        ' InitComponents must follow the component assignments so that Components and the group
        ' back-link refer to the copies. CircuitLength comes after because its setter writes into
        ' the group.
        retCct.InitComponents()
        retCct.CircuitLength = CircuitLength

        ' The cloned group gets a new BRUKL_DHWCirc holding a new BRUKLDHWType built from the
        ' source type, so the two groups do not hold the same regulations object.
        Dim bgr1 As BRUKL_DHWCirc = DirectCast(DHWGroup.RegsObject, BRUKL_DHWCirc)
        Dim bgr2 As New BRUKL_DHWCirc
        bgr2.DHWType = New BRUKLDHWType(bgr1.DHWType.Type)
        retCct.DHWGroup.RegsObject = bgr2

        Return retCct

    End Function

    ''' <summary>
    ''' Binds each component to its TPD counterpart by matching GUIDs, then gathers results and
    ''' rewrites the boiler's custom profiles.
    ''' </summary>
    Public Overrides Function RetrieveResults(doc As TPD.TPDDoc) As ObjectModel.Collection(Of ResultContainer)

        ' Next, we get the plantroom (there's only one in LCUK)
        ' and then loop around all of the components
        ' adding the results to the collection as appropriate
        Dim plr As TPD.PlantRoom = doc.EnergyCentre.GetPlantRoom(1)
        ' Components are numbered from 1. A plant component matching none of the five GUIDs is
        ' ignored, and a GUID that is never found leaves that TPDObject as it was.
        For i As Integer = 1 To plr.GetComponentCount() Step 1
            Dim pcom As TPD.PlantComponent = plr.GetComponent(i)
            Dim compGuid As String = GetComponentGUID(pcom)
            If compGuid = Boiler.GUID Then Boiler.TPDObject = pcom
            If compGuid = BoilerPump.GUID Then BoilerPump.TPDObject = pcom
            If compGuid = Tank.GUID Then Tank.TPDObject = pcom
            If compGuid = GroupPump.GUID Then GroupPump.TPDObject = pcom
            If compGuid = DHWGroup.GUID Then DHWGroup.TPDObject = pcom
        Next

        'Boiler Consumption results are now sub-split by plant #
        'Since our group will only contain a single plant, the results returned will be in FuelItem

        Dim retValue1 As New Collections.ObjectModel.Collection(Of ResultContainer)

        'Demand
        Dim BoilerResults As Collections.ObjectModel.Collection(Of ResultContainer) = Boiler.GetResults
        Dim BoilerDemandResults As Collections.ObjectModel.Collection(Of ResultContainer) = Boiler.GetDemand

        ' Boiler results are re-tagged as BoilerDHWConsumption, keeping their object, fuel source
        ' and values.
        For Each brc As ResultContainer In BoilerResults
            Dim nrc As New ResultContainer(brc.Obj, ResultCategoryType.BoilerDHWConsumption, brc.FuelSource, brc.Values)
            retValue1.Add(nrc)
        Next

        ' OK Next we're going to put the results back into the main Boiler Profile structure
        ' First get the average annual demand
        Dim annDemand As Double = 0
        ' demMap.Add throws ArgumentException if two demand results refer to the same profile.
        Dim demMap As New Dictionary(Of compBoilerProfile, Double)
        For Each res As ResultContainer In BoilerDemandResults
            annDemand += res.GetAnnualValue
            demMap.Add(DirectCast(res.Obj, compBoilerProfile), res.GetAnnualValue)
        Next
        ' Next loop round the original profile groups and get the average / annual demand you need to
        ' set the capacities defined by the user
        Boiler.CustomBoilerProfiles.Clear()

        ' Each profile's capacity becomes its percentage share of annual demand: annual values of
        ' 300 and 100 give 75 and 25. With zero total demand, every share stays 0. A profile
        ' missing from demMap makes Item throw KeyNotFoundException.
        For Each bp As compBoilerProfile In Boiler.BoilerProfiles
            Dim perc As Double = 0.0
            If annDemand <> 0 Then perc = demMap.Item(bp) / annDemand * 100.0
            Dim newbp As compBoilerProfile = bp.Copy
            newbp.Capacity = perc
            Boiler.CustomBoilerProfiles.Add(newbp)
        Next


        ' The tank adds nothing here; pump and group results follow the boiler entries in this
        ' order.
        retValue1.Add(BoilerPump.GetResults)
        retValue1.Add(GroupPump.GetResults)
        retValue1.Add(DHWGroup.GetResults)

        Return retValue1
    End Function
#End Region

    ''' <summary>
    ''' Callback for SerialiseIndex; it stores the group as given.
    ''' </summary>
    Public Sub SetGroup(ByVal y As DHWGroup)
        GroupField = y
    End Sub

    ''' <summary>
    ''' Base state is written or read first, then the four components under fixed element names. The
    ''' group is stored as an index into PlantRoom.DHWGroups and is resolved against that list as it
    ''' stands when this runs.
    ''' </summary>
    Public Overrides Sub Serialise(ByVal node As XmlWrapper)

        MyBase.Serialise(node)

        node.Serialise("Boiler", BoilerField, Me)

        node.Serialise("BoilerPump", BoilerPumpField, Me)

        node.Serialise("Tank", TankField, Me)

        node.Serialise("GroupPump", GroupPumpField, Me)

        node.SerialiseIndex("Group", PlantRoom.DHWGroups, GroupField, AddressOf Me.SetGroup)
        ' SetGroup bypasses the back-link, so on load a group is pointed at this circuit
        ' here.
        If node.Type = XmlWrapper.Types.Load AndAlso GroupField IsNot Nothing Then GroupField.Circuit = Me


    End Sub

End Class


''' <summary>
''' Refrigerant circuit made of a slinky coil, a pump and a water-source heat pump, with a RefGroup
''' on the heat pump's port 2. Its RefrigerantGroup property maintains the group's back-link itself
''' and asserts it on every read.
''' </summary>
Public Class hcHeatPumpSlinky
    Inherits BaseCircuit


    Public Sub New(pl As Plantroom)

        MyBase.New(pl)
        Init()

    End Sub

    ''' <summary>
    ''' The group is set through the property before Init, which already points it at this circuit.
    ''' It is added to RefrigerantGroups only when absent.
    ''' </summary>
    Public Sub New(pl As Plantroom, ByVal refgrp As RefGroup)

        MyBase.New(pl)
        RefrigerantGroup = refgrp
        Init()

        If Not PlantRoom.RefrigerantGroups.Contains(refgrp) Then
            PlantRoom.RefrigerantGroups.Add(refgrp)
        End If

    End Sub

    Private Sub Init()

        Name = RM.GetString("LBL_NewRefrigerantCircuit")

        ' Only the heat pump gets a group type; the pump and slinky keep their own.
        HeatPumpField.GroupType = GroupType.Refrigerant

        InitComponents()

    End Sub

    Public Overrides Sub InitComponents()
        Components.Clear()
        Components.Add(HeatPumpField)
        Components.Add(PumpField)
        Components.Add(SlinkyField)


        If Not RefrigerantGroup Is Nothing Then


            RefrigerantGroup.Circuit = Me

        End If


    End Sub

    Public Overrides ReadOnly Property Type() As CircuitType
        Get
            Return CircuitType.HC_HPSlinky
        End Get
    End Property

    Public Overrides Sub Clear()

        If Not GroupField Is Nothing Then
            GroupField.Circuit = Nothing
            If PlantRoom.RefrigerantGroups.Contains(GroupField) Then
                PlantRoom.RefrigerantGroups.Remove(GroupField)

            End If
        End If

        GroupField = Nothing

    End Sub


    <Browsable(False)>
    Public Overrides ReadOnly Property GroupTypes() As Integer
        Get
            ' Evaluates to 3.
            Return 0 + 2 + 1
        End Get
    End Property


    <Browsable(False)>
    Public Overrides Property CircuitLength() As Double
        Get
            Return MyBase.CircuitLength
        End Get
        Set(value As Double)
            MyBase.CircuitLength = value

            ' Only the group's drop depends on length: 17 + length / 4, so a length of 40 gives
            ' 27. The setter reads RefrigerantGroup, so a group must already be set.
            RefrigerantGroup.DesignPressureDrop = 17 + CircuitLength / 4
        End Set
    End Property

    <OurCategory("LBL_Circuit"), OurDisplayName("LBL_CircuitLength")>
    Public Property CircuitLengthConv() As String
        Get
            Return Converter.GetStringByValue(CircuitLength, 12, 0, -1)
        End Get
        Set(value As String)
            Dim nv As Double = Converter.GetValueByString(value, 12, -1, 0)
            CircuitLength = nv
        End Set
    End Property

#Region "PLANT ROOM"

    Private PumpField As New compPump(Me)
    Private HeatPumpField As New compWaterSourceHeatPump(Me)
    ''' <summary>
    ''' Read through RefrigerantGroup, whose getter asserts that the group's Circuit is this
    ''' circuit.
    ''' </summary>
    Private GroupField As RefGroup = Nothing
    Private SlinkyField As New compSlinky(Me)

    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_Pump")>
    Public Property Pump() As compPump
        Get
            Return PumpField
        End Get
        Set(value As compPump)
            PumpField = value
        End Set
    End Property

    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_WaterSourceHeatPumpNoDash")>
    Public Property HeatPump() As compWaterSourceHeatPump
        Get
            Return HeatPumpField
        End Get
        Set(value As compWaterSourceHeatPump)
            HeatPumpField = value
        End Set
    End Property

    <OurCategory("LBL_Components"), OurDisplayName("LBL_SlinkyCoil")>
    Public Property Slinky() As compSlinky
        Get
            Return SlinkyField
        End Get
        Set(value As compSlinky)
            SlinkyField = value
        End Set
    End Property

    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_RefrigerantGroup")>
    Public Property RefrigerantGroup() As RefGroup
        Get
            ' The invariant is either no group, or a group whose Circuit is this circuit. SetGroup
            ' writes the field without linking, and Serialise restores the link right after it on
            ' load.
            tpdxGlobals.TasAssert(GroupField Is Nothing OrElse GroupField.Circuit Is Me)
            Return GroupField
        End Get
        Set(value As RefGroup)
            GroupField = value

            ' Assigning Nothing leaves the previous group's back-link as it was; Clear is what
            ' detaches a group.
            If Not GroupField Is Nothing AndAlso Not GroupField.Circuit Is Me Then
                GroupField.Circuit = Me
            End If
        End Set
    End Property

#End Region

#Region "TPD API"

    ''' <summary>
    ''' Names are set on the heat pump and pump before their Export calls below.
    ''' </summary>
    Public Overrides Sub Export(plnt As TPD.PlantRoom, ByVal offset As Drawing.Point)

        ' Rename Heat Pump
        HeatPump.Name = FmtStr("FMT_NameHeatPump", Name)
        Pump.Name = FmtStr("FMT_NamePump", Name)


        Dim sp As TPD.SlinkyCoil = DirectCast(SlinkyField.Export(plnt, True), TPD.SlinkyCoil)
        Dim p As TPD.Pump = DirectCast(Pump.Export(plnt, True), TPD.Pump)
        ' The refrigerant group is not exported here, so its TPDObject must already hold a
        ' TPD.RefrigerantGroup.
        Dim r As TPD.RefrigerantGroup = DirectCast(RefrigerantGroup.TPDObject, TPD.RefrigerantGroup)
        Dim h As TPD.HeatPump = DirectCast(HeatPump.Export(plnt, True), TPD.HeatPump)

        r.Name = FmtStr("FMT_NameRefrigerantCollection", Name)

        ' Set positions ok.
        sp.SetPosition(offset.X, offset.Y)
        ' Components sit in one row 70 apart: slinky, pump, heat pump and then the group.
        p.SetPosition(offset.X + 70, offset.Y)
        h.SetPosition(offset.X + 140, offset.Y)
        r.SetPosition(offset.X + 210, offset.Y)

        '' Gather those arcs!
        plnt.AddPipe(sp, 1, p, 1)
        ' Heat pump port 1 closes the slinky, pump, heat pump loop, while port 2 carries pipes
        ' both to and from the refrigerant group.
        plnt.AddPipe(p, 1, h, 1)
        plnt.AddPipe(h, 1, sp, 1)
        plnt.AddPipe(h, 2, r, 1)
        plnt.AddPipe(r, 1, h, 2)


    End Sub

#End Region

#Region "Clone and Results"
    Public Overrides Function Clone(ByVal pl As Plantroom, ByVal srcs As Dictionary(Of FuelSource, FuelSource), ByVal renews As Dictionary(Of Renewable, Renewable), ByVal grps As Dictionary(Of BaseGroup, BaseGroup)) As BaseCircuit

        ' The copy starts without a group. The group taken from grps is set through the property,
        ' which links it back to the copy, and grps must contain the source group.
        Dim retCct As New hcHeatPumpSlinky(pl)

        retCct.Name = Name

        retCct.RefrigerantGroup = grps(RefrigerantGroup)
        retCct.PumpField = Pump.Clone(retCct, srcs, Nothing)
        retCct.HeatPump = HeatPump.Clone(retCct, srcs, Nothing)
        retCct.Slinky = Slinky.Clone(retCct, srcs, Nothing)

        ' Rebuilds Components from the cloned parts. CircuitLength comes last because its setter
        ' needs the group.
        retCct.InitComponents()
        retCct.CircuitLength = CircuitLength

        Return retCct

    End Function

#End Region

    ''' <summary>
    ''' Callback for SerialiseIndex; it skips both the back-link and the assertion done by the
    ''' property.
    ''' </summary>
    Public Sub SetGroup(ByVal y As RefGroup)
        GroupField = y
    End Sub

    Public Overrides Sub Serialise(ByVal node As XmlWrapper)

        MyBase.Serialise(node)

        node.Serialise("Pump", PumpField, Me)

        node.Serialise("HeatPump", HeatPumpField, Me)

        node.Serialise("Slinky", SlinkyField, Me)

        node.SerialiseIndex("Group", PlantRoom.RefrigerantGroups, GroupField, AddressOf Me.SetGroup)
        ' On load, this sets the back-link that SetGroup skips, so the RefrigerantGroup getter's
        ' assertion holds.
        If node.Type = XmlWrapper.Types.Load AndAlso GroupField IsNot Nothing Then GroupField.Circuit = Me

    End Sub

End Class

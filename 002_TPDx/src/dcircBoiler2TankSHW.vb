' Models a hot water circuit with a boiler and boiler pump on a primary tank, a second tank
' feeding that primary tank, and a group pump serving a DHW group, plus an SHW panel loop on the
' second tank's bottom port. Both constructors call Init, which sets defaults, builds the SHW port
' and ends in InitComponents, which rebuilds the Components list and links the group back to the
' circuit. Setting CircuitLength recalculates the pressure drops and the pump peak pressures.
' Export builds the matching TPD network of pipes and controllers. RetrieveResults binds TPD
' components back by GUID before collecting results, and Serialise reads and writes the same
' fields.
Imports System.Collections.ObjectModel
Imports TPDx.tpdxEnums

Public Class dcircBoiler2TankSHW
    Inherits BaseCircuit

#Region "Fields"

    ''' <summary>
    ''' Each component is built with this circuit as its owner; Clone later replaces these instances
    ''' with cloned ones and must then call InitComponents so Components holds the new objects.
    ''' </summary>
    Private BoilerField As New compBoiler(Me)
    Private BoilerPumpField As New compPump(Me)
    ''' <summary>
    ''' Stays Nothing after the single-argument constructor until DHWGroup or SetGroup assigns it,
    ''' which is why InitComponents and Clear test it before use.
    ''' </summary>
    Private GroupField As DHWGroup = Nothing
    Private BlrTankField As New compTank(Me)
    Private SHWTankField As New compTank(Me)
    Private GroupPumpField As New compPump(Me)
    ''' <summary>
    ''' Built in Init rather than here, because it has to be bound to shwTank's bottom port after
    ''' the tanks exist.
    ''' </summary>
    Private shwCircField As shwcircPort = Nothing

#End Region

#Region "Constructors"

    Sub New(pl As Plantroom)
        MyBase.New(pl)
        Init()
    End Sub

    ''' <summary>
    ''' The group is assigned before Init so that InitComponents sets the group's Circuit to this
    ''' instance; the panel and group are added to the plant room lists only when absent, so an
    ''' object is not listed twice.
    ''' </summary>
    Sub New(pl As Plantroom, dhwgrp As DHWGroup, shwpnl As SHWPanel)
        MyBase.New(pl)

        GroupField = dhwgrp
        Init()

        ' Must follow Init, since SHWCircuit is created there; the panel and port then reference
        ' each other.
        shwpnl.Circuit = Me.SHWCircuit
        Me.SHWCircuit.SHWPanel = shwpnl

        If Not (PlantRoom.DHWGroups.Contains(dhwgrp)) Then PlantRoom.DHWGroups.Add(dhwgrp)
        If Not (PlantRoom.Renewables.Contains(shwpnl)) Then PlantRoom.Renewables.Add(shwpnl)
    End Sub

#End Region

#Region "Methods"

    ''' <summary>
    ''' Each GroupType is first set to 0 and then has DHW added, so every component ends with
    ''' exactly the DHW value; calling Init again adds DHW to a fresh zero each time, not on top of
    ''' the old value.
    ''' </summary>
    Private Sub Init()
        If LCUKBR() Then
            Name = RM.GetString("LBL_NewHWSCircuit")
        Else
            Name = RM.GetString("LBL_NewDHWCircuit")
        End If

        Me.Boiler.GroupType = 0
        Me.BoilerPump.GroupType = 0
        Me.BoilerTank.GroupType = 0
        Me.shwTank.GroupType = 0
        Me.GroupPump.GroupType = 0

        ' The SHW loop attaches to the bottom port of shwTank and renumbers that port to 2.
        shwCircField = New shwcircPort(Me)
        shwCircField.Port = shwTank.BottomPort
        shwCircField.Port.PortNumber = 2
        shwCircField.Pump.Name = RM.GetString("LBL_SHWPump")

        ' Default boiler design values for this circuit type, applied before any user edit.
        Boiler.DesignDeltaT = 11
        Boiler.MinTemp = 60
        Boiler.Setpoint = 71

        Me.Boiler.GroupType += GroupType.DHW
        Me.BoilerPump.GroupType += GroupType.DHW
        Me.BoilerTank.GroupType += GroupType.DHW
        Me.shwTank.GroupType += GroupType.DHW
        Me.GroupPump.GroupType += GroupType.DHW
        ' Runs last so the Components list is built from the final field values, including the SHW
        ' pump created above.
        InitComponents()
    End Sub

    ''' <summary>
    ''' Clearing first lets this be called again after components are swapped, as Clone does,
    ''' without leaving duplicates; the list ends with six entries, the SHW pump last.
    ''' </summary>
    Public Overrides Sub InitComponents()
        Components.Clear()
        Components.Add(BoilerField)
        Components.Add(BoilerPumpField)
        Components.Add(BlrTankField)
        Components.Add(SHWTankField)
        Components.Add(GroupPumpField)
        Components.Add(shwCircField.Pump)
        If Not (DHWGroup Is Nothing) Then DHWGroup.Circuit = Me
    End Sub

#End Region

#Region "Overrides"

    Overrides ReadOnly Property Type As CircuitType
        Get
            Return CircuitType.D_Boiler2TankSHW
        End Get
    End Property

    ''' <summary>
    ''' Detaches the group and the SHW panel from this circuit and from the plant room lists, and
    ''' removes the panel from any project surface that still points at it; SHWCircuit itself must
    ''' not be Nothing here.
    ''' </summary>
    Public Overrides Sub Clear()
        If Not GroupField Is Nothing Then
            GroupField.Circuit = Nothing
            If PlantRoom.DHWGroups.Contains(GroupField) Then PlantRoom.DHWGroups.Remove(GroupField)
        End If
        GroupField = Nothing

        If Not Me.SHWCircuit.SHWPanel Is Nothing Then
            Me.SHWCircuit.SHWPanel.Circuit = Nothing
            If PlantRoom.Renewables.Contains(Me.SHWCircuit.SHWPanel) Then PlantRoom.Renewables.Remove(Me.SHWCircuit.SHWPanel)
            For Each s As Surface In PlantRoom.Project.Surfaces
                If s.Renewable Is Me.SHWCircuit.SHWPanel Then s.Renewable = Nothing
            Next
        End If
        Me.SHWCircuit.SHWPanel = Nothing
    End Sub

    <System.ComponentModel.Browsable(False)>
    Overrides ReadOnly Property GroupTypes As Integer
        Get
            ' Adding to 0 turns the enum value into the Integer the property returns.
            Return 0 + GroupType.DHW
        End Get
    End Property

    <System.ComponentModel.Browsable(False)>
    Overrides Property CircuitLength As Double
        Get
            Return MyBase.CircuitLength
        End Get
        Set(value As Double)
            ' Each set recalculates all dependent values; for example a length of 40 gives a group
            ' drop of 17 + 10 = 27, a boiler pump peak of 50 / 0.712 ≈ 70.2 and a group pump peak
            ' of 77 / 0.712 ≈ 108.1. DHWGroup must be set before this runs.
            MyBase.CircuitLength = value
            Me.DHWGroup.DesignPressureDrop = 17 + CircuitLength / 4
            Me.Boiler.DesignPressureDrop = 25
            Me.BoilerPump.PeakPressure = (Me.Boiler.DesignPressureDrop + 25) / 0.712
            Me.BoilerTank.DesignPressureDropTank = 25
            Me.shwTank.DesignPressureDropTank = 25
            Me.GroupPump.PeakPressure = (Me.BoilerTank.DesignPressureDropTank + Me.shwTank.DesignPressureDropTank + Me.DHWGroup.DesignPressureDrop) / 0.712
        End Set
    End Property
    <OurCategory("LBL_Circuit"), OurDisplayName("LBL_CircuitLength")>
    Public Property CircuitLengthConv As String  ''' overload the circuit length
        Get
            ' Converts between the displayed string and the stored value; the setter goes through
            ' CircuitLength so the pressure figures above are recalculated.
            Return Converter.GetStringByValue(CircuitLength, 12, 0, -1)
        End Get
        Set(value As String)
            Dim val As Double = Converter.GetValueByString(value, 12, -1, 0)
            CircuitLength = val
        End Set
    End Property

    <OurCategory("LBL_Components"), OurDisplayName("LBL_Boiler")>
    Public Property Boiler As compBoiler
        Get
            Return BoilerField
        End Get
        Set(value As compBoiler)
            BoilerField = value
        End Set
    End Property

    <OurCategory("LBL_Components"), OurDisplayName("LBL_BoilerPump")>
    Public Property BoilerPump As compPump
        Get
            Return BoilerPumpField
        End Get
        Set(value As compPump)
            BoilerPumpField = value
        End Set
    End Property

    <OurCategory("LBL_Components"), OurDisplayName("LBL_DHWGroup")>
    Public Property DHWGroup As DHWGroup
        Get
            Return GroupField
        End Get
        Set(value As DHWGroup)
            GroupField = value
        End Set
    End Property

    <OurCategory("LBL_Components"), OurDisplayName("LBL_PrimaryTank")>
    Public Property BoilerTank As compTank
        Get
            Return BlrTankField
        End Get
        Set(value As compTank)
            BlrTankField = value
        End Set
    End Property

    <OurCategory("LBL_Components"), OurDisplayName("LBL_SecondaryTank")>
    Public Property shwTank As compTank
        Get
            Return SHWTankField
        End Get
        Set(value As compTank)
            SHWTankField = value
        End Set
    End Property

    <OurCategory("LBL_Components"), OurDisplayName("LBL_DHWGroupPump")>
    Public Property GroupPump As compPump
        Get
            Return GroupPumpField
        End Get
        Set(value As compPump)
            GroupPumpField = value
        End Set
    End Property

    Public Property SHWCircuit As shwcircPort
        Get
            Return shwCircField
        End Get
        Set(value As shwcircPort)
            shwCircField = value
        End Set
    End Property

    ''' in order to allow for circuit length changes in the dhwgroup dialog:
    ''' dpgroup = 17 + circlen/4
    ''' boiler.desdp = 25
    ''' boiler tank/shwtank design DP = 25
    ''' boilerpump.peakpressure = (boilerdp + 25)/0.712
    ''' grouppump peak pressure = (boilertankdp + shwtankdp + grpdp)/0.712

    Public Overrides Sub Export(ByVal plnt As TPD.PlantRoom, ByVal offset As Point)
        ' The group is not exported here, so DHWGroup.TPDObject must already exist; every other
        ' component is exported and then placed relative to offset.
        Dim grp As TPD.DHWGroup, bp As TPD.Pump, gp As TPD.Pump
        Dim bltank As TPD.Tank, shwtnk As TPD.Tank
        Dim blr As TPD.MultiBoiler, j1 As TPD.PlantJunction, j2 As TPD.PlantJunction
        Dim pipe1 As TPD.Pipe
        grp = DHWGroup.TPDObject
        bp = BoilerPump.Export(plnt, True)
        gp = GroupPump.Export(plnt, True)
        bltank = BoilerTank.Export(plnt, True)
        shwtnk = shwTank.Export(plnt, True)
        blr = Boiler.Export(plnt, True)

        j1 = plnt.AddJunction()
        j2 = plnt.AddJunction()

        ' Exports the SHW pump and panel, whose TPD objects are positioned below and whose pump is
        ' wired to ctrl5.
        SHWCircuit.Export(plnt, offset)

        grp.Name = FmtStr("FMT_NameDHWCollection", Name)
        blr.SetPosition(offset.X, offset.Y + 10)
        bp.SetPosition(offset.X + 100, offset.Y + 10)
        bltank.setposition(offset.X + 200, offset.Y)
        shwtnk.setposition(offset.X + 200, offset.Y + 120)

        gp.setposition(offset.X + 300, offset.Y - 30)
        grp.SetPosition(offset.X + 400, offset.Y)
        j1.SetPosition(offset.X + 220, offset.Y + 240)
        j2.SetPosition(offset.X + 360, offset.Y + 70)


        ''' export the SHW panel
        Dim pump As TPD.Pump = SHWCircuit.Pump.TPDObject
        pump.SetPosition(offset.X + 100, offset.Y + 90)
        SHWCircuit.SHWPanel.TPDObject.SetPosition(offset.X + 100, offset.Y + 150)
        j1.SetDirection(TPD.tpdDirection.DIRECTION_UP)
        j2.SetDirection(TPD.tpdDirection.DIRECTION_RIGHT)

        ' The boiler loop runs boiler, pump, primary tank port 3 and back to the boiler; the
        ' supply path runs j1, second tank, primary tank, group pump, group and j2, and the
        ' group-to-j2 pipe is kept for the temperature sensor.
        plnt.AddPipe(blr, 1, bp, 1)         ''' blr->bp
        plnt.AddPipe(bp, 1, bltank, 3)      ''' bp->BltankIn
        plnt.AddPipe(bltank, 3, blr, 1)     ''' bltank->blr
        plnt.AddPipe(j1, 1, shwtnk, 1)         ''' j1->shwtank
        plnt.AddPipe(shwtnk, 1, bltank, 1)     ''' shwtank out->bltank in
        plnt.AddPipe(bltank, 1, gp, 1)      ''' bltank out->gp
        plnt.AddPipe(gp, 1, grp, 1)         ''' gp->group
        pipe1 = plnt.AddPipe(grp, 1, j2, 1)       ''' group->j2

        ' ctrl1 enables the group pump and is chained to ctrl2, which senses the group's load, and
        ' ctrl3, which senses temperature on the group's outlet pipe.
        Dim ctrl1 As TPD.PlantController = plnt.AddController
        Dim ctrl2 As TPD.PlantController = plnt.AddController
        Dim ctrl3 As TPD.PlantController = plnt.AddController
        ctrl1.AddControlArc(gp)
        ctrl1.AddChainArc(ctrl2)
        ctrl1.AddChainArc(ctrl3)
        Dim sen1 As TPD.PlantSensorArc = ctrl2.AddSensorArcToComponent(grp, 1)
        Dim sen2 As TPD.PlantSensorArc = ctrl3.AddSensorArc(pipe1)

        ctrl1.SetPosition(offset.X + 320, offset.Y + 50)
        ctrl1.ControlType = TPD.tpdControlType.CHAINED_OPTIMISED_ENABLE
        ctrl2.SetPosition(offset.X + 380, offset.Y + 110)
        ctrl2.SensorArc1 = sen1
        SetupWSCtrl(ctrl2, WSCtrlSetup.Load, 0.1, 0.1)
        ctrl3.SetPosition(offset.X + 370, offset.Y + 140)
        ctrl3.SensorArc1 = sen2
        SetupWSCtrl(ctrl3, WSCtrlSetup.TempLowZero, 10, 0)


        ' The boiler pump is driven by the same load controller as the group chain.
        ctrl2.AddControlArc(bp)

        ' ctrl5 switches the SHW pump on the temperature difference between the SHW pump's outlet
        ' pipe and the second tank's outlet pipe.
        Dim ctrl5 As TPD.PlantController = plnt.AddController
        ctrl5.AddControlArc(pump)
        Dim sen6 As TPD.PlantSensorArc = ctrl5.AddSensorArc(pump.GetOutputPipe(1, 1))
        Dim sen7 As TPD.PlantSensorArc = ctrl5.AddSensorArc(shwtnk.GetOutputPipe(1, 1))
        ctrl5.SetPosition(offset.X + 300, offset.Y + 150)
        ctrl5.SensorArc1 = sen6
        ctrl5.SensorArc2 = sen7
        SetupWSCtrl(ctrl5, WSCtrlSetup.TempDifference, 1, 1)

        ''' add day types
        For i = 1 To plnt.GetEnergyCentre.GetCalendar.GetDayTypeCount
            ' Day types are indexed from 1, and every controller gets each calendar day type so it
            ' operates on all days.
            Dim dayt As TPD.PlantDayType = plnt.GetEnergyCentre.GetCalendar.GetDayType(i)
            ctrl1.AddDayType(dayt)
            ctrl2.AddDayType(dayt)
            ctrl3.AddDayType(dayt)
            ctrl5.AddDayType(dayt)
        Next

    End Sub
    Public Overrides Function Clone(pl As Plantroom, srcs As System.Collections.Generic.Dictionary(Of FuelSource, FuelSource), renews As System.Collections.Generic.Dictionary(Of Renewable, Renewable), grps As System.Collections.Generic.Dictionary(Of BaseGroup, BaseGroup)) As BaseCircuit
        ' Starts from a circuit whose components are fresh defaults, then replaces each with a
        ' clone owned by the new circuit.
        Dim c As New dcircBoiler2TankSHW(pl)
        c.BRUKL_HVACMonitoring = Me.BRUKL_HVACMonitoring
        c.Name = Me.Name
        ' Throws KeyNotFoundException if grps has no entry for this group; it is set before
        ' InitComponents so the cloned group's Circuit points at the copy.
        c.DHWGroup = grps(Me.DHWGroup)
        c.Boiler = Me.Boiler.Clone(c, srcs, Nothing)
        c.BoilerPump = Me.BoilerPump.Clone(c, srcs, Nothing)
        c.BoilerTank = Me.BoilerTank.Clone(c, srcs, Nothing)
        c.shwTank = Me.shwTank.Clone(c, srcs, Nothing)
        c.GroupPump = Me.GroupPump.Clone(c, srcs, Nothing)
        c.SHWCircuit = Me.SHWCircuit.Clone(c, srcs, renews, grps)
        ' Rebuilds Components from the cloned objects and relinks the group; CircuitLength is set
        ' after this, because its setter needs DHWGroup.
        c.InitComponents()
        c.CircuitLength = CircuitLength

        ' The copy gets a new regulation object that shares only the DHW type value with the
        ' source.
        Dim pc1 As BRUKL_DHWCirc = Me.DHWGroup.RegsObject
        Dim pc2 As New BRUKL_DHWCirc()
        pc2.DHWType = New BRUKLDHWType(pc1.DHWType.Type)
        c.DHWGroup.RegsObject = pc2
        ' Repoints the cloned port's parent to the clone's shwTank.
        c.SHWCircuit.Port.Parent = c.shwTank

        Return c
    End Function


    Public Overrides Function RetrieveResults(ByVal doc As TPD.TPDDoc) As System.Collections.ObjectModel.Collection(Of ResultContainer)
        Dim plnt As TPD.PlantRoom
        plnt = doc.EnergyCentre.GetPlantRoom(1)
        ' Each component in the first plant room is matched by GUID to bind TPDObject, and
        ' GetResults below reads from those bindings.
        For i = 1 To plnt.GetComponentCount
            Dim p As TPD.PlantComponent = plnt.GetComponent(i)
            Dim s As String = GetComponentGUID(p)
            If s = Boiler.GUID Then Boiler.TPDObject = p
            If s = BoilerPump.GUID Then BoilerPump.TPDObject = p
            If s = BoilerTank.GUID Then BoilerTank.TPDObject = p
            If s = shwTank.GUID Then shwTank.TPDObject = p
            If s = GroupPump.GUID Then GroupPump.TPDObject = p
            If s = DHWGroup.GUID Then DHWGroup.TPDObject = p
            If s = shwCircField.Pump.GUID Then shwCircField.Pump.TPDObject = p
        Next

        Dim arr As New Collection(Of ResultContainer)

        Dim ret As Collection(Of ResultContainer)
        Dim dm As Collection(Of ResultContainer)
        ret = Boiler.GetResults()
        dm = Boiler.GetDemand()

        For Each r1 As ResultContainer In ret
            ' Boiler results are recategorised as DHW consumption, with their values kept.
            Dim r2 As New ResultContainer(r1.Obj, ResultCategoryType.BoilerDHWConsumption, r1.FuelSource, r1.Values)
            arr.Add(r2)
        Next
        '''''' reset the boiler profiles based on demand/usage per month
        Dim ann As Double = 0
        Dim profvals As New Dictionary(Of compBoilerProfile, Double)
        ' Dictionary.Add throws if two demand results share the same profile object.
        For Each r1 As ResultContainer In dm
            ann += r1.GetAnnualValue
            profvals.Add(DirectCast(r1.Obj, compBoilerProfile), r1.GetAnnualValue)
        Next
        ' Each profile is copied with its capacity set to its percentage of the annual demand;
        ' with demands 300 and 100 the copies get 75 and 25. If the total is 0 every copy gets 0,
        ' and a profile with no demand entry throws KeyNotFoundException.
        Boiler.CustomBoilerProfiles.Clear()
        For Each prof As compBoilerProfile In Boiler.BoilerProfiles
            Dim val As Double = 0
            If ann <> 0 Then val = profvals(prof) / ann * 100

            Dim nprof As compBoilerProfile = prof.Copy
            nprof.Capacity = val
            Boiler.CustomBoilerProfiles.Add(nprof)
        Next

        ' The boiler pump, group pump, group and SHW pump results are appended after the boiler's.
        arr.Add(BoilerPump.GetResults)
        arr.Add(GroupPump.GetResults)
        arr.Add(DHWGroup.GetResults)
        arr.Add(shwCircField.Pump.GetResults)
        Return arr
    End Function

#End Region

#Region "Serialisation"

    ''' <summary>
    ''' Setter callback for SerialiseIndex, which resolves the group by its index in
    ''' PlantRoom.DHWGroups when reading.
    ''' </summary>
    Public Sub SetGroup(ByVal y As DHWGroup)
        GroupField = y
    End Sub

    Public Overrides Sub Serialise(ByVal node As XmlWrapper)
        ' The base circuit data is handled first; the field names written here are the keys a
        ' later read looks for.
        MyBase.Serialise(node)
        node.Serialise("Boiler", BoilerField, Me)
        node.Serialise("BoilerPump", BoilerPumpField, Me)
        node.Serialise("BoilerTank", BlrTankField, Me)
        node.Serialise("SHWTank", SHWTankField, Me)
        node.Serialise("GroupPump", GroupPumpField, Me)
        node.SerialiseIndex("Group", PlantRoom.DHWGroups, GroupField, AddressOf SetGroup)
        node.Serialise("shwCirc", shwCircField, Me)

        ' After a read, a group that resolved is linked back to this circuit.
        If node.Type = XmlWrapper.NodeType.Read AndAlso GroupField IsNot Nothing Then
            GroupField.Circuit = Me
        End If
    End Sub

#End Region

End Class

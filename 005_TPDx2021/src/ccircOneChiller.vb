' Models a cooling circuit of one chiller, one pump and one cooling group, and turns it into
' connected plant-room objects. Construction runs Init, which names the circuit, marks the chiller
' and pump as cooling components and fills the Components list. The two-argument constructor,
' InitComponents and Serialise's read path set the group's Circuit back to this circuit. Setting
' CircuitLength derives the group and chiller pressure drops and the pump peak pressure. Export
' places and pipes the three parts and adds a pump controller; RetrieveResults later finds those
' exported components again by GUID to gather their results.
Imports System.ComponentModel
Imports TPD

Public Class ccircOneChiller : Inherits BaseCircuit
    Public Sub New(pl As PlantRoom)
        MyBase.New(pl)
        Init()
    End Sub
    Public Sub New(pl As PlantRoom, coolgrp As CoolGroup)
        MyBase.New(pl)
        Init()
        ' Links the group both ways, and adds it to the plant room's CoolGroups only when it is
        ' absent, so passing an already registered group does not add it twice.
        coolgrp.Circuit = Me
        CoolGroup = coolgrp
        If Not PlantRoom.CoolGroups.Contains(coolgrp) Then PlantRoom.CoolGroups.Add(coolgrp)
    End Sub

    Private Sub Init()
        Name = tpdxGlobals.RM.GetString("LBL_NewCoolingCircuit")
        ' The compChiller and compPump are set as in the parent's unless
        ' they are split so set it so they are allocated correctly  
        ChillerField.GroupType = tpdxEnums.GroupType.Cooling
        PumpField.GroupType = tpdxEnums.GroupType.Cooling
        ' Runs after the group types are set, so Components holds the chiller and pump configured
        ' above.
        InitComponents()
    End Sub

    ''' <summary>
    ''' Leaves the chiller with exactly one profile holding one COP point (X, Y), after clearing its
    ''' own EfficiencyProfile and every existing profile.
    ''' </summary>
    Public Sub SetFlatEfficiencyProfile(ByVal X As Double, ByVal Y As Double)
        Chiller.EfficiencyProfile.Clear()
        Chiller.ChillerProfiles.Clear()
        Dim cp As compChillerProfile = New compChillerProfile(Chiller)
        Chiller.ChillerProfiles.Add(cp)
        cp.EfficiencyProfile.Clear()
        Dim tp As New COPPoint
        tp.X = X
        tp.Y = Y
        cp.EfficiencyProfile.Add(tp)
    End Sub

    Public Overrides Sub InitComponents()
        ' Clearing first keeps repeated calls, from Init and again from Clone, from listing the
        ' chiller and pump twice.
        Components.Clear()
        Components.Add(ChillerField)
        Components.Add(PumpField)
        ' In Clone this is the step that points the mapped group at the new circuit.
        If CoolGroup IsNot Nothing Then CoolGroup.Circuit = Me
    End Sub
    Public Overrides ReadOnly Property Type As tpdxEnums.CircuitType
        Get
            Return tpdxEnums.CircuitType.C_OneChiller
        End Get
    End Property

    ''' <summary>
    ''' Only detaches the group: unlinks its Circuit, removes it from the plant room and drops the
    ''' reference, leaving the chiller and pump in place; with no group it just resets the field.
    ''' </summary>
    Public Overrides Sub Clear()
        If GroupField IsNot Nothing Then
            GroupField.Circuit = Nothing
            If PlantRoom.CoolGroups.Contains(GroupField) Then PlantRoom.CoolGroups.Remove(GroupField)
        End If
        GroupField = Nothing
    End Sub

    <Browsable(False)>
    Public Overrides ReadOnly Property GroupTypes As Integer
        Get
            Return tpdxEnums.GroupType.Cooling
        End Get
    End Property

    <Browsable(False)>
    Public Overrides Property CircuitLength As Double
        Get
            Return MyBase.CircuitLength
        End Get
        Set(value As Double)
            MyBase.CircuitLength = value
            If CoolGroup IsNot Nothing Then
                ' Without a group only the base length is stored. Example: length 100 gives group
                ' drop 17 + 100/4 = 42, chiller drop 25, pump peak (25 + 42) / 0.712 ≈ 94.1.
                CoolGroup.DesignPressureDrop = 17 + CircuitLength / 4
                Chiller.DesignPressureDrop = 25
                Pump.PeakPressure= (Chiller.DesignPressureDrop + CoolGroup.DesignPressureDrop) / 0.712

            End If
        End Set
    End Property
    <OurCategory("LBL_Circuit")>
    <OurDisplayName("LBL_CircuitLength")>
    Public Property CircuitLengthConv As String
        Get
            Return Converter.GetStringByValue(CircuitLength, 12, 0, -1)
        End Get
        Set(value As String)
            Dim d As Double = Converter.GetValueByString(value, 12, -1, 0)
            ' Goes through CircuitLength's setter, so entering a length here also recomputes the
            ' pressures.
            CircuitLength = d
        End Set
    End Property

    ''' <summary>
    ''' Field initialisers run after MyBase.New and before the constructor body, so Init and
    ''' InitComponents see these components already created with this circuit as owner.
    ''' </summary>
    Private ChillerField As compChiller = New compChiller(Me)
    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_Chiller")>
    Public Property Chiller As compChiller
        Get
            Return ChillerField
        End Get
        Set(value As compChiller)
            ChillerField = value
        End Set
    End Property

    Private PumpField As compPump = New compPump(Me)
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

    ''' <summary>
    ''' Stays Nothing after the one-argument constructor until Clone, SetGroup or Serialise supplies
    ''' a group.
    ''' </summary>
    Private GroupField As CoolGroup = Nothing
    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_CoolingGroup")>
    Public Property CoolGroup As CoolGroup
        Get
            Return GroupField
        End Get
        Set(value As CoolGroup)
            GroupField = value
        End Set
    End Property

    ''' <summary>
    ''' The names are set before the components are exported, so the exported objects carry them.
    ''' </summary>
    Public Overrides Sub Export(plnt As TPD.PlantRoom, offset As Point)
        Pump.Name = tpdxMisc.FmtStr("FMT_NamePump", Name)
        Chiller.Name = tpdxMisc.FmtStr("FMT_NameChiller", Name)
        ' The group is not exported here; its plant object is read from TPDObject and then
        ' positioned and piped.
        Dim cg As CoolingGroup = CoolGroup.TPDObject
        Dim p As Pump = Pump.Export(plnt, True)
        Dim c As MultiChiller = Chiller.Export(plnt, True)
        cg.Name = tpdxMisc.FmtStr("FMT_NameCoolingCollection", Name)

        ''Place the chiller
        c.SetPosition(offset.X, offset.Y)
        ''place the pump and the cooling group
        p.SetPosition(offset.X + 100, offset.Y)
        ' Chiller, pump and group sit 100 apart on one row. The three pipes below form a closed
        ' loop chiller, pump, group, chiller, each on port 1.
        cg.SetPosition(offset.X + 200, offset.Y)

        ''All the connections:
        plnt.AddPipe(c, 1, p, 1)
        ' pump to Chilled water
        plnt.AddPipe(p, 1, cg, 1)
        ' Chilled water back to Chiller
        plnt.AddPipe(cg, 1, c, 1)

        Dim ctrl As PlantController
        ' Add all the bits to run chiller and pump together through controls.
        ctrl = plnt.AddController()
        ' The controller drives the pump from a sensor arc on the group's port 1.
        ctrl.AddControlArc(p)
        Dim sa As PlantSensorArc
        sa = ctrl.AddSensorArcToComponent(cg, 1)
        ctrl.SetPosition(offset.X + 180, offset.Y + 110)
        ctrl.SensorArc1 = sa
        ' Mode and demand only run during working hours
        tpdxMisc.SetupWSCtrl(ctrl, tpdxEnums.WSCtrlSetup.Load, 0.1, 0.1)

        ' Add all the days to the default controls
        For dt As Integer = 1 To plnt.GetEnergyCentre.GetCalendar.GetDayTypeCount()
            ' Day types are indexed from 1 up to the count, and each is added to the controller.
            Dim dayType = plnt.GetEnergyCentre.GetCalendar.GetDayType(dt)
            ctrl.AddDayType(dayType)
        Next
    End Sub

    Public Overrides Function Clone(pl As PlantRoom, srcs As Dictionary(Of IFuelSource, IFuelSource), renews As Dictionary(Of Renewable, Renewable), grps As Dictionary(Of BaseGroup, BaseGroup)) As BaseCircuit
        Dim cc As New ccircOneChiller(pl)
        cc.BRUKL_HVACMonitoring = BRUKL_HVACMonitoring
        cc.Name = Name
        ' The group is mapped through grps, so the source group must be a key there or the lookup
        ' throws.
        cc.CoolGroup = grps(CoolGroup)
        cc.ChillerField = Chiller.Clone(cc, srcs, Nothing)
        cc.PumpField = Pump.Clone(cc, srcs, Nothing)
        ' Set after the chiller and pump are replaced, so the pressure setter writes to the cloned
        ' components.
        cc.CircuitLength = CircuitLength
        ' Rebuilds Components from the cloned fields in place of the ones added by the
        ' constructor, and links the mapped group to the clone.
        cc.InitComponents()
        Dim bc As BRUKL_CoolCirc = CoolGroup.RegsObject
        ' The mapped group receives a new regulation object carrying only the cooling type read
        ' from the source group's object.
        Dim cbc As New BRUKL_CoolCirc
        cbc.CoolingType = New BRUKLCoolingType(bc.CoolingType.Type)
        cc.CoolGroup.RegsObject = cbc
        Return cc
    End Function

    Public Overrides Function RetrieveResults(doc As TPD.TPDDoc) As System.Collections.ObjectModel.Collection(Of ResultContainer)
        ''Set the tpd objects correctly.
        Dim document As TPD.TPDDoc = doc
        Dim tpdPlantRoom As TPD.PlantRoom = document.EnergyCentre.GetPlantRoom(1)


        ' Components of the first plant room are indexed from 1. A component whose GUID matches
        ' the chiller, pump or group becomes that object's TPDObject.
        For ix As Integer = 1 To tpdPlantRoom.GetComponentCount
            Dim comp As PlantComponent = tpdPlantRoom.GetComponent(ix)
            Dim guid As String = GetComponentGUID(comp)
            If guid = Chiller.GUID Then Chiller.TPDObject = comp
            If guid = Pump.GUID Then Pump.TPDObject = comp
            If guid = CoolGroup.GUID Then CoolGroup.TPDObject = comp
        Next
        Dim ret As New System.Collections.ObjectModel.Collection(Of ResultContainer)
        ' Chiller results are tagged as cooling consumption; demand results are appended
        ' unchanged, and the pump and group each add one container.
        Dim r As System.Collections.ObjectModel.Collection(Of ResultContainer) = Chiller.GetResults
        For Each rs As ResultContainer In r
            rs.Type = ResultCategoryType.ChillerCoolingConsumption
            ret.Add(rs)
        Next
        ''get demand result
        Dim d As System.Collections.ObjectModel.Collection(Of ResultContainer) = Chiller.GetDemand
        For Each rs As ResultContainer In d
            ret.Add(rs)
        Next

        ret.Add(Pump.GetResults)
        ret.Add(CoolGroup.GetResults)
        Return ret
    End Function

    ''' <summary>
    ''' Used as the SerialiseIndex callback; it only assigns the field and does not link the group
    ''' back.
    ''' </summary>
    Public Sub SetGroup(ByVal y As CoolGroup)
        Me.GroupField = y
    End Sub

    Public Overrides Sub Serialise(node As XmlWrapper)
        MyBase.Serialise(node)
        node.Serialise(Of compChiller)("Chiller", ChillerField, Me)
        node.Serialise(Of compPump)("Pump", PumpField, Me)
        ' The group is written as its position in PlantRoom.CoolGroups and read back through
        ' SetGroup.
        node.SerialiseIndex(Of CoolGroup)("Group", PlantRoom.CoolGroups, GroupField, AddressOf SetGroup)
        ' SetGroup does not set the back-link, so reading sets it here.
        If node.Type = XmlWrapper.WRType.Read AndAlso GroupField IsNot Nothing Then
            GroupField.Circuit = Me
        End If
    End Sub

    Public Overrides Sub ApplyPropertyTransferStorePlant(ptsp As PropertyTransferStorePlant)
        ' A circuit with a parent hands the transfer to the parent.
        If Parent IsNot Nothing Then
            Parent.ApplyPropertyTransferStorePlant(ptsp)
            Return
        End If
        Try
            With ptsp
                ' The three distribution settings are copied only when the store says group values
                ' were set.
                If .CoolGroupSet = True Then
                    CoolGroup.DistributionEfficiency = .CoolGroupDistributionEfficiency
                    CoolGroup.DistributionHeatGain = .CoolGroupDistributionGain
                    CoolGroup.UseDistributionHeatGainProfile = .CoolGroupUseDistributionHeatGainProfile
                End If
            End With
        Catch ex As Exception
            DBGMSG("Something went wrong")
            MyBase.ApplyPropertyTransferStorePlant(ptsp)
        End Try
    End Sub

    Public Overrides Function CreatePropertyTransferStorePlant() As PropertyTransferStorePlant
        ' Mirrors ApplyPropertyTransferStorePlant: a parent supplies the store; otherwise the
        ' group's three distribution settings are captured and marked as set.
        If Parent IsNot Nothing Then
            Return Parent.CreatePropertyTransferStorePlant
        End If
        Try
            Dim ptsp As New PropertyTransferStorePlant
            With ptsp
                .CoolGroupSet = True
                .CoolGroupUseDistributionHeatGainProfile = CoolGroup.UseDistributionHeatGainProfile
                .CoolGroupDistributionGain = CoolGroup.DistributionHeatGain
                .CoolGroupDistributionEfficiency = CoolGroup.DistributionEfficiency
            End With
            Return ptsp
        Catch ex As Exception
            DBGMSG("Something went wrong")
            Return MyBase.CreatePropertyTransferStorePlant()
        End Try
    End Function
End Class

''' <summary>
''' Models a one-zone CAV system. Its cooling comes from a locked, cooling-only heat-pump circuit
''' that the two-argument constructor shares between npoPSZAC systems, and its heating comes from
''' the fuel group returned by tpdxMisc.GetNPOSharedFuelGroup. Zone changes through Zones or AddZone
''' keep one member per zone and then run SetupMember. SetupMember links each member's coils to
''' those two sources and applies fixed sizing, coil, exchanger and optimiser values. ClearSystem
''' takes the groups out of the plantroom when the base checks allow, and Serialise stores both
''' sources as indices into plantroom lists.
''' </summary>
Public Class npoPSZAC
    Inherits npoOneZoneCAV

    Public Sub New(ByVal model As Model)
        MyBase.New(model)
    End Sub

    ''' <summary>
    ''' When CreateNewCircuits is False, both circuit fields stay Nothing. They must then be filled
    ''' by SetCoolCirc, SetHeatCirc or Serialise before any zone is assigned, because SetupMember
    ''' reads coolCircField.RefrigerantGroup.
    ''' </summary>
    Public Sub New(ByVal model As Model, ByVal CreateNewCircuits As Boolean)
        MyBase.New(model)
        If CreateNewCircuits Then

            'Search for an existing circuit
            Dim bAddCirc As Boolean = True
            Dim tRef As RefGroup = Nothing
            ' Only the first other system whose runtime type is exactly npoPSZAC is reused.
            ' Derived types fail the GetType comparison, and Me is skipped so a system never takes
            ' its own still-empty field.
            For Each z As HVACSystem In model.Systems
                If z IsNot Me AndAlso z.GetType Is GetType(npoPSZAC) Then
                    bAddCirc = False
                    Dim tsys As npoPSZAC = z
                    coolCircField = tsys.CoolCircuit
                    tRef = coolCircField.RefrigerantGroup
                    Exit For
                End If
            Next

            ' Reached only when no other npoPSZAC was found, so the circuit created here is the
            ' one later npoPSZAC constructors pick up.
            If bAddCirc Then
                tRef = New RefGroup(model.Plantroom)
                coolCircField = New hcHeatPump(model.Plantroom, tRef, True, 3)
                coolCircField.Locked = True
                coolCircField.RefrigerantGroup.CoolingOnly = True
                model.Plantroom.Circuits.Add(coolCircField)
                coolCircField.HeatPump.CoolingSizeFraction = 1.15
                coolCircField.HeatPump.HeatingSizeFraction = 1.25
            End If

            ' The fuel group is fetched independently of the cooling search, so a system that
            ' reused another system's heat pump still gets its heating source here.
            heatCircField = tpdxMisc.GetNPOSharedFuelGroup(Me, True)

        End If

    End Sub


    'Cooling Circuit Field
    Private coolCircField As hcHeatPump = Nothing
    Public ReadOnly Property CoolCircuit() As BaseCircuit
        Get
            Return coolCircField
        End Get
    End Property

    'Fuel Circuit Field
    Private heatCircField As FuelGroup = Nothing
    Public ReadOnly Property HeatCircuit() As FuelGroup
        Get
            Return heatCircField
        End Get
    End Property


    ''' <summary>
    ''' Property that returns if System uses ASHRAE standard refrigeration values
    ''' </summary>
    Public Overrides ReadOnly Property IsAshrae() As Boolean
        Get
            Return True
        End Get
    End Property

    'Type of System
    <OurCategory("LBL_System"), System.ComponentModel.Browsable(False)>
    Public Overrides ReadOnly Property Type() As tpdxEnums.SystemType
        Get
            Return tpdxEnums.SystemType.sysBaseline3 
        End Get
    End Property

    <System.ComponentModel.Browsable(False)>
    Public Overrides ReadOnly Property TypeStr As String
        Get
            Return tpdxMisc.FmtStr("FMT_BaselineSystemNo", "3")
        End Get
    End Property

    'Set Zones - Clear Zones from this system
    Public Overrides Property Zones() As System.Collections.ObjectModel.Collection(Of Zone)
        Get
            ' Returns the backing collection itself, so adding to it directly skips the member
            ' creation and SetupMember call that AddZone performs.
            Return ZonesField
        End Get
        Set(ByVal value As System.Collections.ObjectModel.Collection(Of Zone))
            MyBase.Zones = value

            'Remove Systems that need it
            Dim j As Integer
            ' Walks backwards so removals do not shift unvisited indices. For example, with
            ' members for zones A, B and C and a new collection {A, C}, only B's member is
            ' removed.
            For j = Members.Count - 1 To 0 Step - 1
                Dim tpsm As npoOneZoneCAVMember = Members(j)
                If Not Zones.Contains(tpsm.Zone) Then Members.Remove(tpsm)
            Next j

            Dim i As Integer
            For i = Zones.Count - 1 To 0 Step - 1
                Dim tz As Zone = Zones(i)

                'Make sure system is set
                tz.System = Me

                'Add Members that need it
                Dim tf As Boolean = False
                ' Linear search by reference. With Zones holding A, B and C and members only for A
                ' and B, no member matches C, tf stays False, and one member is added for C.
                For j = 0 To Members.Count - 1
                    If Members(j).Zone Is tz Then
                        tf = True
                        Exit For
                    End If
                Next j
                If Not tf Then
                    Dim tMember As New npoOneZoneCAVMember(Me)
                    tMember.Zone = tz
                    Members.Add(tMember)
                End If
            Next

            'Check Circuits
            For Each t In Members
                ' Every member, old and new, is set up again, so the fixed values below overwrite
                ' earlier edits each time Zones is assigned.
                SetupMember(t)
            Next
        End Set
    End Property

    Public Overrides Sub AddZone(ByVal _zone As Zone)
        ' A zone already in the list is ignored entirely, so calling AddZone twice for the same
        ' zone still leaves one member.
        If Not Zones.Contains(_zone) Then
            Zones.Add(_zone)
            _zone.System = Me
            'Add Member that need it
            Dim tf As Boolean = False
            For j = 0 To Members.Count - 1
                If Members.Item(j).Zone Is _zone Then
                    tf = True
                    Exit For
                End If
            Next j
            If Not tf Then
                Dim tpsm As New npoOneZoneCAVMember(Me)
                tpsm.Zone = _zone
                ' When a member already exists, the new one copies the first member's description
                ' and clones its six components. The very first zone added keeps default
                ' components.
                If Me.Members.Count > 0 Then
                    Dim tzm As npoOneZoneCAVMember = Me.Members.First
                    tpsm.Description = tzm.Description
                    tpsm.ExtractFan = tzm.ExtractFan.Clone(tpsm, Nothing, Nothing)
                    tpsm.FreshAirFan = tzm.FreshAirFan.Clone(tpsm, Nothing, Nothing)
                    tpsm.HeatingCoil = tzm.HeatingCoil.Clone(tpsm, Nothing, Nothing)
                    tpsm.CoolingCoil = tzm.CoolingCoil.Clone(tpsm, Nothing, Nothing)
                    tpsm.Exchanger = tzm.Exchanger.Clone(tpsm, Nothing, Nothing)
                    tpsm.PreHeatCoil = tzm.PreHeatCoil.Clone(tpsm, Nothing, Nothing)

                    ' Group links are copied one by one, each only when the first member has one,
                    ' so a missing source group never overwrites the clone's value.
                    If tzm.ExtractFan.ElecGroup IsNot Nothing Then tpsm.ExtractFan.ElecGroup = tzm.ExtractFan.ElecGroup
                    If tzm.FreshAirFan.ElecGroup IsNot Nothing Then tpsm.FreshAirFan.ElecGroup = tzm.FreshAirFan.ElecGroup
                    If tzm.HeatingCoil.HeatingGroup IsNot Nothing Then tpsm.HeatingCoil.HeatingGroup = tzm.HeatingCoil.HeatingGroup
                    If tzm.CoolingCoil.CoolGroup IsNot Nothing Then tpsm.CoolingCoil.CoolGroup = tzm.CoolingCoil.CoolGroup
                    If tzm.PreHeatCoil.HeatingGroup IsNot Nothing Then tpsm.PreHeatCoil.HeatingGroup = tzm.PreHeatCoil.HeatingGroup
                    tpsm.InitComponents()
                    tpsm.Zone.System = Me
                End If
                Me.Members.Add(tpsm)
                ' SetupMember runs last, so the shared sources and fixed settings are applied on
                ' top of anything copied above.
                SetupMember(tpsm)
            End If
        End If
    End Sub

    'Setup new Member - Check circuit Set-Up
    Private Sub SetupMember(ByVal _mem As npoOneZoneCAVMember)
        ' The cooling coil uses the shared heat pump's refrigerant group, while the heating and
        ' preheat coils both use the same fuel group.
        _mem.CoolingCoil.RefrigerantGroup = coolCircField.RefrigerantGroup
        _mem.HeatingCoil.FuelGroup = heatCircField
        _mem.PreHeatCoil.FuelGroup = heatCircField
        _mem.CoolingCoil.SizeFraction = 1.15
        _mem.HeatingCoil.SizeFraction = 1.25
        ' Both coils use 20 °F converted by DeltaT_CfromF; as a temperature difference this is
        ' about 11.1 °C (20 × 5/9).
        _mem.CoolingCoil.DeltaT = tpdxMisc.DeltaT_CfromF(20)
        _mem.HeatingCoil.DeltaT = tpdxMisc.DeltaT_CfromF(20)
        _mem.Exchanger.SensibleEfficiency = 50 / 100
        _mem.Exchanger.LatentEfficiency = 50 / 100
        _mem.Exchanger.EnthLatentExchange = True
        ' 70 °F is about 21.1 °C, since (70 − 32) × 5/9 ≈ 21.1.
        _mem.Optimiser.HighLimitShutoff = tpdxMisc.Temperature_CfromF(70)
        _mem.Optimiser.SpecialOptions = 1
    End Sub

    ''' <summary>
    ''' Removes the group(s) from the PlantRoom
    ''' </summary>
    Public Overrides Sub ClearSystem(newType As tpdxEnums.SystemType)

        'Check Group Removal
        If MustClearSeparate(Me) Then
            ' The refrigerant group and its circuit are removed together, and only when
            ' MustClearSeparate allows it for this system.
            Project.Plantroom.RefrigerantGroups.Remove(coolCircField.RefrigerantGroup)
            Project.Plantroom.Circuits.Remove(coolCircField)
        End If
        If MustClearShared(Me, newType, GetNPOSharedPlant(tpdxEnums.GroupType.Fuel)) Then
            Project.Plantroom.FuelGroups.Remove(heatCircField)
        End If
    End Sub

    ''' <summary>
    ''' Updates the property transfer
    ''' </summary>
    Public Overrides Sub UpdatePropertyTransferStore()
        ' Creates a fresh empty store, which ApplyPropertyTransferStore then discards, so this
        ' type carries no values across.
        Me.PropertyTransferStore = New PropertyTransferStore
    End Sub


    ''' <summary>
    ''' Applies the property transfer
    ''' </summary>
    Public Overrides Sub ApplyPropertyTransferStore()
        Me.PropertyTransferStore = Nothing
    End Sub

    ''' <summary>
    ''' Sets the internal values
    ''' </summary>
    Public Sub SetCoolCirc(ByVal y As hcHeatPump)
        coolCircField = y
    End Sub
    Public Sub SetHeatCirc(ByVal y As FuelGroup)
        heatCircField = y
    End Sub

    ''' <summary>
    ''' Serialisation
    ''' </summary>
    ''' <param name="node">Serialise Node</param>
    Public Overrides Sub Serialise(ByVal node As XmlWrapper)
        'Base
        MyBase.Serialise(node)

        'System Components
        node.SerialiseIndex("coolCirc", Project.Plantroom.Circuits, coolCircField, AddressOf SetCoolCirc)
        ' The heating index points into Plantroom.FuelGroups, whereas the cooling index points
        ' into Plantroom.Circuits.
        node.SerialiseIndex("heatCirc", Project.Plantroom.FuelGroups, heatCircField, AddressOf SetHeatCirc)

        'Init Components
        If node.Type = XmlWrapper.WRType.Read Then
            InitComponents()
        End If

    End Sub

End Class

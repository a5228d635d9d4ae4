''' <summary>
''' Models a one-zone CAV system whose cooling, heating and preheat coils all draw on the
''' refrigerant group of one locked heat-pump circuit. The two-argument constructor shares that
''' circuit between npoPTHP systems. Zones and AddZone keep one member per zone and then call
''' SetupMember, which links the coils to that group and applies fixed sizing, exchanger and
''' mixing-box settings. ClearSystem removes the group and circuit from the plantroom when
''' MustClearSeparate allows, and Serialise stores the circuit as an index into Plantroom.Circuits.
''' </summary>
Public Class npoPTHP
    Inherits npoOneZoneCAV

    Public Sub New(ByVal model As Model)
        MyBase.New(model)
    End Sub


    ''' <summary>
    ''' With CreateNewCircuits False, circField stays Nothing and must be set through SetCirc or
    ''' Serialise before any zone is assigned, since SetupMember reads circField.RefrigerantGroup.
    ''' </summary>
    Public Sub New(ByVal model As Model, ByVal CreateNewCircuits As Boolean)
        MyBase.New(model)
        If CreateNewCircuits Then

            'Search for an existing circuit
            Dim bAddCirc As Boolean = True
            Dim tRef As RefGroup = Nothing
            ' Only the first other system whose runtime type is exactly npoPTHP is reused, and Me
            ' is skipped.
            For Each z As HVACSystem In model.Systems
                If Not (z Is Me) AndAlso z.GetType Is GetType(npoPTHP) Then
                    bAddCirc = False
                    Dim tsys As npoPTHP = z
                    circField = tsys.Circuit
                    tRef = circField.RefrigerantGroup
                    Exit For
                End If
            Next

            ' Reached only when no other npoPTHP exists. Unlike the npoPSZAC and npoPTAC circuits,
            ' this refrigerant group is not marked cooling-only, because SetupMember also connects
            ' heating coils to it.
            If bAddCirc Then
                tRef = New RefGroup(model.Plantroom)
                circField = New hcHeatPump(model.Plantroom, tRef, True, 2)
                circField.Locked = True
                model.Plantroom.Circuits.Add(circField)
                ' These fractions, 1.15 and 1.25, are the same values SetupMember gives the
                ' cooling and heating coils.
                circField.HeatPump.CoolingSizeFraction = 1.15
                circField.HeatPump.HeatingSizeFraction = 1.25
            End If
        End If
    End Sub

    'Cooling Field
    Private circField As hcHeatPump = Nothing
    ''' <summary>
    ''' Other npoPTHP constructors read this to share the heat pump; it is Nothing until created,
    ''' reused or set.
    ''' </summary>
    Public ReadOnly Property Circuit() As BaseCircuit
        Get
            Return circField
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

    <OurCategory("LBL_System"), System.ComponentModel.Browsable(False)>
    Public Overrides ReadOnly Property Type() As tpdxEnums.SystemType
        Get
            Return tpdxEnums.SystemType.sysBaseline2
        End Get
    End Property

    <System.ComponentModel.Browsable(False)>
    Public Overrides ReadOnly Property TypeStr As String
        Get
            Return tpdxMisc.FmtStr("FMT_BaselineSystemNo", "2")
        End Get
    End Property

    'Set Zones - Clear Zones from this system
    Public Overrides Property Zones() As System.Collections.ObjectModel.Collection(Of Zone)
        Get
            Return ZonesField
        End Get
        Set(ByVal value As System.Collections.ObjectModel.Collection(Of Zone))
            ' The base setter runs first so that Zones below refers to the new collection.
            MyBase.Zones = value

            'Remove Systems that need it
            Dim j As Integer
            ' Walks backwards so that removals do not shift the indices still to be visited.
            For j = Members.Count - 1 To 0 Step -1
                Dim tpsm As npoOneZoneCAVMember = Members(j)
                If Not Zones.Contains(tpsm.Zone) Then Members.Remove(tpsm)
            Next j

            Dim i As Integer
            For i = Zones.Count - 1 To 0 Step -1
                Dim tz As Zone = Zones(i)

                'Make sure system is set
                tz.System = Me

                'Add Members that need it
                Dim tf As Boolean = False
                ' Reference search. With members for zones A and B and Zones holding A, B and C,
                ' no match is found for C, so one member is added for it.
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
                ' All members are set up again, so the fixed values overwrite earlier edits each
                ' time Zones is assigned.
                SetupMember(t)
            Next
        End Set
    End Property

    Public Overrides Sub AddZone(ByVal _zone As Zone)
        ' A zone already listed is ignored, so a repeated call adds no second member.
        If Not Zones.Contains(_zone) Then
            Zones.Add(_zone)
            _zone.System = Me
            'Add Member that need it
            Dim tf As Boolean = False
            For j = 0 To Members.Count - 1
                If Members(j).Zone Is _zone Then
                    tf = True
                    Exit For
                End If
            Next j
            If Not tf Then
                Dim tpsm As New npoOneZoneCAVMember(Me)
                tpsm.Zone = _zone
                ' When members exist, the first one is the template: its description is copied and
                ' its six components cloned. The first zone ever added keeps defaults.
                If Me.Members.Count > 0 Then
                    Dim tzm As npoOneZoneCAVMember = Me.Members.First
                    tpsm.Description = tzm.Description
                    tpsm.ExtractFan = tzm.ExtractFan.Clone(tpsm, Nothing, Nothing)
                    tpsm.FreshAirFan = tzm.FreshAirFan.Clone(tpsm, Nothing, Nothing)
                    tpsm.HeatingCoil = tzm.HeatingCoil.Clone(tpsm, Nothing, Nothing)
                    tpsm.CoolingCoil = tzm.CoolingCoil.Clone(tpsm, Nothing, Nothing)
                    tpsm.Exchanger = tzm.Exchanger.Clone(tpsm, Nothing, Nothing)
                    tpsm.PreHeatCoil = tzm.PreHeatCoil.Clone(tpsm, Nothing, Nothing)

                    ' Each group link is copied only when the template has one, so a Nothing group
                    ' never overwrites the clone's value.
                    If tzm.ExtractFan.ElecGroup IsNot Nothing Then tpsm.ExtractFan.ElecGroup = tzm.ExtractFan.ElecGroup
                    If tzm.FreshAirFan.ElecGroup IsNot Nothing Then tpsm.FreshAirFan.ElecGroup = tzm.FreshAirFan.ElecGroup
                    If tzm.HeatingCoil.HeatingGroup IsNot Nothing Then tpsm.HeatingCoil.HeatingGroup = tzm.HeatingCoil.HeatingGroup
                    If tzm.CoolingCoil.CoolGroup IsNot Nothing Then tpsm.CoolingCoil.CoolGroup = tzm.CoolingCoil.CoolGroup
                    If tzm.PreHeatCoil.HeatingGroup IsNot Nothing Then tpsm.PreHeatCoil.HeatingGroup = tzm.PreHeatCoil.HeatingGroup
                    tpsm.InitComponents()
                    tpsm.Zone.System = Me
                End If
                Me.Members.Add(tpsm)
                ' SetupMember runs after adding, so the shared group and fixed settings replace
                ' anything copied above.
                SetupMember(tpsm)
            End If
        End If
    End Sub

    'Setup new Member - Check Member setup
    Private Sub SetupMember(ByVal _mem As npoOneZoneCAVMember)

        ' All three coils point at the same refrigerant group, so replacing circField through
        ' SetCirc changes both heating and cooling supply once SetupMember runs again.
        _mem.CoolingCoil.RefrigerantGroup = circField.RefrigerantGroup
        _mem.HeatingCoil.RefrigerantGroup = circField.RefrigerantGroup
        _mem.PreHeatCoil.RefrigerantGroup = circField.RefrigerantGroup
        _mem.CoolingCoil.SizeFraction = 1.15      'Sizing
        _mem.HeatingCoil.SizeFraction = 1.25      'Sizing
        ' 20 °F converted by DeltaT_CfromF is about 11.1 °C as a temperature difference (20 ×
        ' 5/9).
        _mem.CoolingCoil.DeltaT = tpdxMisc.DeltaT_CfromF(20)
        _mem.HeatingCoil.DeltaT = tpdxMisc.DeltaT_CfromF(20)
        _mem.Exchanger.SensibleEfficiency = 50 / 100    'default efficiencies
        _mem.Exchanger.LatentEfficiency = 50 / 100
        _mem.Exchanger.EnthLatentExchange = True    'Enthalpy Exchanger
        _mem.Optimiser.Behaviour = tpdxEnums.MixingBoxType.MixingBox   'Mixing Box - Ventilation Control
    End Sub

    ''' <summary>
    ''' Removes the group(s) from the PlantRoom
    ''' </summary>
    Public Overrides Sub ClearSystem(newType As tpdxEnums.SystemType)

        'Check Group Removal
        If MustClearSeparate(Me) Then
            ' There is no separate heating group to remove, so only the refrigerant group and its
            ' heat-pump circuit are cleared.
            Project.Plantroom.RefrigerantGroups.Remove(circField.RefrigerantGroup)
            Project.Plantroom.Circuits.Remove(circField)
        End If
    End Sub

    ''' <summary>
    ''' Updates the property transfer
    ''' </summary>
    Public Overrides Sub UpdatePropertyTransferStore()
        ' Creates a fresh empty store that ApplyPropertyTransferStore then discards, so no values
        ' are carried across for this type.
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
    Public Sub SetCirc(ByVal y As hcHeatPump)
        circField = y
    End Sub

    ''' <summary>
    ''' Serialisation
    ''' </summary>
    ''' <param name="node">Serialise Node</param>
    Public Overrides Sub Serialise(ByVal node As XmlWrapper)
        'Base
        MyBase.Serialise(node)

        'System Components
        node.SerialiseIndex("circ", Project.Plantroom.Circuits, circField, AddressOf SetCirc)

        'Init Components
        If node.Type = XmlWrapper.WRType.Read Then
            InitComponents()
        End If

    End Sub


End Class

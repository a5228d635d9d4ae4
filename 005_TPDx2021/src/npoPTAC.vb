''' <summary>
''' Models a one-zone CAV system cooled by a locked, cooling-only heat-pump circuit, which the
''' two-argument constructor shares between npoPTAC systems. Heating comes from the npoHeating
''' circuit returned by tpdxMisc.GetNPOSharedHotWaterCircuit. Zones and AddZone keep one member per
''' zone and then call SetupMember. SetupMember links cooling coils to the heat pump's refrigerant
''' group and heating and preheat coils to the hot-water circuit's HeatGroup, then applies fixed
''' sizing, exchanger, fan and mixing-box settings. ClearSystem removes those plantroom entries when
''' the base checks allow, and Serialise stores both circuits as indices into Plantroom.Circuits.
''' </summary>
Public Class npoPTAC
    Inherits npoOneZoneCAV

    Public Sub New(ByVal model As Model)
        MyBase.New(model)
    End Sub

    ''' <summary>
    ''' When CreateNewCircuits is False, both fields stay Nothing. They must be set through
    ''' SetCoolCirc, SetHeatCirc or Serialise before any zone is assigned, because SetupMember reads
    ''' coolCircField.RefrigerantGroup and heatCircField.HeatGroup.
    ''' </summary>
    Public Sub New(ByVal model As Model, ByVal CreateNewCircuits As Boolean)
        MyBase.New(model)
        If CreateNewCircuits Then

            'Search for an existing circuit
            Dim bAddCirc As Boolean = True
            Dim tRef As RefGroup = Nothing
            ' Only the first other system whose runtime type is exactly npoPTAC is reused. Me is
            ' excluded so a system never copies its own empty field.
            For Each z As HVACSystem In model.Systems
                If Not (z Is Me) AndAlso z.GetType Is GetType(npoPTAC) Then
                    bAddCirc = False
                    Dim tsys As npoPTAC = z
                    coolCircField = tsys.CoolCircuit
                    tRef = coolCircField.RefrigerantGroup
                    Exit For
                End If
            Next

            ' Reached only when no other npoPTAC exists; the circuit made here becomes the one
            ' later npoPTAC constructors reuse.
            If bAddCirc Then
                tRef = New RefGroup(Project.Plantroom)
                coolCircField = New hcHeatPump(Project.Plantroom, tRef, True, 1)
                coolCircField.Locked = True
                coolCircField.RefrigerantGroup.CoolingOnly = True
                model.Plantroom.Circuits.Add(coolCircField)
                ' These heat-pump fractions, 1.15 for cooling and 1.25 for heating, are the same
                ' values SetupMember gives the member coils.
                coolCircField.HeatPump.CoolingSizeFraction = 1.15
                coolCircField.HeatPump.HeatingSizeFraction = 1.25
            End If

            ' The hot-water circuit is fetched whether or not the heat pump was reused, so each
            ' system built with new circuits gets one.
            heatCircField = tpdxMisc.GetNPOSharedHotWaterCircuit(Me, True)
        End If
    End Sub

    'Cooling Circuit Field
    Private coolCircField As hcHeatPump = Nothing
    Public ReadOnly Property CoolCircuit() As BaseCircuit
        Get
            Return coolCircField
        End Get
    End Property

    'Heating Circuit Field
    Private heatCircField As npoHeating = Nothing
    ''' <summary>
    ''' Exposes the npoHeating circuit; SetupMember and ClearSystem work with its HeatGroup rather
    ''' than with the circuit itself.
    ''' </summary>
    Public ReadOnly Property HeatCircuit() As BaseCircuit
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

    <OurCategory("LBL_System"), System.ComponentModel.Browsable(False)>
    Public Overrides ReadOnly Property Type() As tpdxEnums.SystemType
        Get
            Return tpdxEnums.SystemType.sysBaseline1
        End Get
    End Property

    <System.ComponentModel.Browsable(False)>
    Public Overrides ReadOnly Property TypeStr As String
        Get
            Return tpdxMisc.FmtStr("FMT_BaselineSystemNo", "1")
        End Get
    End Property

    'Set Zones - Clear Zones from this system
    Public Overrides Property Zones() As System.Collections.ObjectModel.Collection(Of Zone)
        Get
            Return ZonesField
        End Get
        Set(ByVal value As System.Collections.ObjectModel.Collection(Of Zone))
            ' The base setter runs first so that Zones below already refers to the new collection.
            MyBase.Zones = value

            'Remove Systems that need it
            Dim j As Integer
            ' Iterates backwards so that removing a member does not shift the indices still to be
            ' visited.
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
                ' Reference search. If Zones holds A, B and C but members exist only for A and B,
                ' tf stays False for C and one member is created for it.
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
                ' Every member is set up again, so the fixed values in SetupMember replace earlier
                ' edits whenever Zones is assigned.
                SetupMember(t)
            Next
        End Set
    End Property


    Public Overrides Sub AddZone(ByVal _zone As Zone)
        ' A zone already present is ignored, so a repeated call for the same zone adds no second
        ' member.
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
                ' An existing first member serves as the template: its description is copied and
                ' its six components cloned. The first zone ever added keeps default components.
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
                    ' never replaces what the clone holds.
                    If tzm.ExtractFan.ElecGroup IsNot Nothing Then tpsm.ExtractFan.ElecGroup = tzm.ExtractFan.ElecGroup
                    If tzm.FreshAirFan.ElecGroup IsNot Nothing Then tpsm.FreshAirFan.ElecGroup = tzm.FreshAirFan.ElecGroup
                    If tzm.HeatingCoil.HeatingGroup IsNot Nothing Then tpsm.HeatingCoil.HeatingGroup = tzm.HeatingCoil.HeatingGroup
                    If tzm.CoolingCoil.CoolGroup IsNot Nothing Then tpsm.CoolingCoil.CoolGroup = tzm.CoolingCoil.CoolGroup
                    If tzm.PreHeatCoil.HeatingGroup IsNot Nothing Then tpsm.PreHeatCoil.HeatingGroup = tzm.PreHeatCoil.HeatingGroup
                    tpsm.InitComponents()
                    tpsm.Zone.System = Me
                End If
                Me.Members.Add(tpsm)
                ' SetupMember is applied after adding, so shared circuits and fixed settings take
                ' effect on top of the copied values.
                SetupMember(tpsm)
            End If
        End If
    End Sub

    'Setup new 1 Zone CAV Member - Check circuit Set-Up
    Private Sub SetupMember(ByVal _mem As npoOneZoneCAVMember)
        ' Heating and preheat coils read heatCircField.HeatGroup, so heatCircField must be set
        ' before any member is set up.
        _mem.CoolingCoil.RefrigerantGroup = coolCircField.RefrigerantGroup
        _mem.HeatingCoil.HeatingGroup = heatCircField.HeatGroup
        _mem.PreHeatCoil.HeatingGroup = heatCircField.HeatGroup
        _mem.CoolingCoil.SizeFraction = 1.15
        _mem.HeatingCoil.SizeFraction = 1.25
        ' 20 °F, converted by DeltaT_CfromF, is about 11.1 °C as a temperature difference (20 ×
        ' 5/9).
        _mem.CoolingCoil.DeltaT = tpdxMisc.DeltaT_CfromF(20)
        _mem.HeatingCoil.DeltaT = tpdxMisc.DeltaT_CfromF(20)
        _mem.Exchanger.SensibleEfficiency = 50 / 100
        _mem.Exchanger.LatentEfficiency = 50 / 100
        _mem.Exchanger.EnthLatentExchange = True
        ' Unlike npoPSZAC, this type also fixes fan SFP, giving the fresh-air and extract fans the
        ' same value.
        _mem.FreshAirFan.SFP = 0.317832
        _mem.ExtractFan.SFP = 0.317832
        _mem.Optimiser.Behaviour = tpdxEnums.MixingBoxType.MixingBox   'Mixing Box - Ventilation Control

    End Sub

    ''' <summary>
    ''' Removes the group(s) from the PlantRoom
    ''' </summary>
    Public Overrides Sub ClearSystem(newType As tpdxEnums.SystemType)

        'Check Group Removal
        If MustClearSeparate(Me) Then
            Project.Plantroom.RefrigerantGroups.Remove(coolCircField.RefrigerantGroup)
            Project.Plantroom.Circuits.Remove(coolCircField)
        End If
        If MustClearShared(Me, newType, GetNPOSharedPlant(tpdxEnums.GroupType.Heating)) Then
            ' When MustClearShared allows it for the heating plant, both the HeatGroup and the
            ' hot-water circuit carrying it are removed.
            Project.Plantroom.HeatGroups.Remove(heatCircField.HeatGroup)
            Project.Plantroom.Circuits.Remove(heatCircField)
        End If
    End Sub

    ''' <summary>
    ''' Updates the property transfer
    ''' </summary>
    Public Overrides Sub UpdatePropertyTransferStore()
        ' Creates a fresh empty store, which ApplyPropertyTransferStore then discards, so nothing
        ' is carried across for this type.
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
    Public Sub SetHeatCirc(ByVal y As npoHeating)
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
        ' The heating index points into Plantroom.Circuits, the same list as the heat pump,
        ' because heatCircField is a circuit here.
        node.SerialiseIndex("heatCirc", Project.Plantroom.Circuits, heatCircField, AddressOf SetHeatCirc)

        'Init Components
        If node.Type = XmlWrapper.WRType.Read Then
            InitComponents()
        End If

    End Sub


End Class

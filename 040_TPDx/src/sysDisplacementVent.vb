' Models a displacement ventilation system in which each zone gets a member holding its own
' extract fan, fresh-air fan, heating and cooling coils, heat exchanger, pre-heat coil and zone
' heating. Setting Zones or calling AddZone keeps the member list matched to the zone list and
' points each zone's System back at this object. Export writes the system into a TPD plant room.
' For the UKBR client each member becomes its own TPD system with its own controllers. Otherwise
' one template system is built from the first member and wrapped in a component group repeated
' once per member, and a second pass writes each member's values into its copy. Clone, the
' property transfer store methods and Serialise copy or rebuild member components.
Imports System.Collections.ObjectModel
Imports TPDx.tpdxEnums

Public Class sysDisplacementVent
    Inherits HVACSystem

    ''' <summary>
    ''' Supplies the localised label returned by TypeStr, which also prefixes exported system names.
    ''' </summary>
    Private rm As Resources.ResourceManager = My.Resources.ResourceManager


    <OurCategory("LBL_System")>
    <System.ComponentModel.Browsable(False)>
    Public Overrides ReadOnly Property Type() As SystemType
        Get
            Return SystemType.sysDisplacementVent
        End Get
    End Property

    <System.ComponentModel.Browsable(False)>
    Public Overrides ReadOnly Property TypeStr() As String
        Get
            Return rm.GetString("LBL_DisplacementVentilation")
        End Get
    End Property

    <OurCategory("LBL_System")>
    <System.ComponentModel.Browsable(False)>
    Public Overrides Property Zones() As Collection(Of Zone)
        Get
            Return ZonesField
        End Get
        Set(value As Collection(Of Zone))
            ' The loops below read Zones, whose getter returns ZonesField, so they work on
            ' whatever the base setter stored.
            MyBase.Zones = value
            ' Remove redundant systems first
            For i As Integer = Members.Count - 1 To 0 Step -1
                Dim mbr As sysDisplacementVentMember = Members(i)
                If Not Zones.Contains(mbr.Zone) Then
                    Members.Remove(mbr)
                End If
            Next
            ' Add missing members
            For i As Integer = Zones.Count - 1 To 0 Step -1
                Dim z As Zone = Zones(i)
                z.System = Me
                Dim bFound As Boolean = False
                ' Matching uses reference identity, so a member counts only if it holds this exact
                ' Zone object.
                For j As Integer = 0 To Members.Count - 1
                    If Members(j).Zone Is z Then
                        bFound = True
                        Exit For
                    End If
                Next
                If Not bFound Then
                    Dim m As New sysDisplacementVentMember(Me, False)
                    m.Zone = z
                    Members.Add(m)
                End If
            Next
        End Set
    End Property

    Public Overrides Sub AddZone(ByVal _zone As Zone)

        ' A zone already in the list is ignored, so it never gets a second member.
        If Zones.Contains(_zone) Then
            Exit Sub
        End If
        Zones.Add(_zone)
        _zone.System = Me
        ' If a member for this zone already exists, the zone is only attached and no new member is
        ' made.
        Dim bFound As Boolean = False
        For i As Integer = 0 To Members.Count - 1
            If Members(i).Zone Is _zone Then
                bFound = True
                Exit For
            End If
        Next
        If bFound Then
            Exit Sub
        End If
        Dim m As New sysDisplacementVentMember(Me, False)
        m.Zone = _zone
        ' When other members exist, the new member copies the first member's description and
        ' clones each of its components, so a new zone starts with the same equipment settings.
        ' The Nothing arguments mean no design-condition or group remapping takes place in the
        ' clone.
        If Members.Count > 0 Then
            With DirectCast(DirectCast(Members, IEnumerable(Of HVACSystemMember)).First, sysDisplacementVentMember)
                m.Description = .Description
                ' Replicate energy components of first system
                m.ExtractFan = .ExtractFan.Clone(Me, Nothing, Nothing, Nothing)
                m.FreshAirFan = .FreshAirFan.Clone(Me, Nothing, Nothing, Nothing)
                m.HeatingCoil = .HeatingCoil.Clone(Me, Nothing, Nothing, Nothing)
                m.CoolingCoil = .CoolingCoil.Clone(Me, Nothing, Nothing, Nothing)
                m.Exchanger = .Exchanger.Clone(Me, Nothing, Nothing, Nothing)
                m.PreHeatCoil = .PreHeatCoil.Clone(Me, Nothing, Nothing, Nothing)
                m.ZoneHeating = .ZoneHeating.Clone(Me, Nothing, Nothing, Nothing)
                ' Groups are assigned by reference and only when the first member has one, so the
                ' new member's components join the same electrical, heating and cooling groups
                ' instead of keeping whatever the clone produced.
                If .ExtractFan.ElecGroup IsNot Nothing Then m.ExtractFan.ElecGroup = .ExtractFan.ElecGroup
                If .FreshAirFan.ElecGroup IsNot Nothing Then m.FreshAirFan.ElecGroup = .FreshAirFan.ElecGroup
                If .HeatingCoil.HeatingGroup IsNot Nothing Then m.HeatingCoil.HeatingGroup = .HeatingCoil.HeatingGroup
                If .CoolingCoil.CoolGroup IsNot Nothing Then m.CoolingCoil.CoolGroup = .CoolingCoil.CoolGroup
                If .PreHeatCoil.HeatingGroup IsNot Nothing Then m.PreHeatCoil.HeatingGroup = .PreHeatCoil.HeatingGroup
                If .ZoneHeating.Group IsNot Nothing Then m.ZoneHeating.Group = .ZoneHeating.Group
                ' Runs after every component is replaced, then the coils' ParentObject is pointed
                ' at this system.
                m.InitComponents()
                m.HeatingCoil.ParentObject = Me
                m.CoolingCoil.ParentObject = Me
                m.Zone.System = Me
            End With
        End If
        ' With no existing members, the member is added with the components made by its
        ' constructor.
        Members.Add(m)
    End Sub

    Public Overrides Sub Export(doc As TPD.TPDDoc, plant As TPD.PlantRoom)
        ' UKBR Studio gets one TPD system per member; every other client gets one grouped system.
        If tpdxGlobals.LaunchClient = LaunchClientType.UKBRStudio Then
            ExportUKBR(doc, plant)
        Else
            ExportOther(doc, plant)
        End If
    End Sub

    ''' <summary>
    ''' Creates one TPD system per member, stores that system's GUID on the member and names it
    ''' after the type label and the zone.
    ''' </summary>
    Public Sub ExportUKBR(doc As TPD.TPDDoc, plant As TPD.PlantRoom)
        For Each mbr As sysDisplacementVentMember In Members
            ' Ensure equal flow rates
            mbr.ExtractFan.FlowRate = mbr.FreshAirFan.FlowRate
            Dim s As TPD.System = plant.AddSystem
            mbr.GUID = s.GUID
            s.Multiplicity = mbr.Multiplicity
            s.Name = TypeStr & " - " & mbr.Zone.Name
            Dim jctExhaust As TPD.Junction = s.AddJunction()
            Dim jctFresh As TPD.Junction = s.AddJunction()
            Dim hc As TPD.HeatingCoil = mbr.HeatingCoil.Export(s, True)
            Dim cc As TPD.CoolingCoil = mbr.CoolingCoil.Export(s, True)
            Dim hx As TPD.Exchanger = mbr.Exchanger.Export(s, True)
            Dim supplyFan As TPD.Fan = mbr.FreshAirFan.Export(s, True)
            Dim extractFan As TPD.Fan = mbr.ExtractFan.Export(s, True)
            Dim sz As TPD.SystemZone = mbr.Zone.Export(s, True)
            Dim zh As TPD.ZoneComponent = mbr.ZoneHeating.Export(sz, True)
            sz.DisplacementVent = -1
            Dim ctrlHeat As TPD.Controller = s.AddController()
            Dim ctrlCool As TPD.Controller = s.AddController()
            Dim ctrlDV As TPD.Controller = s.AddController()
            ' Schematic coordinates; ExportOther uses the same layout.
            jctExhaust.SetPosition(100, 110)
            jctFresh.SetPosition(100, 190)
            hc.SetPosition(380, 100)
            cc.SetPosition(340, 100)
            hx.SetPosition(160, 100)
            supplyFan.SetPosition(440, 100)
            extractFan.SetPosition(240, 190)
            sz.SetPosition(630, 80)
            ctrlHeat.SetPosition(490, 140)
            ctrlCool.SetPosition(520, 160)
            ctrlDV.SetPosition(330, 60)
            extractFan.SetDirection(CType(1, TPD.tpdDirection))
            jctFresh.SetDirection(CType(1, TPD.tpdDirection))

            ' The pre-heat coil is exported only when enabled and sits between jctExhaust and
            ' exchanger port 1; otherwise jctExhaust connects straight to the exchanger.
            If mbr.PreHeatCoil.Enabled Then
                Dim ph As TPD.HeatingCoil = mbr.PreHeatCoil.Export(s, True)
                ph.SetPosition(130, 100)
                s.AddDuct(jctExhaust, 1, ph, 1)
                s.AddDuct(ph, 1, hx, 1)
            Else
                s.AddDuct(jctExhaust, 1, hx, 1)
            End If
            ' Supply chain continues exchanger side 1, cooling coil, heating coil, supply fan,
            ' zone; the return runs zone, extract fan, exchanger side 2, jctFresh.
            s.AddDuct(hx, 1, cc, 1)
            s.AddDuct(cc, 1, hc, 1)
            Dim ductFresh As TPD.Duct = s.AddDuct(hc, 1, supplyFan, 1)
            Dim ductFAfromZone As TPD.Duct = s.AddDuct(supplyFan, 1, sz, 1)
            Dim ductIn As TPD.Duct = s.AddDuct(sz, 1, extractFan, 1)
            s.AddDuct(extractFan, 1, hx, 2)
            s.AddDuct(hx, 2, jctFresh, 1)
            ductIn.AddNode(730, 110)
            ductIn.AddNode(730, 210)
            ' Heating and cooling controllers act on their coils and both sense the duct from the
            ' supply fan to the zone; the DV controller acts on the exchanger and senses the duct
            ' between the heating coil and the supply fan.
            Dim CA1 As TPD.ControlArc = ctrlHeat.AddControlArc(hc)
            Dim CA2 As TPD.ControlArc = ctrlCool.AddControlArc(cc)
            Dim CA3 As TPD.ControlArc = ctrlDV.AddControlArc(hx)
            Dim SA1 As TPD.SensorArc = ctrlHeat.AddSensorArc(ductFAfromZone)
            Dim SA2 As TPD.SensorArc = ctrlCool.AddSensorArc(ductFAfromZone)
            Dim SA3 As TPD.SensorArc = ctrlDV.AddSensorArc(ductFresh)
            CA1.AddNode(390, 150)
            CA2.AddNode(350, 170)
            CA3.AddNode(180, 70)
            SA2.AddNode(565, 170)
            SA1.AddNode(565, 150)
            SA3.AddNode(420, 70)
            ctrlCool.Band = 1
            ctrlCool.ControlType = 0
            ctrlCool.Gradient = 1
            ctrlCool.Max = 1
            ctrlCool.Min = 0
            ctrlCool.SensorArc1 = SA2
            ctrlCool.SensorType = 1
            ' The cooling setpoint sits 8 below the zone upper limit, e.g. an upper limit of 26
            ' gives 18, while heating uses the lower limit directly; the gradients have opposite
            ' signs (+1 and -1).
            ctrlCool.Setpoint = mbr.Zone.UpperLimit - 8
            ctrlHeat.Band = 1
            ctrlHeat.ControlType = 0
            ctrlHeat.Gradient = -1
            ctrlHeat.Max = 1
            ctrlHeat.Min = 0
            ctrlHeat.SensorArc1 = SA1
            ctrlHeat.SensorType = 1
            ctrlHeat.Setpoint = mbr.Zone.LowerLimit
            ctrlDV.ControlType = 2
            ctrlDV.Setpoint = 0
            ctrlDV.SensorArc1 = SA3
            Dim dt As TPD.PlantDayType
            ' Each controller is attached to every day type in the calendar, which is indexed from
            ' 1 to the count.
            Dim numDayTypes As Integer = doc.EnergyCentre.GetCalendar.GetDayTypeCount
            For i As Integer = 1 To numDayTypes
                dt = doc.EnergyCentre.GetCalendar.GetDayType(i)
                ctrlCool.AddDayType(dt)
                ctrlHeat.AddDayType(dt)
                ctrlDV.AddDayType(dt)
            Next

            ' Sets bit 1 of the exchanger flags only for the UKBR client when the model's
            ' regulations country is NI.
            If tpdxGlobals.LaunchClient = LaunchClientType.UKBRStudio AndAlso Model.RegsCountry = RegsType.NI Then
                hx.Flags = hx.Flags Or 1
            End If

            ' When the fresh-air fan type is Sized, both exported fans get the same design flow
            ' type.
            If tpdxGlobals.LaunchClient <> LaunchClientType.UKBRStudio Then
                If mbr.FreshAirFan.FanType = FanType.Sized Then
                    supplyFan.DesignFlowType = 2
                    extractFan.DesignFlowType = 2
                End If
            End If
        Next
    End Sub 'Export

    ''' <summary>
    ''' Builds a single TPD system for the whole object from Members(0), so at least one member is
    ''' needed or the indexer throws. The GUID is stored on the system object, not on members.
    ''' </summary>
    Public Sub ExportOther(doc As TPD.TPDDoc, plant As TPD.PlantRoom)
        Dim lSystem As TPD.System = plant.AddSystem
        GUID = lSystem.GUID
        lSystem.Name = TypeStr & " - " & Name
        Dim lMember As sysDisplacementVentMember = Members(0)
        Dim jctExhaust As TPD.Junction = lSystem.AddJunction()
        Dim jctFresh As TPD.Junction = lSystem.AddJunction()
        ' Coils and fans are created bare here; each member's settings are written into its group
        ' copy in the second pass, whereas the exchanger and pre-heat coil come from the first
        ' member.
        Dim hc As TPD.HeatingCoil = lSystem.AddHeatingCoil()
        Dim cc As TPD.CoolingCoil = lSystem.AddCoolingCoil()
        Dim hx As TPD.Exchanger = lMember.Exchanger.Export(lSystem, True)
        Dim supplyFan As TPD.Fan = lSystem.AddFan()
        Dim extractFan As TPD.Fan = lSystem.AddFan()
        Dim sz As TPD.SystemZone = lSystem.AddSystemZone
        Dim ph As TPD.HeatingCoil
        sz.DisplacementVent = -1
        Dim ctrlDV As TPD.Controller = lSystem.AddController()
        jctExhaust.SetPosition(100, 110)
        jctFresh.SetPosition(100, 190)
        hc.SetPosition(380, 100)
        cc.SetPosition(340, 100)
        hx.SetPosition(160, 100)
        supplyFan.SetPosition(440, 100)
        extractFan.SetPosition(240, 190)
        sz.SetPosition(630, 80)
        ctrlDV.SetPosition(330, 60)
        extractFan.SetDirection(CType(1, TPD.tpdDirection))
        jctFresh.SetDirection(CType(1, TPD.tpdDirection))

        If lMember.PreHeatCoil.Enabled Then
            ph = lMember.PreHeatCoil.Export(lSystem, True)
            ph.SetPosition(130, 100)
            lSystem.AddDuct(jctExhaust, 1, ph, 1)
            lSystem.AddDuct(ph, 1, hx, 1)
        Else
            lSystem.AddDuct(jctExhaust, 1, hx, 1)
        End If
        lSystem.AddDuct(hx, 1, cc, 1)
        lSystem.AddDuct(cc, 1, hc, 1)
        Dim ductFresh As TPD.Duct = lSystem.AddDuct(hc, 1, supplyFan, 1)
        Dim ductFAfromZone As TPD.Duct = lSystem.AddDuct(supplyFan, 1, sz, 1)
        Dim ductIn As TPD.Duct = lSystem.AddDuct(sz, 1, extractFan, 1)
        lSystem.AddDuct(extractFan, 1, hx, 2)
        lSystem.AddDuct(hx, 2, jctFresh, 1)
        ductIn.AddNode(730, 110)
        ductIn.AddNode(730, 210)
        Dim CA2 As TPD.ControlArc = ctrlDV.AddControlArc(hx)
        Dim SA2 As TPD.SensorArc = ctrlDV.AddSensorArc(ductFresh)
        CA2.AddNode(180, 70)
        SA2.AddNode(420, 70)
        ctrlDV.ControlType = 2
        ctrlDV.Setpoint = 0
        ctrlDV.SensorArc1 = SA2

        'temp control
        Dim ctrlTemp As TPD.Controller = lSystem.AddController()
        ctrlTemp.SetPosition(580, 150)
        Dim sa3 As TPD.SensorArc = ctrlTemp.AddSensorArcToComponent(sz, 1)
        sa3.AddNode(645, 160)
        Dim CA4 As TPD.ControlArc = ctrlTemp.AddControlArc(hc)
        CA4.AddNode(390, 160)
        ctrlTemp.Band = 0.5
        ctrlTemp.ControlType = 0
        ctrlTemp.Gradient = -1
        ctrlTemp.Max = 1
        ctrlTemp.Min = 0
        ctrlTemp.SensorArc1 = sa3
        ctrlTemp.SensorType = 8
        ctrlTemp.SensorPresetType = 1

        'humidity
        Dim ctrlRH As TPD.Controller = lSystem.AddController()
        ctrlRH.SetPosition(580, 180)
        Dim sa4 As TPD.SensorArc = ctrlRH.AddSensorArcToComponent(sz, 1)
        sa4.AddNode(645, 190)
        Dim ca5 As TPD.ControlArc = ctrlRH.AddControlArc(cc)
        ca5.AddNode(350, 190)
        ctrlRH.Band = 0.5
        ctrlRH.ControlType = 0
        ctrlRH.Gradient = 0
        ctrlRH.Max = 1
        ctrlRH.Min = 0
        ctrlRH.SensorArc1 = sa4
        ctrlRH.SensorType = 8
        ctrlRH.SensorPresetType = 2

        'Add this control system to day types
        Dim nDayTypes As Integer = doc.EnergyCentre.GetCalendar.GetDayTypeCount
        For i As Integer = 1 To nDayTypes
            Dim dt As TPD.PlantDayType = doc.EnergyCentre.GetCalendar.GetDayType(i)
            ctrlDV.AddDayType(dt)
            ctrlTemp.AddDayType(dt)
            ctrlRH.AddDayType(dt)
        Next
        If tpdxGlobals.LaunchClient <> LaunchClientType.UKBRStudio Then
            If lMember.FreshAirFan.FanType = FanType.Sized Then
                supplyFan.DesignFlowType = 2
                extractFan.DesignFlowType = 2
            End If
        End If
        ' The order of this array fixes the offsets used in the second pass: with one-based
        ' positions in each copy, the heating coil is 3, the cooling coil 4, the supply fan 6, the
        ' extract fan 7 and the zone 8.
        Dim comps() As TPD.SystemComponent = {jctExhaust, jctFresh, hc, cc, hx, supplyFan, extractFan, sz}

        ' Number of components in each repeated copy; it becomes 9 when the pre-heat coil is
        ' appended.
        Dim comCount As Short = 8
        If lMember.PreHeatCoil.Enabled Then
            ' Appends the pre-heat coil last so the earlier offsets are unchanged; ph was assigned
            ' under the same Enabled check above.
            ReDim Preserve comps(8)
            comps(8) = ph
            comCount = 9
        End If
        Dim ctrls() As TPD.Controller = {ctrlDV, ctrlTemp, ctrlRH}
        Dim compGrp As TPD.ComponentGroup = lSystem.AddGroup(comps, ctrls)
        ' One group copy per member, so member index k owns positions k*comCount+1 to
        ' k*comCount+comCount.
        compGrp.SetMultiplicity(Members.Count)

        'Properties must be set in SECOND pass through list of
        'members
        For Each mbr As sysDisplacementVentMember In Members

            'fan air flow rate to match between
            'exhaust and supply fans
            mbr.ExtractFan.FlowRate = mbr.FreshAirFan.FlowRate

            ' Example: the second member (index 1) without pre-heat writes its heating coil to
            ' position 1*8+3 = 11, or 1*9+3 = 12 with pre-heat.
            Dim hc2 As TPD.HeatingCoil = mbr.HeatingCoil.Export(
                                      compGrp.GetComponent(Members.IndexOf(mbr) * comCount + 3), False)
            Dim cc2 As TPD.CoolingCoil = mbr.CoolingCoil.Export(
                                        compGrp.GetComponent(Members.IndexOf(mbr) * comCount + 4), False)
            mbr.FreshAirFan.Export(compGrp.GetComponent(Members.IndexOf(mbr) * comCount + 6), False)
            mbr.ExtractFan.Export(compGrp.GetComponent(Members.IndexOf(mbr) * comCount + 7), False)
            ' The limits that ExportUKBR puts on controller setpoints go on the coils here:
            ' cooling minimum off-coil is the upper limit minus 8 and heating maximum off-coil is
            ' the lower limit.
            cc2.MinimumOffcoil.Value = mbr.Zone.UpperLimit - 8
            hc2.MaximumOffcoil.Value = mbr.Zone.LowerLimit

            Dim sz2 As TPD.SystemZone = mbr.Zone.Export(compGrp.GetComponent(Members.IndexOf(mbr) * comCount + 8), False)
            Dim zh As TPD.ZoneComponent = mbr.ZoneHeating.Export(sz2, True)
            ' Overwritten on every pass, so the system ends up with the last member's
            ' multiplicity.
            lSystem.Multiplicity = mbr.Multiplicity
        Next
    End Sub

    ''' <summary>
    ''' Returns a copy that keeps this system's GUID, with its zones looked up by GUID in the zones
    ''' dictionary, so every zone must have a mapped copy or the lookup throws.
    ''' </summary>
    Public Overrides Function Clone(zones As Dictionary(Of String, Zone),
                          grps As Dictionary(Of BaseGroup, BaseGroup),
                          dcs As Dictionary(Of DesignCondition, DesignCondition)) As HVACSystem

        Dim s As New sysDisplacementVent
        ' General properties
        s.Description = Description
        s.Multiplicity = Multiplicity
        s.Name = Name
        s.GUID = GUID
        s.ExcludeFromExport = ExcludeFromExport
        ' Only setting Zones will create primary members
        Dim lZones As New Collection(Of Zone)
        For Each z As Zone In Me.Zones
            lZones.Add(zones.Item(z.GUID))
        Next z
        ' Assigning Zones runs the setter, which makes one member per mapped zone with
        ' constructor-built components; the loop below replaces those components.
        s.Zones = lZones
        ' Each new member is matched to the original member by zone GUID, and components are
        ' cloned with dcs and grps so design conditions and groups map to their copies.
        For Each mbr As sysDisplacementVentMember In s.Members
            ' Find matching existing member
            Dim m As sysDisplacementVentMember = FindMemberByGUID(mbr.Zone.GUID)
            ' Set descriptions
            mbr.Description = m.Description
            ' Clone energy components
            mbr.ExtractFan = m.ExtractFan.Clone(s, Nothing, dcs, grps)
            mbr.FreshAirFan = m.FreshAirFan.Clone(s, Nothing, dcs, grps)
            mbr.HeatingCoil = m.HeatingCoil.Clone(s, Nothing, dcs, grps)
            mbr.CoolingCoil = m.CoolingCoil.Clone(s, Nothing, dcs, grps)
            mbr.Exchanger = m.Exchanger.Clone(s, Nothing, dcs, grps)
            mbr.PreHeatCoil = m.PreHeatCoil.Clone(s, Nothing, dcs, grps)
            mbr.ZoneHeating = m.ZoneHeating.Clone(s, Nothing, dcs, grps)
            ' InitComponents runs after the components are replaced; the coil parents and the
            ' zone's System then point at the clone, not at this system.
            mbr.InitComponents()
            mbr.HeatingCoil.ParentObject = s
            mbr.CoolingCoil.ParentObject = s
            mbr.Zone.System = s
        Next mbr
        ' Regulations & Notes
        If RegsObject IsNot Nothing Then
            ' Regulations data is copied only when present; otherwise the clone keeps its default.
            s.RegsObject = RegsObject.Clone
        End If

        Return s

    End Function

    ''' <summary>
    ''' Fills the transfer store from the first member only; any exception, such as an empty member
    ''' list making Members(0) throw, falls back to the base implementation.
    ''' </summary>
    Public Overrides Sub UpdatePropertyTransferStore()
        Try
            Dim lMember As sysDisplacementVentMember = Members(0)
            Me.PropertyTransferStore.SupplyFanSet = True
            Me.PropertyTransferStore.SupplyFanSFP = lMember.FreshAirFan.SFP
            Me.PropertyTransferStore.SupplyFanHeatGain = lMember.FreshAirFan.HeatGainFactor
            Me.PropertyTransferStore.ExtractFanSet = True
            Me.PropertyTransferStore.ExtractFanSFP = lMember.ExtractFan.SFP
            Me.PropertyTransferStore.ExtractFanHeatGain = lMember.ExtractFan.HeatGainFactor
            Me.PropertyTransferStore.ExchangerSet = True
            Me.PropertyTransferStore.ExchangerSensEff = lMember.Exchanger.SensibleEfficiency
            Me.PropertyTransferStore.ExchangerLateEff = lMember.Exchanger.LatentEfficiency
            If tpdxGlobals.LaunchClient = LaunchClientType.UKBRStudio Then
                PropertyTransferStore.AmendForUKBR()
            End If
        Catch
            MyBase.UpdatePropertyTransferStore()
        End Try
    End Sub

    ''' <summary>
    ''' Pushes each stored value group to every member only when its Set flag is true; on any
    ''' exception the base version runs, even if some members were already updated.
    ''' </summary>
    Public Overrides Sub ApplyPropertyTransferStore()
        Try
            With Me.PropertyTransferStore
                If .SupplyFanSet Then
                    For Each mbr As sysDisplacementVentMember In Members
                        mbr.FreshAirFan.SFP = .SupplyFanSFP
                        mbr.FreshAirFan.HeatGainFactor = .SupplyFanHeatGain
                    Next
                End If
                If .ExtractFanSet Then
                    For Each mbr As sysDisplacementVentMember In Members
                        mbr.ExtractFan.SFP = .ExtractFanSFP
                        mbr.ExtractFan.HeatGainFactor = .ExtractFanHeatGain
                    Next
                End If
                If .ExchangerSet Then
                    For Each mbr As sysDisplacementVentMember In Members
                        mbr.Exchanger.SensibleEfficiency = .ExchangerSensEff
                        mbr.Exchanger.LatentEfficiency = .ExchangerLateEff
                    Next
                End If
            End With
        Catch ex As Exception
            MyBase.ApplyPropertyTransferStore()
        End Try
    End Sub

    Public Overrides Sub Serialise(node As XmlWrapper)
        MyBase.Serialise(node)
        ' After a read, InitComponents rebuilds the component setup from the loaded data; writing
        ' needs no extra step.
        If node.Type = XmlWrapper.WRType.Read Then
            InitComponents()
        End If
    End Sub

End Class

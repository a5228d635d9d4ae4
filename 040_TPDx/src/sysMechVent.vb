' Models a mechanical ventilation system that keeps a list of per-zone members, each with a heat
' exchanger, a fresh air fan, an extract fan, an optional preheat coil and zone heating. The Zones
' setter and AddZone keep Members matched to Zones and point each zone's System back at this
' object. Export chooses the layout by launch client: ExportUKBR writes one TPD system per member,
' while ExportOther builds one system from the first member as a template, wraps it in a component
' group repeated once per member, and then fills each copy from its member. Clone rebuilds the
' zone list and then copies member components by zone GUID. The property transfer store is read
' from the first member and written back to every member.
Imports System.ComponentModel

Public Class sysMechVent
    Inherits HVACSystem

    ''' <summary>
    ''' Defaults to True and is saved under "FreshAirIsHeated" by Serialise.
    ''' </summary>
    Private FreshAirIsHeatedField As Boolean = True
    ''' <summary>
    ''' Held as an Integer and exposed as tpdxEnums.ExtractFanType by the property below, so the
    ''' default 0 reads back as whichever enum member has value 0.
    ''' </summary>
    Private ExtractFanTypeField As Integer = 0
    ''' <summary>
    ''' Supplies the localized text for TypeStr, which prefixes every exported system name.
    ''' </summary>
    Private rm As Resources.ResourceManager = My.Resources.ResourceManager

    <OurCategory("LBL_System")>
    <Browsable(False)>
    Public Overrides ReadOnly Property Type As tpdxEnums.SystemType
        Get
            Return tpdxEnums.SystemType.sysMechVent
        End Get
    End Property

    <Browsable(False)>
    Public Overrides ReadOnly Property TypeStr As String
        Get
            Return rm.GetString("LBL_MechanicalVentilation")
        End Get
    End Property

    <OurCategory("LBL_System")>
    <Browsable(False)>
    Public Overrides Property Zones As Collections.ObjectModel.Collection(Of Zone)
        Get
            Return ZonesField
        End Get

        Set(value As Collections.ObjectModel.Collection(Of Zone))
            ' The base setter runs first, so the loops below read the collection the base stored,
            ' not the old one.
            MyBase.Zones = value
            Dim gm As sysMechVentMember
            ' The loop walks backwards so removing a member does not shift the next unvisited
            ' index; it drops members whose zone is no longer in Zones.
            For a As Integer = Members.Count - 1 To 0 Step -1
                gm = Members(a)
                If Not Zones.Contains(gm.Zone) Then
                    Members.Remove(gm)
                End If
            Next
            Dim z As Zone
            ' A member is created only for zones with none. These new members keep default
            ' components, unlike AddZone, which copies the first member's settings.
            For a As Integer = Zones.Count - 1 To 0 Step -1
                z = Zones(a)
                z.System = Me
                ' True here means a member for this zone already exists, so no new one is needed.
                Dim add As Boolean = False
                For b As Integer = 0 To Members.Count - 1
                    If Members(b).Zone Is z Then
                        add = True
                        Exit For
                    End If
                Next
                If Not add Then
                    Dim newMember As New sysMechVentMember(Me)
                    newMember.Zone = z
                    Members.Add(newMember)
                End If
            Next
        End Set
    End Property

    Public Overrides Sub AddZone(_zone As Zone)
        ' Adding a zone that is already present does nothing, so repeated calls cannot create
        ' duplicate members.
        If Zones.Contains(_zone) Then Exit Sub
        Zones.Add(_zone)
        _zone.System = Me
        Dim add As Boolean = False
        For b As Integer = 0 To Members.Count - 1
            If Members(b).Zone Is _zone Then
                add = True
                Exit For
            End If
        Next
        If Not add Then
            Dim gm As New sysMechVentMember(Me)
            gm.Zone = _zone
            ' A new member copies the first member's description and components, with each
            ' component cloned and owned by this system. The electrical and heating groups are
            ' then reassigned from the first member, so every member shares the same group
            ' objects. With no members yet, the new member keeps its defaults.
            If Members.Count > 0 Then
                Dim gm1 As sysMechVentMember
                gm1 = Members.First
                gm.Description = gm1.Description
                gm.ExtractFan = gm1.ExtractFan.Clone(Me, Nothing, Nothing, Nothing)
                gm.FreshAirFan = gm1.FreshAirFan.Clone(Me, Nothing, Nothing, Nothing)
                gm.Exchanger = gm1.Exchanger.Clone(Me, Nothing, Nothing, Nothing)
                gm.ZoneHeating = gm1.ZoneHeating.Clone(Me, Nothing, Nothing, Nothing)
                gm.PreHeatCoil = gm1.PreHeatCoil.Clone(Me, Nothing, Nothing, Nothing)
                If gm1.ExtractFan.ElecGroup IsNot Nothing Then gm.ExtractFan.ElecGroup = gm1.ExtractFan.ElecGroup
                If gm1.FreshAirFan.ElecGroup IsNot Nothing Then gm.FreshAirFan.ElecGroup = gm1.FreshAirFan.ElecGroup
                If gm1.PreHeatCoil.HeatingGroup IsNot Nothing Then gm.PreHeatCoil.HeatingGroup = gm1.PreHeatCoil.HeatingGroup
                If gm1.ZoneHeating.Group IsNot Nothing Then gm.ZoneHeating.Group = gm1.ZoneHeating.Group
                gm.Zone.System = Me
                ' Runs after every component has been replaced, so it sees the copied parts.
                gm.InitComponents()
            End If
            Members.Add(gm)
        End If
    End Sub

    <System.ComponentModel.DisplayName("Part L: Fresh Air is Heated"),
    System.ComponentModel.Description("If this value is set to true, Extract Fan Type can be disregarded."),
    OurCategory("LBL_System")>
    Public Property FreshAirIsHeated As Boolean
        Get
            Return FreshAirIsHeatedField
        End Get
        Set(value As Boolean)
            FreshAirIsHeatedField = value
        End Set
    End Property

    <System.ComponentModel.DisplayName("Part L: Extract Fan Type"),
    OurCategory("LBL_System")>
    Public Property ExtractFanType As tpdxEnums.ExtractFanType
        Get
            ' CType does no range check, so any stored integer comes back as the enum even if it
            ' names no member.
            Return CType(ExtractFanTypeField, tpdxEnums.ExtractFanType)
        End Get
        Set(value As tpdxEnums.ExtractFanType)
            ExtractFanTypeField = CInt(value)
        End Set
    End Property


    Public Overrides Sub Export(doc As TPD.TPDDoc, plant As TPD.PlantRoom)
        ' UKBR Studio gets one TPD system per member; every other client gets one grouped system.
        If tpdxGlobals.LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio Then
            ExportUKBR(doc, plant)
        Else
            ExportOther(doc, plant)
        End If
    End Sub

    Public Sub ExportUKBR(doc As TPD.TPDDoc, plant As TPD.PlantRoom)
        'If we uprate the FAN, the new fan needs to match the upress, so make them identical
        For Each gm As sysMechVentMember In Members
            gm.ExtractFan.FlowRate = gm.FreshAirFan.FlowRate
            ' Each member gets its own plant system, and the member keeps that system's GUID.
            Dim sys As TPD.System = plant.AddSystem()
            gm.GUID = sys.GUID
            sys.Multiplicity = gm.Multiplicity
            sys.Name = TypeStr & " - " & gm.Zone.Name
            Dim j0 As TPD.Junction = sys.AddJunction()
            Dim j1 As TPD.Junction = sys.AddJunction()
            Dim exch As TPD.Exchanger = gm.Exchanger.Export(sys, True)
            Dim fan1 As TPD.Fan = gm.FreshAirFan.Export(sys, True)
            Dim fan2 As TPD.Fan = gm.ExtractFan.Export(sys, True)
            Dim zn As TPD.SystemZone = gm.Zone.Export(sys, True)

            ' The supply path runs along y≈100 and the extract path along y≈190, with fan2 and j1
            ' turned left so the extract row flows back toward the inlet side.
            j0.SetPosition(100, 110)
            j1.SetPosition(100, 190)
            exch.SetPosition(160, 100)
            fan1.SetPosition(240, 100)
            fan2.SetPosition(240, 190)
            zn.SetPosition(630, 80)
            fan2.SetDirection(TPD.tpdDirection.tpdDirLeft)
            j1.SetDirection(TPD.tpdDirection.tpdDirLeft)

            ' When enabled, the preheat coil sits between inlet junction j0 and exchanger port 1;
            ' otherwise j0 connects straight to the exchanger.
            If gm.PreHeatCoil.Enabled Then
                Dim preheat As TPD.HeatingCoil = gm.PreHeatCoil.Export(sys, True)
                preheat.SetPosition(130, 100)
                sys.AddDuct(j0, 1, preheat, 1)
                sys.AddDuct(preheat, 1, exch, 1)
            Else
                sys.AddDuct(j0, 1, exch, 1)
            End If

            ' The duct chain is j0 → (preheat) → exch port 1 → fan1 → zone → fan2 → exch port 2 →
            ' j1, so supply air crosses the exchanger on port 1 and extract air on port 2.
            sys.AddDuct(exch, 1, fan1, 1)
            sys.AddDuct(fan1, 1, zn, 1)
            Dim d_Supply As TPD.Duct = sys.AddDuct(zn, 1, fan2, 1)
            sys.AddDuct(fan2, 1, exch, 2)
            sys.AddDuct(exch, 2, j1, 1)

            ' The two nodes at x=730 route the zone-to-fan2 duct round the right of the zone at
            ' x=630.
            d_Supply.AddNode(730, 110)
            d_Supply.AddNode(730, 210)
            gm.ZoneHeating.Export(zn, True)
            Dim calCount As Integer = doc.EnergyCentre.GetCalendar.GetDayTypeCount
            For i As Integer = 1 To calCount
                Dim myCal As TPD.DayType = doc.EnergyCentre.GetCalendar.GetDayType(i)
            Next

            ' Under NI regulations the exchanger is flagged for exclusion from the AEEEBR
            ' calculation.
            If tpdxGlobals.LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio AndAlso Model.RegsCountry = tpdxEnums.RegsType.NI Then
                exch.Flags = exch.Flags Or TPD.tpdCompFlags.tpdFlag_ExcludeFromAEEEBR
            End If

            If tpdxGlobals.LaunchClient <> tpdxEnums.LaunchClientType.UKBRStudio Then
                ' The fresh air fan's type decides the design flow type for both fans.
                If gm.FreshAirFan.FanType = tpdxEnums.FanType.Sized Then
                    fan1.DesignFlowType = TPD.tpdFlowRateType.tpdSizedFlowRate
                    fan2.DesignFlowType = TPD.tpdFlowRateType.tpdSizedFlowRate
                End If
            End If
        Next
    End Sub

    Public Sub ExportOther(doc As TPD.TPDDoc, plant As TPD.PlantRoom)

        ' Here the GUID goes on the system object itself, not on the members as in ExportUKBR.
        Dim sys As TPD.System = plant.AddSystem
        GUID = sys.GUID
        sys.Name = TypeStr & " - " & Name
        Dim fan1 As TPD.Fan, fan2 As TPD.Fan
        ' Needs at least one member: the first member's exchanger and preheat coil stand for every
        ' copy, and with no members this index fails.
        Dim mema As sysMechVentMember = Members(0)
        Dim exch As TPD.Exchanger
        Dim j0 As TPD.Junction = sys.AddJunction()
        Dim j1 As TPD.Junction = sys.AddJunction()
        exch = mema.Exchanger.Export(sys, True)
        Dim preheat As TPD.HeatingCoil = Nothing

        ' The fans and zone are added blank here and filled per member after grouping, unlike the
        ' exchanger, which is exported from the first member.
        fan1 = sys.AddFan()
        fan2 = sys.AddFan()
        Dim zn As TPD.SystemZone = sys.AddSystemZone()

        j0.SetPosition(100, 110)
        j1.SetPosition(100, 190)
        exch.SetPosition(160, 100)
        fan1.SetPosition(240, 100)
        fan2.SetPosition(240, 190)
        zn.SetPosition(430, 80)

        fan2.SetDirection(TPD.tpdDirection.tpdDirLeft)
        j1.SetDirection(TPD.tpdDirection.tpdDirLeft)

        If mema.PreHeatCoil.Enabled Then
            preheat = mema.PreHeatCoil.Export(sys, True)
            preheat.SetPosition(130, 100)
            sys.AddDuct(j0, 1, preheat, 1)
            sys.AddDuct(preheat, 1, exch, 1)
        Else
            sys.AddDuct(j0, 1, exch, 1)
        End If

        sys.AddDuct(exch, 1, fan1, 1)
        sys.AddDuct(fan1, 1, zn, 1)
        Dim d_Supply As TPD.Duct = sys.AddDuct(zn, 1, fan2, 1)
        sys.AddDuct(fan2, 1, exch, 2)
        sys.AddDuct(exch, 2, j1, 1)

        d_Supply.AddNode(530, 110)
        d_Supply.AddNode(530, 210)

        Dim calCount As Integer = doc.EnergyCentre.GetCalendar.GetDayTypeCount
        For i As Integer = 1 To calCount
            Dim myCal As TPD.DayType = doc.EnergyCentre.GetCalendar.GetDayType(i)
        Next

        '***** An extract system group *****
        Dim comps(5) As TPD.SystemComponent
        ' Order matters: the per-member lookups below find fan1, fan2 and zn by fixed offsets into
        ' this array, and the preheat coil is appended last so those offsets do not move.
        comps(0) = j0
        comps(1) = j1
        comps(2) = exch
        comps(3) = fan1
        comps(4) = fan2
        comps(5) = zn
        ' cc is the number of components in one group copy: 6, or 7 with a preheat coil.
        Dim cc As Short = 6
        If mema.PreHeatCoil.Enabled Then
            ReDim Preserve comps(6)
            comps(6) = preheat
            cc = 7
        End If

        Dim grp As TPD.ComponentGroup = sys.AddGroup(comps, Nothing)
        ' The group is repeated once per member.
        grp.SetMultiplicity(Members.Count)

        For Each gm As sysMechVentMember In Members
            gm.ExtractFan.FlowRate = gm.FreshAirFan.FlowRate
            ' The offsets 4, 5 and 6 match the fourth to sixth entries of comps (fan1, fan2, zn).
            ' For the member at index 1 with no preheat coil, 1*6+4 gives 10, then 11 and 12.
            Dim _fa As TPD.Fan = gm.FreshAirFan.Export(grp.GetComponent(Members.IndexOf(gm) * cc + 4), False)
            Dim _Ef As TPD.Fan = gm.ExtractFan.Export(grp.GetComponent(Members.IndexOf(gm) * cc + 5), False)
            Dim _Sz As TPD.SystemZone = gm.Zone.Export(grp.GetComponent(Members.IndexOf(gm) * cc + 6), False)
            ' Zone heating is attached to this member's zone copy, not to the template zone.
            gm.ZoneHeating.Export(_Sz, True)

            If tpdxGlobals.LaunchClient <> tpdxEnums.LaunchClientType.UKBRStudio Then
                If gm.FreshAirFan.FanType = tpdxEnums.FanType.Sized Then
                    _fa.DesignFlowType = TPD.tpdFlowRateType.tpdSizedFlowRate
                    _Ef.DesignFlowType = TPD.tpdFlowRateType.tpdSizedFlowRate
                End If
            End If

            ' Each pass overwrites the system multiplicity, so the value left is that of the last
            ' member.
            sys.Multiplicity = gm.Multiplicity
        Next

    End Sub

    Public Overrides Function Clone(zones As Dictionary(Of String, Zone), grps As Dictionary(Of BaseGroup, BaseGroup), dcs As Dictionary(Of DesignCondition, DesignCondition)) As HVACSystem
        Dim res As New sysMechVent()
        res.Description = Description
        res.Multiplicity = Multiplicity
        res.Name = Name
        ' The copy keeps the same GUID as this system.
        res.GUID = GUID
        res.ExcludeFromExport = ExcludeFromExport
        res.ExtractFanType = ExtractFanType
        res.FreshAirIsHeated = FreshAirIsHeated

        Dim _z As New ObjectModel.Collection(Of Zone)
        For Each z1 As Zone In Me.Zones
            ' Dictionary.Item throws KeyNotFoundException if a zone's GUID is missing from the
            ' map, so the map must hold a copy of every zone in this system.
            _z.Add(zones.Item(z1.GUID))
        Next

        ' Going through the Zones setter gives the copy one default member per zone, which the
        ' loop below overwrites.
        res.Zones = _z

        For Each vm As sysMechVentMember In res.Members
            ' Each copied member is paired with this system's member through its zone's GUID. Its
            ' components are then cloned with res as owner and with the supplied group and
            ' design-condition maps.
            Dim vmm As sysMechVentMember = FindMemberByGUID(vm.Zone.GUID)
            vm.Description = vmm.Description
            vm.ExtractFan = vmm.ExtractFan.Clone(res, Nothing, dcs, grps)
            vm.FreshAirFan = vmm.FreshAirFan.Clone(res, Nothing, dcs, grps)
            vm.Exchanger = vmm.Exchanger.Clone(res, Nothing, dcs, grps)
            vm.ZoneHeating = vmm.ZoneHeating.Clone(res, Nothing, dcs, grps)
            vm.Zone.System = res
            vm.PreHeatCoil = vmm.PreHeatCoil.Clone(res, Nothing, dcs, grps)
            vm.InitComponents()
        Next

        ' The regulations object is cloned only when present; otherwise the copy keeps whatever
        ' the constructor gave it.
        If Me.RegsObject IsNot Nothing Then
            res.RegsObject = Me.RegsObject.Clone()
        End If

        Return res
    End Function

    Public Overrides Sub UpdatePropertyTransferStore()
        Try
            ' Only the first member is read. If there are no members, this index throws and the
            ' catch falls back to the base behaviour.
            Dim gm As sysMechVentMember = Members(0)

            Me.PropertyTransferStore.SupplyFanSet = True
            Me.PropertyTransferStore.SupplyFanSFP = gm.FreshAirFan.SFP
            Me.PropertyTransferStore.SupplyFanHeatGain = gm.FreshAirFan.HeatGainFactor

            Me.PropertyTransferStore.ExtractFanSet = True
            Me.PropertyTransferStore.ExtractFanSFP = gm.ExtractFan.SFP
            Me.PropertyTransferStore.ExtractFanHeatGain = gm.ExtractFan.HeatGainFactor

            Me.PropertyTransferStore.ExchangerSet = True
            Me.PropertyTransferStore.ExchangerSensEff = gm.Exchanger.SensibleEfficiency
            Me.PropertyTransferStore.ExchangerLateEff = gm.Exchanger.LatentEfficiency

            ' The UKBR adjustment runs last, after all three sets of values are stored.
            If tpdxGlobals.LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio Then
                Me.PropertyTransferStore.AmendForUKBR()
            End If
        Catch
            MyBase.UpdatePropertyTransferStore()
        End Try
    End Sub

    Public Overrides Sub ApplyPropertyTransferStore()
        Try
            With Me.PropertyTransferStore
                ' Each Set flag decides whether its values are pushed to every member; cleared
                ' flags leave members unchanged.
                If .SupplyFanSet Then
                    For Each gm As sysMechVentMember In Members
                        gm.FreshAirFan.SFP = .SupplyFanSFP
                        gm.FreshAirFan.HeatGainFactor = .SupplyFanHeatGain
                    Next
                End If
                If .ExtractFanSet Then
                    For Each gm As sysMechVentMember In Members
                        gm.ExtractFan.SFP = .ExtractFanSFP
                        gm.ExtractFan.HeatGainFactor = .ExtractFanHeatGain
                    Next
                End If
                If .ExchangerSet Then
                    For Each gm As sysMechVentMember In Members
                        gm.Exchanger.SensibleEfficiency = .ExchangerSensEff
                        gm.Exchanger.LatentEfficiency = .ExchangerLateEff
                    Next
                End If
            End With
        Catch ex As Exception
            ' Any exception falls back to the base method, and members updated before the failure
            ' keep their new values.
            MyBase.ApplyPropertyTransferStore()
        End Try
    End Sub

    Public Overrides Sub Serialise(node As XmlWrapper)
        MyBase.Serialise(node)
        ' The same calls both read and write, depending on the wrapper's mode, so the field order
        ' here must stay the same for both.
        node.Serialise("FreshAirIsHeated", FreshAirIsHeatedField)
        node.Serialise("ExtractFanType", ExtractFanTypeField)
        ' After a read, components are rebuilt from the loaded data.
        If node.Type = XmlWrapper.WRType.Read Then
            InitComponents()
        End If
    End Sub

End Class
